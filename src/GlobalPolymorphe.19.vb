' Handles pasting into a PolyGrid and opening a GED view for it. PasteData picks the source: rows
' held in the shared General.DtCopy are added to a table of the same name and saved, and for a cut
' their source rows are deleted. Otherwise the clipboard goes to the current cell, either as an
' image through PasteImage or as text or RTF through PasteText. PasteText opens a PolyPaste dialog
' for tabular text, sets a filter value on the filter row, or cleans the string and passes it to
' cell validation. LoadGed resolves a folder path and shows it in one of two reused forms or the
' system handler, as set by a stored parameter.
Imports System.IO
Imports SQPZFunctions
Imports SQPZFunctions.Polymorphe
Imports System.Xml
Partial Public Module GlobalPolymorphe


#Region "Copy / Paste"


    Public Sub PasteData(ByVal P As PolyGrid)

        ' The node comes from the first child of the Pol's Xml when the grid has a Pol, and from
        ' the grid's own Xml otherwise; only the row paste through PasteDatasFromDtCopy uses it.
        Dim CurrentXmlNode As XmlElement
        If P.Pol IsNot Nothing Then
            CurrentXmlNode = P.Pol.Xml.ChildNodes(0)
        Else
            CurrentXmlNode = P.Xml
        End If

        ' This branch runs only on one machine, chosen by its name. There, a non-empty DtCopy goes
        ' through PasteDatasFromDtCopy, and the method returns whether or not insertion was
        ' allowed.
        If My.Computer.Name = "DEVHOST01" Then
            If General.DtCopy IsNot Nothing Then
                If General.DtCopy.Rows.Count > 0 Then

                    If P.NotInsertedRow Then
                        If Not PolymorpheFunctions.PasteDatasFromDtCopy(P.CurrentDt, CurrentXmlNode, P.Pol.ParentPolymorphe.CurrentDr, P.Pol.Link, RDatas) Then Exit Sub
                        ' The parent refreshes the child so that the parent's view stays in step;
                        ' a Pol with no parent refreshes itself.
                        If P.Pol?.ParentPolymorphe IsNot Nothing Then
                            P.Pol.ParentPolymorphe.RefreshCurrentData(P.Pol)
                        Else
                            P.Pol?.RefreshDatas()
                        End If
                    Else
                        General.ShowMsg("Vous ne pouvez pas insérer de nouvelles lignes", General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                    End If
                    Exit Sub
                End If
            ElseIf P.CurrentCell IsNot Nothing Then
                ' A grid cell is eligible only on a data row (Row >= 0) with ViewFilter on, while
                ' a non-grid view is always eligible. And does not short-circuit, so every operand
                ' is evaluated.
                If (((P.CurrentCell.Row >= 0) And P.ViewFilter And P.IsGrid) Or Not P.IsGrid) Then
                    If Is__ReadOnly__(P, P.CurrentDr, P.CurrentCell, False) Then Exit Sub
                    If P.CurrentDt.Columns.Contains(P.CurrentCell.FieldNameWithoutAccodance) AndAlso P.CurrentDt.Columns.Item(P.CurrentCell.FieldNameWithoutAccodance).DataType.ToString() = "System.Byte[]" AndAlso My.Computer.Clipboard.ContainsImage Then
                        PasteImage(P)
                        Exit Sub
                    End If
                End If

                Dim _IsRichtext As Boolean? = P.CurrentCell?.PolyStructure?.IsHypertext

                ' If the hypertext flag cannot be read, _IsRichtext is Nothing, the AndAlso result
                ' is Nothing and the If treats it as False, so plain text is pasted instead.
                If My.Computer.Clipboard.ContainsData("Rich Text Format") And P.CurrentCell.Format = "rtf" And Not PolymorpheFunctions.DataIsTable(My.Computer.Clipboard.GetText) AndAlso Not _IsRichtext Then
                    ' Pasting into a fresh RichTextBox converts the clipboard's RTF. A result
                    ' starting with a line feed falls back to the plain clipboard text.
                    Dim T As New RichTextBox()
                    T.Paste()
                    If T.Text.StartsWith(vbLf) Then
                        PasteText(P, My.Computer.Clipboard.GetText)
                    Else
                        PasteText(P, T.Rtf)
                    End If
                ElseIf My.Computer.Clipboard.ContainsText Then
                    PasteText(P, My.Computer.Clipboard.GetText)
                End If
            End If

        End If

        If General.DtCopy IsNot Nothing Then
            If General.DtCopy.Rows.Count > 0 Then
                Try
                    ' A grid that forbids new rows takes no row paste and returns here; the Exit
                    ' Sub inside the Try leaves the method entirely.
                    If P.NotInsertedRow Then Exit Sub
                    Dim T As DataTable = P.CurrentDt
                    ' Rows are pasted only into a table with the same name as the copied one.
                    ' Otherwise control skips to the cell paste below.
                    If General.DtCopy.TableName = T.TableName Then
                        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        Dim nDR As DataRow
                        Dim I As Integer = 0
                        For Each dr As DataRow In General.DtCopy.Rows
                            ' Progress is the share of rows already handled, e.g. with 3 rows it
                            ' shows 0, 33 and 66.
                            StProgress.Value = CInt((I / General.DtCopy.Rows.Count) * 100)
                            If P.CurrentDt.TableName = "TableStructure" Then
                                dr("__ReadOnly__All") = False
                            End If
                            nDR = GetNewDatarow(P, dr)
                            If P.CurrentDt.Columns.Contains("NOMENCLATURE") Then
                                ' A fresh Guid keeps the pasted row from sharing its NOMENCLATURE
                                ' with its source.
                                nDR("NOMENCLATURE") = Guid.NewGuid
                            End If
                            If P.CurrentDt.Columns.Contains("LIGNE") And P.CurrentDt.TableName = "LG_GLOBALE" Then
                                nDR("LIGNE") = DBNull.Value
                            End If
                            If P.CurrentDt.TableName = "BESOIN" AndAlso P.CurrentDr IsNot Nothing Then
                                ' Pasted BESOIN rows take the current row's ID_PARENT, so they
                                ' join the same parent.
                                nDR("ID_PARENT") = P.CurrentDr("ID_PARENT")
                            End If
                            ' A failing row is reported in the status bar and the loop carries on
                            ' with the next row; a cut then keeps that row's source.
                            Try
                                nDR.Table.Rows.Add(nDR)
                                If P.CurrentDt.ExtendedProperties.Contains("TableMain") Then
                                    ' Rows are saved one by one only for tables tagged TableMain.
                                    ' A Failed or SaveError response becomes an exception carrying
                                    ' Pold.LastError, which the inner Catch handles.
                                    If {PolyData.SaveResponse.Failed, PolyData.SaveResponse.SaveError}.Contains(Pold.SaveDataRow(nDR, False, "")) Then Throw New Exception(Pold.LastError)
                                    If P.CurrentDt.TableName = "BESOIN" Then
                                        ' This writes METRE back with its own value, so the saved
                                        ' row is updated on the server without any change to its
                                        ' data. The ID is quoted with doubled apostrophes.
                                        Pold.ExecuteQuery("UPDATE BESOIN SET METRE = METRE WHERE ID = '" & nDR("ID").ToString.Replace("'", "''") & "'", False, 0)
                                        If Pols.CurrentPol.ParentPolymorphe IsNot Nothing Then Pols.CurrentPol.ParentPolymorphe.RefreshCurrentData(Pols.CurrentPol)
                                    End If
                                End If
                            Catch ex As Exception
                                PolyStatusAlert("Erreur lors du collage " & ex.Message)
                                dr("__DR__ORIGINE") = DBNull.Value
                            End Try
                            I += 1
                        Next
                        ' After all rows are in, the {ET_GLOBAL.ID} placeholder is resolved
                        ' against the current row and passed to Calcul_Taxe, once per paste rather
                        ' than once per row.
                        If P.Pol IsNot Nothing AndAlso P.Pol.TableMain = "LG_GLOBALE" Then
                            Dim Q As String = ReplaceAccodance(P.Pol, P.Pol.CurrentDr, "{ET_GLOBAL.ID}", False, False, Nothing, Nothing, False, False, False, Nothing)
                            Pold.ExecuteQuery("EXEC Calcul_Taxe '" & Q.Replace("'", "''") & "'", False, 0)
                        End If
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                        StProgress.Value = 0
                        ' CBool of a missing Cut property (Nothing) gives False, so such a copy is
                        ' treated as a plain copy.
                        If CBool(General.DtCopy.ExtendedProperties.Item("Cut")) Then
                            For Each dr As DataRow In General.DtCopy.Rows
                                ' For a cut, each source row whose paste succeeded is deleted and
                                ' saved, and the copy is cleared so it cannot be pasted again.
                                If IsDBNull(dr("__DR__ORIGINE")) Then Continue For
                                ' __DR__ORIGINE holds the source DataRow itself. Deleting it and
                                ' then saving it removes the source record.
                                dr.Item("__DR__ORIGINE").Delete()
                                Pold.SaveDataRow(dr.Item("__DR__ORIGINE"), False, "")
                            Next
                            General.DtCopy = Nothing
                            If P.Pol IsNot Nothing Then
                                P.Pol.RefreshDatas()
                            End If
                        Else
                            If P.Pol IsNot Nothing Then
                                P.Pol.RefreshDatas()
                            End If
                            ' After a plain copy the user chooses whether to keep DtCopy for
                            ' further pastes.
                            If PolyMessage(SQPZFunctions.Appli.App.Traduction("Voulez-vous vider les données stockées dans ") & Application.ProductName & " ?", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                                General.DtCopy = Nothing
                            End If
                        End If
                        Exit Sub
                    End If
                Catch ex As Exception
                    ' Any error outside the per-row handling, such as in GetNewDatarow or the
                    ' final query, is shown in a message box.
                    PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End Try
            End If
        End If

        ' This cell paste runs when no row paste returned above, following the same eligibility,
        ' image and RTF rules as earlier.
        If P.CurrentCell IsNot Nothing Then
            If (((P.CurrentCell.Row >= 0) And P.ViewFilter And P.IsGrid) Or Not P.IsGrid) Then
                If Is__ReadOnly__(P, P.CurrentDr, P.CurrentCell, False) Then Exit Sub
                If P.CurrentDt.Columns.Contains(P.CurrentCell.FieldNameWithoutAccodance) AndAlso P.CurrentDt.Columns.Item(P.CurrentCell.FieldNameWithoutAccodance).DataType.ToString() = "System.Byte[]" AndAlso My.Computer.Clipboard.ContainsImage Then
                    PasteImage(P)
                    Exit Sub
                End If
            End If

            Dim _IsRichtext As Boolean? = P.CurrentCell?.PolyStructure?.IsHypertext

            If My.Computer.Clipboard.ContainsData("Rich Text Format") And P.CurrentCell.Format = "rtf" And Not PolymorpheFunctions.DataIsTable(My.Computer.Clipboard.GetText) AndAlso Not _IsRichtext Then
                Dim T As New RichTextBox()
                T.Paste()
                If T.Text.StartsWith(vbLf) Then
                    PasteText(P, My.Computer.Clipboard.GetText)
                Else
                    PasteText(P, T.Rtf)
                End If
            ElseIf My.Computer.Clipboard.ContainsText Then
                PasteText(P, My.Computer.Clipboard.GetText)
            End If
        End If

    End Sub

    Private Sub PasteText(ByVal P As PolyGrid, ByVal S As String)
        ' An empty string does nothing.
        If S <> "" Then
            ' Tab-like text that is not RTF counts as an import. It needs a Pol, and a user with
            ' exactly one 'Import Interdit' authorisation row is refused.
            If PolymorpheFunctions.DataIsTable(S) And Not S.StartsWith("{\rtf1\", StringComparison.InvariantCultureIgnoreCase) Then
                If P.Pol IsNot Nothing Then
                    If General.Pold.GetDataScalar("SELECT COUNT(*) FROM TIERS_AUTORISATIONS WHERE TIERS = dbo.GetTiersByUserName() And Type = 'Import Interdit'", False, False, 30000) = 1 Then
                        PolyMessage(SQPZFunctions.Appli.App.Traduction("Vous n'avez pas l'autorisation de copier-coller des données (de type importation de données) vers Séquoia"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    Dim F As New PolyPaste()
                    F.LoadData(P.Pol, S)
                    F.ShowDialog()
                    F.Dispose()
                Else
                    PolyMessage(SQPZFunctions.Appli.App.Traduction("Votre presse papier ne comporte pas de données valides.") & vbNewLine & SQPZFunctions.Appli.App.Traduction("Vous devez avoir au moins deux lignes dans la copie."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If

                Exit Sub
            End If
            ' Row -2 is the filter row. The pasted text replaces that field's filter value, and an
            ' invalid filter expression resets the filter to empty before totals and the view are
            ' refreshed.
            If P.CurrentCell.Row = -2 Then
                If P.CurrentFilter.Contains(P.CurrentCell.FieldNameWithoutAccodance) Then P.CurrentFilter.Remove(P.CurrentCell.FieldNameWithoutAccodance)
                P.CurrentFilter.Add(P.CurrentCell.FieldNameWithoutAccodance, S)
                Try
                    P.Bs.Filter = GetFilter(P)
                Catch
                    P.Bs.Filter = ""
                End Try
                CalculatePolygridTotal(P)
                AdjustVerticalScrollBar(P)
                P.Refresh()
                SendViewMessage(P, "")
                Exit Sub
            End If
            ' Read-only cells, read-only grids and cells failing TestSecureCell are left
            ' unchanged.
            If (P.CurrentCell.ReadOnly Or P.IsReadOnly) OrElse Not TestSecureCell(P) Then Exit Sub
            Try
                If S.StartsWith("{\rtf1") Then
                    ' RTF pasted into a cell whose format is not rtf keeps only its plain text.
                    If P.CurrentCell.Format.ToLower <> "rtf" Then S = New RichTextBox() With {.Rtf = S}.Text
                Else
                    ' Each check compares only the last character, so vbCrLf never matches, but
                    ' its two characters are stripped in two passes, e.g. "abc" & vbCrLf becomes
                    ' "abc". Text made only of line breaks becomes empty, and the next Substring
                    ' throws, which the Catch reports as incompatible data.
                    If {vbLf, vbCrLf, vbCr}.Contains(S.Substring(S.Length - 1)) Then S = S.Substring(0, S.Length - 1)
                    If {vbLf, vbCrLf, vbCr}.Contains(S.Substring(S.Length - 1)) Then S = S.Substring(0, S.Length - 1)
                    If {vbLf, vbCrLf, vbCr}.Contains(S.Substring(S.Length - 1)) Then S = S.Substring(0, S.Length - 1)
                    ' For a hypertext cell holding text of the form ...<...@...>..., only the part
                    ' between the first < and the following > is kept.
                    If P.CurrentCell.PolyStructure.IsHypertext AndAlso S Like "*<*@*>*" Then
                        S = S.Substring((S.IndexOf("<") + 1))
                        S = S.Substring(0, S.IndexOf(">"))
                    End If
                    ' At most one leading and one trailing double quote are removed.
                    If S.StartsWith("""") Then
                        S = S.Substring(1)
                    End If
                    If S.EndsWith("""") Then
                        S = S.Substring(0, S.Length - 1)
                    End If
                    Dim X As XmlElement = P.CurrentCell.Xml.SelectSingleNode("list")
                    ' A cell restricted to its list (listonly="true") takes the text through
                    ' EditCell instead of ValueValidate.
                    If X IsNot Nothing AndAlso X.GetAttribute("listonly").ToLower = "true" Then
                        EditCell(P, S)
                        Exit Sub
                    End If
                End If
                ValueValidate(P, S)
            Catch ex As Exception
                PolyMessage(SQPZFunctions.Appli.App.Traduction("Les données de votre presse-papier ne sont pas compatibles."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Sub

    Private Sub PasteImage(ByVal P As PolyGrid)
        ' A copy.seq file in the startup folder takes priority over the clipboard and is deleted
        ' after it is read, so it is used once.
        If File.Exists(Application.StartupPath & "\copy.seq") Then
            Dim B() As Byte = My.Computer.FileSystem.ReadAllBytes(Application.StartupPath & "\copy.seq")
            P.CurrentDr(P.CurrentCell.FieldNameWithoutAccodance) = B
            File.Delete(Application.StartupPath & "\copy.seq")
        Else
            Dim Pctb As New PictureBox()
            Pctb.Image = My.Computer.Clipboard.GetImage()
            Dim BB As New MemoryStream()
            ' A clipboard image is stored as PNG bytes.
            Pctb.Image.Save(BB, Imaging.ImageFormat.Png)
            P.CurrentDr(P.CurrentCell.FieldNameWithoutAccodance) = BB.ToArray()
        End If
        ' Only tables tagged TableMain are saved at once.
        If P.CurrentDt.ExtendedProperties.Contains("TableMain") Then
            General.Pold.SaveDataRow(P.CurrentDr, True, "")
        End If
        P.Refresh()
    End Sub

#End Region


    Public Sub LoadGed(ByVal P As PolyGrid, ByVal CreateDirectory As Boolean)

        ' The path is always requested with directory creation on, whatever CreateDirectory says.
        Dim URL As String = GetPathGEDAndCreateDirectory(P, True)
        ' The parameter defaults to "false" and is lowercased. "true" opens the GED form,
        ' "explorer" hands the path to FollowHyperLink, and any other value opens GED2 on the
        ' path.
        Dim GEDS As String = General.Pold.GetParameter("GED Intégrée", "false").ToString.ToLower
        If GEDS = "true" Then
            ' The GED and GED2 forms are created on first use and reused afterwards. Errors from
            ' Show are ignored.
            If _GED Is Nothing Then _GED = New GED()
            _GED.LoadData(True)
            _GED.ShowInTaskbar = True
            Try
                _GED.Show()
            Catch ex As Exception
            End Try
        ElseIf GEDS = "explorer" Then
            FollowHyperLink(URL)
        Else
            If _GED2 Is Nothing Then _GED2 = New GED2()
            _GED2.LoadUrl(URL, False)
            _GED2.ShowInTaskbar = False
            _GED2.TopMost = True
            Try
                _GED2.Show()
            Catch ex As Exception
            End Try
        End If
    End Sub
    Public Function GetPathGEDAndCreateDirectory(ByVal P As PolyGrid, ByVal CreateDirectory As Boolean) As String
        ' This needs P.Pol to be non-null. It passes the Pol's Xml and its row data from GetRDatas
        ' to the shared path builder.
        Return PolymorpheFunctions.GetPathGedAndCreateDirectory(P.Pol.Xml, CreateDirectory, GetRDatas(P.Pol, Nothing))
    End Function


End Module
