' Deletes and copies data shown in a PolyGrid. The delete path asks for confirmation and lets the
' Pols before-delete hook cancel through the shared CancelDeletedDatarow flag. It then journals
' each row through InsertDeleteDatarowInJournalEvt, marks it deleted and saves it through Pold,
' and finally moves the current cell and refreshes the grid. The copy path builds clipboard text,
' RTF or an image from the selected cells or zones, escaping values with GetValidCopyValue. For
' grids bound to a Polymorphe it also keeps the selected rows in General.DtCopy with a Cut marker
' so a later paste can find them.
Imports System.ComponentModel
Imports System.IO
Imports System.Management
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Windows.Forms.VisualStyles
Imports Microsoft.Office.Interop

Imports System.Windows.Forms
Imports System.Reflection
Imports Sequoia_PX_NET._2DallaLix

Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports System.Net.Mime
Imports Microsoft.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Data.Common
Imports SQPZFunctions
Imports SQPZFunctions.General.WinForm
Imports SQPZFunctions.Dorrovia
Imports System.Diagnostics.Process
Imports System.Drawing.Printing
Imports SQPZFunctions.Appli.App
Imports System.Security.Cryptography
Imports SQPZFunctions.Geo
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32


#Disable Warning BC42105, BC42105, BC42106, BC42106, BC42355, BC42356, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016
Partial Public Module GlobalPolymorphe

    ''' <summary>
    ''' Deletes the grid's selected rows, or the single current record when the PolyGrid is not a
    ''' grid, after a Yes/No prompt whose default button is No.
    ''' </summary>
    Sub PolyGrid_DeleteRecord(P As PolyGrid)
        Dim DoDelete As Boolean
        Dim re As DialogResult
        ' The flag is reset before the hook runs, so a cancel left over from an earlier delete
        ' does not block this one.
        CancelDeletedDatarow = False
        If P.Pol IsNot Nothing Then GlobalFunctions.Pols.Polymorphe_BeforeDeletedDataRow(P)
        If Not CancelDeletedDatarow Then
            Dim ArboView As Boolean = False
            Dim nDelete As Short = 0

            If P.IsGrid Then
                If P.Pol IsNot Nothing Then
                    If P.Pol.TableMain = "NOMENCLATURE" Then
                        ' On the NOMENCLATURE tree view, only rows whose __ArboView value is
                        ' exactly three characters long count as first-level links that may be
                        ' deleted. If none of the selected rows has such a value, the user is
                        ' warned and nothing is deleted.
                        If P.Pol.CurrentDt.Columns.Contains("__ArboView") Then
                            ArboView = True

                            For Each R As DataRow In P.SelectedRows
                                If R("__ArboView").ToString.Length = 3 Then
                                    nDelete += 1
                                End If
                            Next
                            If nDelete = 0 Then
                                PolyMessage(App.Traduction("Sur l'Arbo, par sécurité des cas d'emploi, vous ne pouvez supprimer uniquement le niveau 1, vous devez visualiser l'arbo du sous-ensemble pour effectuer ces suppressions."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                                Exit Sub
                            End If
                        End If
                    End If
                End If
                ' Subtraction binds before the comparison, and the comparison before And. The
                ' extra warning therefore appears only when some selected rows are deeper than
                ' level 1: for example, 5 selected rows with 2 first-level ones gives 2 - 5 = -3,
                ' which is below 0.
                Dim Mess As String = If((ArboView And nDelete - P.SelectedRows.Count < 0), vbCrLf & "Sur l'arbo, par sécurité des cas d'emploi, seules les liens de premier niveau seront supprimés.", "")
                Mess &= vbCrLf & "Attention les lignes soldées ne seront pas supprimées."
                Dim ListDr As List(Of DataRow) = P.SelectedRows
                If IsNothing(ListDr) Then Exit Sub
                ' MaxDelete caps how many rows the loop handles, and zero or less means no cap.
                ' With MaxDelete 10 and 25 rows selected, the loop stops after 10 rows, and
                ' skipped rows count towards those 10.
                Dim CntDelete As Integer = If(P.MaxDelete > 0, P.MaxDelete, ListDr.Count)

                re = PolyMessage(App.Traduction("Etes-vous certain de vouloir supprimer ") & If(ListDr.Count = 1, App.Traduction("cet enregistrement."), App.Traduction("ces ") & ListDr.Count.ToString & App.Traduction(" enregistrements.")) & If(CntDelete < ListDr.Count, vbCrLf & App.Traduction("Le maximum d'enregistrement autorisé à supprimer est de ") & P.MaxDelete.ToString, "") & Mess, "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If re = DialogResult.Yes Then
                    Dim nT As Integer = ListDr.Count
                    Dim iDr As Integer = 0
                    For Each Dr As DataRow In ListDr
                        iDr += 1
                        PolyStatusInfos("Suppresion de  l'enregistremetn N° " & iDr.ToString & "/" & nT.ToString, Nothing)
                        ' Percentage of rows handled so far; row 3 of 12 gives 3 / 12 * 100 = 25.
                        StProgress.Value = (iDr / nT) * 100

                        DoDelete = True
                        If ArboView Then
                            ' On the tree view, any row deeper than level 1 is kept even if it was
                            ' selected.
                            If Dr("__ArboView").ToString.Length > 3 Then
                                DoDelete = False
                            End If
                        End If
                        ' When a SOLDE column exists, a settled row is kept too, on top of the level
                        ' check above. A null SOLDE counts as false, so it does not stop the delete.
                        If Dr.Table.Columns.Contains("SOLDE") Then DoDelete = DoDelete AndAlso Not Isnull(Dr("SOLDE"), False)
                        If DoDelete Then
                            ' The journal entry is written before Delete because a deleted
                            ' DataRow's current values can no longer be read.
                            InsertDeleteDatarowInJournalEvt(Dr, P)
                            P.EventDeleteDatarow(Dr)
                            Dr.Delete()
                            ' Each row is saved as soon as it is marked deleted, so the rows are
                            ' removed one by one rather than in a single batch.
                            Pold.SaveDataRow(Dr, True, "")
                        End If
                        CntDelete -= 1
                        ' CntDelete counts down on every row, whether or not the row was deleted.
                        If CntDelete = 0 Then Exit For
                    Next
                    PolyStatusInfos("Traitement terminé", Nothing)
                    StProgress.Value = 0
                    If P.Pol IsNot Nothing Then
                        ' Planning task links are reloaded because they may refer to tasks that
                        ' were just removed.
                        If P.Pol.TableMain = "PLANNING_TACHES" And P.Pl IsNot Nothing Then
                            P.Pl.Pp.LoadLinks()
                        End If
                    End If
                    ' Moves the current cell up by the number of selected rows and clamps it at 0.
                    ' Current row 8 with 3 rows selected gives row 5; with no current cell the
                    ' start value is 0.
                    Dim iNewRow As Integer = If(P.CurrentCell?.Row, 0) - ListDr.Count
                    If iNewRow <= 0 Then iNewRow = 0
                    ' CurrentDr is cleared because it may refer to a row that was just deleted.
                    P.CurrentDr = Nothing
                    If P.CurrentCell IsNot Nothing Then P.CurrentCell = GetCellByRowColum(P, iNewRow, P.CurrentCell.Column)
                    If P.Pol IsNot Nothing Then
                        P.Pol.RefreshCurrentData(Nothing)
                    End If
                    ' The tree view is reloaded in full so the remaining levels are rebuilt after
                    ' links were removed.
                    If ArboView Then
                        P.Pol.RefreshDatas()
                    End If
                    AdjustVerticalScrollBar(P)

                End If
            Else
                ' Form mode deletes only the current record, with no level or SOLDE check.
                re = PolyMessage(App.Traduction("Etes-vous certain de vouloir supprimer cet enregistrement."), "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If re = DialogResult.Yes Then
                    InsertDeleteDatarowInJournalEvt(P.CurrentDr, P)
                    ' The filter on the __PK__ column is built before Delete because the key can
                    ' no longer be read from the deleted row. It drops the record from the search
                    ' list only when the save did not report Failed.
                    Dim __PKClause As String = "[__PK__" & P.CurrentDt.PrimaryKey(0).ColumnName & "] = '" & P.CurrentDr(P.CurrentDt.PrimaryKey(0).ColumnName).ToString & "'"
                    P.CurrentDr.Delete()
                    If Pold.SaveDataRow(P.CurrentDr, True, "") <> PolyData.SaveResponse.Failed Then
                        If P.Pol?.PolySearch IsNot Nothing Then
                            P.Pol.PolySearch.DeleteDataRowInPolymorhe(__PKClause)
                        End If
                        P.Pol?.RefreshDatas()
                    End If
                End If
            End If
            ' For BESOIN a full data refresh replaces the totals recalculation and repaint below,
            ' and the method returns at once.
            If P.Pol IsNot Nothing Then If P.Pol.TableMain.ToUpper = "BESOIN" Then P.Pol.RefreshDatas() : Exit Sub

            ' Totals are recomputed after any delete path that did not return early.
            CalculatePolygridTotal(P)
            P.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Journals a row about to be deleted, but only when the grid is bound to a Polymorphe. Each
    ''' column value is appended followed by ';', and columns that throw are silently skipped. For
    ''' the TIERS table this dump is discarded and the message carries only the TIERS code.
    ''' </summary>
    Private Sub InsertDeleteDatarowInJournalEvt(Dr As DataRow, P As PolyGrid)
        If P.Pol IsNot Nothing Then
            Dim Sb As New StringBuilder
            For i As Integer = 0 To Dr.Table.Columns.Count - 1
                Try
                    Sb.Append(Dr(i).ToString & ";")
                Catch ex As Exception

                End Try
            Next
            If Dr.Table.TableName = "TIERS" Then
                App.InsertJournalEvt(P.Pol.Id, "Suppression Enregistrement", "Selon la loi RGPD, seul le code du Tiers " + Dr("TIERS") + " n'est conservé sur la suppression d'un Tiers.", "", Dr)
            Else
                App.InsertJournalEvt(P.Pol.Id, "Suppression Enregistrement", Sb.ToString, "", Dr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks one of two copy paths by machine name. One hands the selected cells to
    ''' PolymorpheFunctions.CopyDatas; the other builds tab-separated text here. Returns False on
    ''' the early exits, such as no current cell or no zone, and True otherwise.
    ''' </summary>
    Function CopySelection(P As PolyGrid, Cut As Boolean) As Boolean

        If My.Computer.Name = "DEVSTATION.example" Then
            If P.ExportForbidden Then
                Call General.ShowMsg("La fonction copier est désactivée sur cette grille pour votre profil.", General.TypeMessage.Avertissement, Nothing, "Séquoia Px-Pz", 0, "", False)
                Return False
            End If

            Dim cells As New List(Of SQPZFunctions.Polymorphe.PolyGridCopyCell)
            Dim iLine As Integer = -1
            Dim bPairLine As Boolean = False
            Dim bSelectRows As Boolean = P.SelectedRows.Count > 0
            ' Cells are ordered by row, then column. bPairLine flips each time the row changes, so
            ' successive source rows alternate between True and False.
            For Each Cel As PolyCell In P.SelectedCells.OrderBy(Function(e) e.Row).ThenBy(Function(e) e.Column).ToList
                If iLine <> Cel.Row Then
                    bPairLine = Not bPairLine
                    iLine = Cel.Row
                End If
                Dim FieldName As String = Cel.FieldNameWithoutAccodance

                ' Display holds a field pattern in braces; "{LIBELLE}" becomes "LIBELLE". That
                ' name is used only if the row's table has such a column; otherwise the cell's own
                ' field name is kept.
                If Cel.Display <> "" Then
                    FieldName = Cel.Display.replace("{", "").replace("}", "")
                    If Not Cel.Dr.Table.Columns.Contains(FieldName) Then
                        FieldName = Cel.FieldNameWithoutAccodance
                    End If
                End If
                cells.Add(New SQPZFunctions.Polymorphe.PolyGridCopyCell(bPairLine, Cel.Dr, FieldName, Cel.Title))
            Next

            ' Cells contient tout ce dont on a besoin pour copier/couper
            ' Et donc les HeadersColumns Polymorphe et Display seront remplacés par celui de la règle d'affichage

            Dim data As Object = SQPZFunctions.Polymorphe.PolymorpheFunctions.CopyDatas(cells, My.Computer.Keyboard.ShiftKeyDown, bSelectRows, Cut)
            ' A string starting with {\rtf1 goes through a RichTextBox so that the clipboard
            ' receives rich text. Any other string is copied as plain text, and a non-string
            ' result is read as an image stream.
            If data IsNot Nothing Then
                If data.GetType Is GetType(String) Then
                    If data.ToString.StartsWith("{\rtf1") Then
                        Try
                            Dim c As New RichTextBox()
                            c.Rtf = data.ToString()
                            c.SelectAll()
                            c.Copy()
                        Catch

                        End Try
                    Else
                        My.Computer.Clipboard.SetText(data.ToString)
                    End If
                Else
                    My.Computer.Clipboard.SetImage(Image.FromStream(data))
                End If
            End If

            Return True
        Else

            If P.CurrentCell Is Nothing Then Return False
            If P.CurrentDt Is Nothing Then Return False

            ' The previous binary copy file and DtCopy are cleared first, so a paste cannot pick
            ' up data from an earlier copy.
            If File.Exists(FileDataRowCopy) Then File.Delete(FileDataRowCopy)
            If General.DtCopy IsNot Nothing Then General.DtCopy = Nothing

            ' A byte-array column is copied as an image to the clipboard, and its raw bytes are
            ' also written to copy.seq in the startup folder.
            If P.CurrentDt.Columns.Contains(P.CurrentCell.FieldNameWithoutAccodance) Then
                If P.CurrentDt.Columns(P.CurrentCell.FieldNameWithoutAccodance).DataType Is GetType(Byte()) Then
                    If Not IsDBNull(P.CurrentDr(P.CurrentCell.FieldNameWithoutAccodance)) Then
                        Dim Toto As Byte() = P.CurrentDr(P.CurrentCell.FieldNameWithoutAccodance)
                        Dim Img As Image = GetImageFromBytes(Toto)
                        My.Computer.Clipboard.SetImage(Img)
                        Call My.Computer.FileSystem.WriteAllBytes(Application.StartupPath & "\copy.seq", Toto, False)

                        Return True
                    End If
                End If
            End If

            ' Each zone is a string of the form "line1,col1,line2,col2"; "2,0,4,3" covers rows 2
            ' to 4 and columns 0 to 3.
            Dim Zone As List(Of String) = P.SelectedZones
            If Zone.Count = 0 Then Return False
            Dim Rcps As New Text.StringBuilder
            Dim iLine1, iLine2, iCol1, iCol2 As Integer

            If Zone.Count = 1 Then
                iLine1 = Zone(0).Split(",")(0)
                iCol1 = Zone(0).Split(",")(1)
                iLine2 = Zone(0).Split(",")(2)
                iCol2 = Zone(0).Split(",")(3)
                ' A zone of a single cell is copied on its own: RTF through a RichTextBox, a field
                ' cell as its value, and a non-field cell as its FieldName text.
                If iLine1 = iLine2 And iCol1 = iCol2 Then
                    If P.CurrentCell.Format.ToLower = "rtf" Then
                        Try
                            Dim c As New RichTextBox()
                            c.Rtf = P.CurrentDr(P.CurrentCell.FieldNameWithoutAccodance).ToString()
                            With c
                                .SelectAll()
                                .Copy()
                            End With
                        Catch

                        End Try
                        PolyStatusInfos("Données copiées dans le presse-papier", Nothing)
                        Return True
                    Else
                        Try
                            If CellIsField(P, P.CurrentCell) Then
                                My.Computer.Clipboard.SetText(P.CurrentDr(P.CurrentCell.FieldNameWithoutAccodance).ToString)
                            Else
                                My.Computer.Clipboard.SetText(P.CurrentCell.FieldName)
                            End If
                        Catch

                        End Try
                        PolyStatusInfos("Données copiées dans le presse-papier", Nothing)
                        Return True
                    End If
                End If
            End If

            ' With Shift held on a grid, a header line is added with the titles of the columns
            ' inside the first zone's column range. Titles are tab-separated, with the trailing
            ' tab removed.
            If P.IsGrid And My.Computer.Keyboard.ShiftKeyDown Then
                iCol1 = Zone(0).Split(",")(1)
                iCol2 = Zone(0).Split(",")(3)
                For Each Cl As PolyCellStructure In P.Columns
                    If Cl.ColumnIndex >= iCol1 And Cl.ColumnIndex <= iCol2 Then
                        Rcps.Append(GetValidCopyValue(Cl.Title)).Append(vbTab)
                    End If

                    '   Attention on doit retirer tout ce qui ne correspond pas à la copie
                    If P.ExportForbidden Then Exit For
                Next
                If Rcps.ToString <> "" Then Rcps.Remove(Rcps.Length - 1, 1)

                Rcps.Append(vbLf)
            End If

            For Each s As String In Zone
                iLine1 = s.Split(",")(0)
                iCol1 = s.Split(",")(1)
                iLine2 = s.Split(",")(2)
                iCol2 = s.Split(",")(3)
                For iL As Integer = iLine1 To iLine2
                    Dim Dr As DataRow

                    ' And binds tighter than Or, so this reads (iL < Bs.Count And IsGrid) Or Not
                    ' IsGrid. Grid lines past the end of the binding source are skipped, while a
                    ' form always uses its current row.
                    If iL < P.Bs.Count And P.IsGrid Or Not P.IsGrid Then
                        If P.IsGrid Then
                            Dr = P.Bs(iL).row
                        Else
                            Dr = P.CurrentDr
                        End If

                        For iC As Integer = iCol1 To iCol2
                            If P.IsGrid Then
                                Rcps.Append(GetValidCopyValue(Isnull(Dr(P.Columns(iC).FieldNameWithoutAccodance).ToString, "")))
                                ' Tabs go between columns but not after the last one. When
                                ' ExportForbidden is set, all three loops exit after the first
                                ' value, so only one cell is copied.
                                If iC < iCol2 And Not P.ExportForbidden Then Rcps.Append(vbTab)
                            Else
                                Dim Cel As PolyCell = GetCellByRowColum(P, iL, iC)
                                Dim s2 As String = Cel.FieldNameWithoutAccodance
                                If s2 <> "" Then
                                    If CellIsField(P, Cel) Then
                                        Rcps.Append(GetValidCopyValue(Isnull(Dr(s2), "")).ToString)

                                    Else
                                        Rcps.Append(s2)
                                    End If
                                    If iC < iCol2 And Not P.ExportForbidden Then Rcps.Append(vbTab)
                                End If
                            End If
                            If P.ExportForbidden Then Exit For
                        Next
                        Rcps.Append(vbLf)
                    End If
                    If P.ExportForbidden Then Exit For
                Next
                If P.ExportForbidden Then Exit For
            Next

            If Rcps.Length > 0 Then
                ' The line feed added after the last line is removed so the clipboard text does
                ' not end with an empty row.
                If Rcps(Rcps.Length - 1) = vbLf Then Rcps.Remove(Rcps.Length - 1, 1)
                My.Computer.Clipboard.SetText(Rcps.ToString)
            End If

            ' Tentative de Copy dans la table DtCopy, pour été sur que l'on sait par quelle API l'entée est faite lors d'un collage
            If P.CurrentDt IsNot Nothing Then
                ' DtCopy gets the table's columns but none of its rows. It adds a __DR__ORIGINE
                ' column pointing back to each selected source row and a Cut extended property, so
                ' a paste can tell a copy from a cut.
                If P.IsGrid And P.Pol IsNot Nothing Then
                    General.DtCopy = P.CurrentDt.Copy
                    General.DtCopy.Clear()
                    General.DtCopy.Columns.Add("__DR__ORIGINE", GetType(DataRow))
                    General.DtCopy.ExtendedProperties.Add("Cut", Cut)
                    For Each DrSel As DataRow In P.SelectedRows
                        General.DtCopy.Rows.Add(DrSel.ItemArray)
                        General.DtCopy.Rows(General.DtCopy.Rows.Count - 1)("__DR__ORIGINE") = DrSel
                    Next
                End If
            End If
            PolyStatusInfos("Données copiées dans le presse-papier", Nothing)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Quotes a value for tab-separated clipboard text. If it contains a quote, tab, CR or LF, the
    ''' value is wrapped in quotes and inner quotes are doubled, so a"b becomes "a""b". Any other
    ''' value is returned unchanged.
    ''' </summary>
    Private Function GetValidCopyValue(Value As String) As String
        If Value.Contains("""") Or Value.Contains(vbTab) Or Value.Contains(vbCr) Or Value.Contains(vbLf) Then
            Return """" & Value.Replace("""", """""") & """"
        Else
            Return Value
        End If
    End Function
End Module
#Enable Warning BC42105, BC42105, BC42106, BC42106, BC42355, BC42356, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016, BC42016
