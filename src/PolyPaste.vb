Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports SQPZFunctions

Public Class PolyPaste
    ''' <summary>
    ''' The Polymorphe the pasted records are written into; it supplies the target table name
    ''' (TableMain), the column titles in its XML and the current DataTable whose primary key drives
    ''' update mode.
    ''' </summary>
    Private _Pol As Polymorphe
    ''' <summary>
    ''' The pasted text as stored by LoadData(Pol, Datas): each CRLF is replaced by ¥ and each
    ''' remaining bare LF by Ð. Every parse turns ¥ back into CRLF, so only CRLF ends a record and a
    ''' lone LF stays inside its field.
    ''' </summary>
    Private _Datas As String

    ''' <summary>
    ''' The mapping grid's table, with one row per field of the first pasted record, in field order.
    ''' BtnExec relies on that order: a row's index in Dtp is also the field's position in every
    ''' pasted record.
    ''' </summary>
    Private Dtp As DataTable
    ''' <summary>
    ''' Columns of the target table, read from INFORMATION_SCHEMA. name holds the physical column
    ''' and TRADUCTION holds what the DESTINATION combo shows; FIELD is resolved back from
    ''' TRADUCTION to name.
    ''' </summary>
    Private DestinationField As DataTable
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub
    Public Sub LoadData(Pol As Polymorphe, Datas As String)

        ' CRLF must be replaced before bare LF, or its LF would become Ð too. Example: "a" Tab "b"
        ' CRLF "c" becomes "a" Tab "b¥c".
        Datas = Datas.Replace("" & vbCrLf, "¥")
        Datas = Datas.Replace(vbLf, "Ð")
        _Pol = Pol
        _Datas = Datas
        Dtp = Appli.TablesDefinition.GetPasteData() ' Consultation de la table de données du Pg
        Pg.NotDeletedRow = True
        Pg.NotInsertedRow = True
        Pg.LoadData(Appli.App.Xelt("xPasteData"), Dtp, False, True, False)
        ' LoadList has to run first, because LoadData matches header texts against the
        ' DestinationField table that LoadList fills.
        LoadList() ' on charge la liste des champs de l'objet 
        LoadData() ' on intègre les données du copier coller
    End Sub
    ''' <summary>
    ''' Rebuilds DestinationField and the DESTINATION combo. A column shows its title from the grid
    ''' column or row cell bound to {name}, evaluated by ReplaceAccodanceAndExecuteSQL, unless
    ''' physical names are requested or no title is found. Example: columns ID and NOM with no
    ''' titles give "LIST:;ID;NOM".
    ''' </summary>
    Private Sub LoadList()
        Dim vList As String = "LIST:;"
        DestinationField = Pold.GetDataQuery("SELECT COLUMN_NAME name, COLUMN_NAME TRADUCTION FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '" & _Pol.TableMain.Replace("'", "''") & "'", "", False, False, False, Nothing, 30000, False, False)
        For Each dr As DataRow In DestinationField.Rows
            Dim XmlD As Xml.XmlElement = _Pol.Xml.SelectSingleNode("polymorphe/polygrid/columns/column[@field='{" + dr("name") + "}'][1]")
            If XmlD Is Nothing Then
                XmlD = _Pol.Xml.SelectSingleNode("polymorphe/polyrows/row/cell[@field='{" + dr("name") + "}'][1]")
            End If

            If Not XmlD Is Nothing And Not ChkPhysicalName.Checked Then
                dr("TRADUCTION") = If(XmlD.GetAttribute("title") = "", dr("name"), ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, XmlD.GetAttribute("title"), False, False, Nothing, Nothing, False, False))
            End If
            vList += If(ChkPhysicalName.Checked, dr("name"), dr("TRADUCTION")) + ";"
        Next
        ' Drops the trailing ";" left by the loop. The leading "LIST:;" keeps an empty first
        ' choice.
        vList = vList.Substring(0, vList.Length - 1)
        LoadComboList(Pg, "DESTINATION", vList, True, False, 0, 0, "")
    End Sub
    ''' <summary>
    ''' Clears Dtp and fills it from only the first two records. The first record gives one row per
    ''' field; the second, if present, gives the sample VALUE. With a single record there is no data
    ''' line under a header, so the header option is switched off and that record serves as both
    ''' labels and sample.
    ''' </summary>
    Private Sub LoadData()
        Dtp.Rows.Clear()
        Dim MyReader As Microsoft.VisualBasic.FileIO.TextFieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(New MemoryStream(System.Text.Encoding.Default.GetBytes(_Datas.Replace("¥", vbCrLf))), System.Text.Encoding.Default)

        MyReader.SetDelimiters(vbTab)
        MyReader.HasFieldsEnclosedInQuotes = True
        Dim nLine() As String = MyReader.ReadFields()
        Dim nNextLine() As String = MyReader.ReadFields()
        If nNextLine Is Nothing Then ChFirstLine.Checked = False

        For r As Short = 0 To nLine.Length - 1

            Dim dr As DataRow
            dr = Dtp.NewRow
            If ChFirstLine.Checked Then
                nLine(r) = GetInfoWithoutStartCrLfParenthese(nLine(r))
                dr("COLUMN") = nLine(r)
                Dim dra() As DataRow
                ' Either branch stores a TRADUCTION value in DESTINATION. With physical names
                ' checked, LoadList left TRADUCTION equal to name, so matching on it compares
                ' physical names. Otherwise the header is matched on the physical name and the
                ' translated title is shown.
                If Not IsNull(ChkPhysicalName.Checked, False) Then
                    dra = DestinationField.Select("TRADUCTION = '" & nLine(r).Replace("'", "''") & "'")
                Else
                    dra = DestinationField.Select("name = '" & nLine(r).Replace("'", "''") & "'")
                End If
                If dra.Length > 0 Then dr("DESTINATION") = dra(0)("TRADUCTION")
            Else
                ' Without a header row, fields are labelled by 1-based position, for example
                ' "Colonne 3".
                dr("COLUMN") = "Colonne " & (r + 1).ToString
            End If
            dr("VALUE") = GetInfoWithoutStartCrLfParenthese(If(nNextLine Is Nothing, nLine(r), nNextLine(r)))

            Dtp.Rows.Add(dr)
        Next

        Pg.Refresh()
    End Sub
    ''' <summary>
    ''' Removes one leading LF or CR, then one leading and one trailing double quote, then restores
    ''' Ð to LF. Example: LF + "\"a" + "Ð" + "b\"" becomes a, LF, b.
    ''' </summary>
    Private Function GetInfoWithoutStartCrLfParenthese(Info As String) As String
        If Info.StartsWith(vbLf) Or Info.StartsWith(vbCr) Then Info = Info.Substring(1)
        If Info.StartsWith("""") Then Info = Info.Substring(1)
        If Info.EndsWith("""") Then Info = Info.Substring(0, Info.Length - 1)
        Return Info.Replace("Ð", vbLf)
    End Function
    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        SC.Panel2Collapsed = True
        BtnClose.Visible = False
    End Sub
    ''' <summary>
    ''' Rebuilds Dtp through LoadData, which replaces any mapping or ticks already made in the grid.
    ''' It then shows the PRIMARYKEY column only in update mode and re-derives FIELD for every row.
    ''' </summary>
    Private Sub CHUpdateInsert_CheckedChanged(sender As Object, e As EventArgs) Handles CHUpdateInsert.CheckedChanged
        If Me.Created Then
            LoadData()
            CType(Pg.Xml.SelectSingleNode("columns/column[@field='{PRIMARYKEY}'][1]"), Xml.XmlElement).SetAttribute("hidden", Not CHUpdateInsert.Checked)
            CType(Pg.Xml.SelectSingleNode("columns/column[@field='{DESTINATION}'][1]"), Xml.XmlElement).SetAttribute("width", If(CHUpdateInsert.Checked, "40%", "50%"))
            PolyGridInitPaint(Pg)
            For Each dr As DataRow In Dtp.Rows
                ' FIELD turns the displayed title back into the physical column name that BtnExec
                ' writes to.
                If Not IsDBNull(dr("DESTINATION")) Then dr("FIELD") = DestinationField.Select("TRADUCTION = '" + dr("DESTINATION").Replace("'", "''") + "'")(0)("name")
                dr("__ReadOnly__DESTINATION") = False
                If CHUpdateInsert.Checked Then
                    If IsDBNull(dr("COLUMN")) Then
                        ' A null COLUMN makes the handler warn, untick update mode and re-run
                        ' itself in insert mode before returning.
                        PolyMessage(Appli.App.Traduction("Attention, si vous souhaitez faire un coller avec MAJ, vous devez avoir au moins une colonne nommée ") & _Pol.CurrentDt.PrimaryKey(0).ColumnName & Appli.App.Traduction(" dans votre fichier de départ."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        CHUpdateInsert.Checked = False
                        CHUpdateInsert_CheckedChanged(Nothing, Nothing)
                        Exit Sub
                    Else
                        ' Only the first primary key column is ticked automatically, by a
                        ' case-insensitive header match. Its DESTINATION is cleared and locked, so
                        ' the key is used for lookup and never written. Any further key columns
                        ' must be ticked by hand.
                        If _Pol.CurrentDt.PrimaryKey(0).ColumnName.ToUpper = dr("COLUMN").ToString.ToUpper Then
                            dr("PRIMARYKEY") = True
                            dr("__ReadOnly__DESTINATION") = True
                            dr("DESTINATION") = DBNull.Value
                        Else
                            dr("PRIMARYKEY") = False
                        End If
                    End If
                End If
            Next
            Pg.Refresh()
        End If
        InfoUpdate.Visible = CHUpdateInsert.Checked
    End Sub
    Private Sub ChFirstLine_CheckedChanged(sender As Object, e As EventArgs) Handles ChFirstLine.CheckedChanged
        If Me.Created Then
            LoadData()
        End If
    End Sub
    Private Sub BtnExec_Click(sender As Object, e As EventArgs) Handles BtnExec.Click

        For Each dr As DataRow In Dtp.Rows
            ' FIELD is resolved again because the user may have changed DESTINATION choices after
            ' the last toggle.
            If Not IsDBNull(dr("DESTINATION")) Then dr("FIELD") = DestinationField.Select("TRADUCTION = '" + dr("DESTINATION").Replace("'", "''") + "'")(0)("name")
        Next
        Dim Cles As DataRow() = Dtp.Select("PRIMARYKEY = 1")
        ' Every ticked key column filters an update's lookup, so a composite key finds its own row.
        Dim Where As String = String.Join(" AND ", Cles.Select(Function(K, N) "[" & K("COLUMN").ToString.Replace("]", "]]") & "] = @p" & N))
        Dim IndexCle As Integer
        Dim Ndr As DataRow
        Dim NbrError As Integer = 0
        Pb.Value = 0

        If CHUpdateInsert.Checked Then
            If Dtp.Select("PRIMARYKEY = 1").Length = 0 Then
                PolyMessage(Appli.App.Traduction("Dans un collage avec mise à jour, vous devez indiquer une colonne de clé primaire"), Appli.App.Traduction("Collage de données"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            For Each cp As DataColumn In _Pol.CurrentDt.PrimaryKey
                ' Each primary key column of the current table must appear as a ticked row whose
                ' COLUMN header carries its name. Otherwise the update is refused.
                If Dtp.Select("COLUMN = '" & cp.ColumnName & "' AND PRIMARYKEY = 1").Length = 0 Then
                    PolyMessage(Appli.App.Traduction("Vous n'avez pas cochez l'ensemble des colonnes de clé primaire.") & vbCrLf & Appli.App.Traduction("Vous ne pouvez pas mettre à jour les données."), Appli.App.Traduction("Collage de données"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            Next
        End If

        RTB.Text = Nothing
        Dim Error0 As Boolean = False
        ' J'initialise un parser basic pour pouvoir analyser le fichier coller et répliquer au mieux l'info dans Séquoia
        Dim MyReader As Microsoft.VisualBasic.FileIO.TextFieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(New MemoryStream(System.Text.Encoding.Default.GetBytes(_Datas.Replace("¥", vbCrLf))), System.Text.Encoding.Default)
        MyReader.SetDelimiters(vbTab)
        MyReader.HasFieldsEnclosedInQuotes = True
        'C'est une mise a jour
        If CHUpdateInsert.Checked Then
            Try
                ' IndexCle is the first ticked key's field position. It is used only to name a
                ' record that is not found.
                Ndr = Dtp.Select("PRIMARYKEY = 1")(0)
                IndexCle = Dtp.Rows.IndexOf(Ndr)
            Catch ex As Exception

            End Try
        End If
        Dim tr As New List(Of String())
        While MyReader.EndOfData = False
            tr.Add(MyReader.ReadFields)
        End While

        ' Skips record 0 when it is a header. Progress is (i+1)/count*100; for example, 4 records
        ' give 50 at i=1 and 100 at i=3.
        For i As Integer = IIf(ChFirstLine.Checked, 1, 0) To tr.Count - 1
            Pb.Value = Convert.ToInt32(CDec((i + 1) / tr.Count) * 100)
            If CHUpdateInsert.Checked Then
                Try
                    ' The query parameters come from the same record, one per ticked key, taken at
                    ' that key row's field position. They bind to @p0, @p1 and so on in the order
                    ' of Cles.
                    Ndr = Pold.GetDataQuery("SELECT * FROM " & _Pol.TableMain & " WHERE " & Where, _Pol.TableMain, False, False, False, Nothing, 30000, False, False, Cles.Select(Function(K) CObj(GetInfoWithoutStartCrLfParenthese(tr(i)(Dtp.Rows.IndexOf(K))))).ToArray).Rows(0)
                Catch ex As Exception
                    Error0 = True
                    WriteRTB("L'élément " & tr(i)(IndexCle) & " n'a pas été trouvé dans la table " & _Pol.TableMain, Color.Red)
                    ' A key that is not found sets Error0 but does not add to NbrError. The record
                    ' is then skipped.
                    Ndr = Nothing
                End Try
            Else ' C'est une création
                Ndr = GetNewDatarow(_Pol.CurrentPolyGrid, Nothing)
            End If
            If Not Ndr Is Nothing Then
                Try
                    For j As Integer = 0 To tr(i).Length - 1
                        Dim Info As String = GetInfoWithoutStartCrLfParenthese(tr(i)(j))
                        ' Only mapped fields are written, and in update mode only non-key fields.
                        ' Key rows had DESTINATION cleared, so they are excluded either way.
                        If IsNull(Dtp.Rows(j)("DESTINATION"), "") <> "" Then
                            If (Not CHUpdateInsert.Checked) Or (CHUpdateInsert.Checked And Not IsNull(Dtp.Rows(j)("PRIMARYKEY"), False)) Then

                                ' Mise en forme de la données 
                                Dim Dn
                                ' An empty cell becomes DBNull. Doubled quotes collapse to one,
                                ' then trailing LFs and after them trailing CRs are stripped; for
                                ' example "x" CR LF becomes "x".
                                If Info = "" Then
                                    Dn = DBNull.Value
                                Else
                                    Dn = Info.Replace("""""", """")
                                End If
                                Do While Dn.ToString.EndsWith(vbLf)
                                    Dn = Dn.ToString.Substring(0, Dn.ToString.Length - 1)
                                Loop
                                Do While Dn.ToString.EndsWith(vbCr)
                                    Dn = Dn.ToString.Substring(0, Dn.ToString.Length - 1)
                                Loop

                                ' Remplissage de la données 
                                Try
                                    If Ndr.Table.Columns.Contains(Dtp.Rows(j)("FIELD")) Then

                                        Dim c As DataColumn = Ndr.Table.Columns(Dtp.Rows(j)("FIELD"))
                                        ' All listed numeric types go through CDec after ", " is
                                        ' replaced by ".". A failed conversion lands in the Catch
                                        ' below, is logged and leaves that column unchanged.
                                        If c.DataType.ToString = "System.Decimal" Or c.DataType.ToString = "System.Double" Or c.DataType.ToString = "System.Int32" Or c.DataType.ToString = "System.Int16" Or c.DataType.ToString = "System.Int64" Then
                                            If Not IsDBNull(Dn) Then Dn = CDec(Dn.ToString.Replace(", ", "."))
                                        End If
                                        If c.DataType.ToString = "System.Boolean" Then
                                            ' French or English words become 1 or 0 before CBool.
                                            ' Example: "VRAI" becomes "vrai", then "1", then True.
                                            If Not IsDBNull(Dn) Then Dn = CBool(Dn.ToString.ToLower.Replace("vrai", 1).Replace("faux", 0).Replace("true", 1).Replace("false", 0))
                                        End If

                                        Ndr.Item(Dtp.Rows(j)("FIELD")) = Dn
                                    End If
                                Catch ex As Exception
                                    Error0 = True
                                    ' The reported line number counts data records from 1, whether
                                    ' or not a header row exists.
                                    WriteRTB((IIf(RTB.Text = "", "", vbCrLf) + "Erreur ligne " + (i + IIf(ChFirstLine.Checked, 0, 1)).ToString + " sur la donnée " + Info + "  -  " + ex.Message), Color.Red)
                                End Try
                            End If
                        End If
                    Next
                Catch ex As Exception
                    ' An exception outside the per-cell Try aborts the whole paste, even though
                    ' earlier records were already passed to SaveDataRow. One example is a record
                    ' with more fields than Dtp has rows, which makes Dtp.Rows(j) fail.
                    PolyMessage(Appli.App.Traduction("Les données ne sont pas compatibles pour être collé dans Séquoia"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End Try

                Try
                    If Not CHUpdateInsert.Checked Then
                        ' Only new rows need adding to their table. Updated rows already belong to
                        ' the table returned by the query.
                        If Ndr.RowState = DataRowState.Detached Then Ndr.Table.Rows.Add(Ndr)
                    End If
                Catch ex As Exception
                    Error0 = True
                    NbrError += 1
                    WriteRTB((vbCrLf + "ATTENTION : Erreur " + IIf(CHUpdateInsert.Checked, "de mise à jour de la", "d'insertion de") + " ligne " + (i + IIf(ChFirstLine.Checked, 0, 1)).ToString + " - " + ex.Message), Color.Red)
                End Try

                If Ndr IsNot Nothing Then
                    ' A return of 1 counts as a failed save and is reported as a foreign key
                    ' problem.
                    If Pold.SaveDataRow(Ndr, False, "") = 1 Then
                        Error0 = True
                        NbrError += 1
                        WriteRTB((vbCrLf + "ATTENTION : Erreur " + IIf(CHUpdateInsert.Checked, "de mise à jour de la", "d'insertion de") + " ligne " + (i + IIf(ChFirstLine.Checked, 0, 1)).ToString + " - Une contrainte de clé étrangère semble ne pas être respectée"), Color.Red)
                    End If
                End If

            End If

        Next
        Pb.Value = 100
        ' The totals exclude the header record. NbrError counts only failed adds and saves, while
        ' Error0 also covers cell errors and keys that were not found.
        If Error0 Then
            If NbrError = 0 Then
                WriteRTB(vbCrLf + vbCrLf + "Des erreurs se sont produites mais les " + (tr.Count - IIf(ChFirstLine.Checked, 1, 0)).ToString + " enregistrements ont quand même pu être " + IIf(CHUpdateInsert.Checked, "modifiés", "insérés") + ".", Color.Red)
            Else
                WriteRTB(vbCrLf & vbCrLf & NbrError.ToString & " enreg. non pris en compte sur les " & (tr.Count - IIf(ChFirstLine.Checked, 1, 0)).ToString & " !", Color.Red)
            End If
        Else
            WriteRTB(vbCrLf + vbCrLf + "Les " + (tr.Count - IIf(ChFirstLine.Checked, 1, 0)).ToString + " enreg. ont été " + IIf(CHUpdateInsert.Checked, "modifiés", "insérés") + " avec succès !", Color.Green)
        End If
        RTB.SelectionStart = RTB.TextLength

        ' Reveals the log half the width of the splitter. It then reloads the Polymorphe with its
        ' current filter and refreshes its search, so the pasted rows appear.
        SC.SplitterDistance = SC.Width / 2
        SC.Panel2Collapsed = False
        BtnClose.Visible = True
        _Pol.LoadData(_Pol.Where, False, Nothing)
        If Not _Pol.PolySearch Is Nothing Then _Pol.PolySearch.LoadData(_Pol.PolySearch.SQLSearch)
    End Sub
    ''' <summary>
    ''' Appends colored text at the end of the log. The caret must already be at the end, so both
    ''' this method and BtnExec move it there. A CRLF is added first unless the log is empty.
    ''' </summary>
    Private Sub WriteRTB(Text As String, C As Color)
        RTB.SelectionColor = C
        RTB.SelectedText += IIf(RTB.Text = "", "", vbCrLf) + Text
        RTB.SelectionStart = RTB.TextLength
    End Sub
    Private Sub PasteData_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    ''' <summary>
    ''' The titles in DESTINATION change with this option. So the list is rebuilt, and the
    ''' update-mode handler is re-run to reload Dtp and re-derive FIELD.
    ''' </summary>
    Private Sub ChkPhysicalName_CheckedChanged(sender As Object, e As EventArgs) Handles ChkPhysicalName.CheckedChanged
        If Me.Created Then
            LoadList()
            CHUpdateInsert_CheckedChanged(Nothing, Nothing)
        End If
    End Sub
End Class
