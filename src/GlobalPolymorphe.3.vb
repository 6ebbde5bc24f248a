' Handles a mouse press on a PolyGrid by trying a fixed series of hit tests until one of them
' takes the click. The tests cover an open edit box, a touch-key cell, a cell's right-edge button
' or filter popup, a tree expander, and the column-header band (resize, design-mode column
' selection, header menu or combo multi-select toggle). If none of them takes the click, it falls
' to an ordinary cell press, which starts a selection, an Alt drag, a checkbox toggle or a
' hyperlink. PolyGrid_MouseDown drives the sequence, and a Test* helper returning True ends it
' early. State is shared through grid members such as CurrentCell, StartRow, CurrentFilter,
' ArboViewFilter and BoxSelectedDatarow, and through module fields IsBuildSelectedCell,
' DrsDragDrop and _PolyFilter.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO
Imports System.Xml
Imports Microsoft.VisualBasic.ApplicationServices
Imports SQPZFunctions

Partial Public Module GlobalPolymorphe


    Friend Sub PolyGrid_MouseDown(ByVal P As PolyGrid, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' With more than one cell selected, any non-left press returns at once and leaves the
        ' selection as it is.
        If P.SelectedCells?.Count > 1 AndAlso e.Button <> MouseButtons.Left Then
            Exit Sub
        End If

        ' An open edit box is discarded when the press lands on the top row of a grid showing the
        ' filter row; otherwise it is validated, unless Pcb is set.
        If P.Txt IsNot Nothing Then
            If P.IsGrid And P.CurrentCell.Top = 0 And P.ViewFilter Then
                DestroyTxt(P)
            ElseIf P.Pcb Is Nothing Then
                Txt_Validating(P.Txt, Nothing)
            End If
        End If
        If P.PRBCreate IsNot Nothing Then
            P.PRBCreate.PgClic(P)
        End If

        ' When the cursor shows the resize arrow, X is shifted 6 pixels left so a press on a
        ' column border resolves to the column left of it.
        Dim Pc As PolyCellStructure = GetPolyCellStructureByPosition(P, e.X - If(P.Cursor = Cursors.SizeWE, 6, 0), e.Y)
        If Pc Is Nothing Then Exit Sub


        ' CurrentCell is set before the hit tests below because they read it.
        P.CurrentCell = GetCellByPosition(P, e.X, e.Y)
        If TestTactileAuto(P) Then Exit Sub

        ' And binds tighter than Or, so these tests run for non-grids, for grids without a row
        ' header, or when X is past DefaultRowHeaderWidth.
        If Not P.IsGrid Or P.ViewRowHeader And e.X > DefaultRowHeaderWidth Or Not P.ViewRowHeader Then
            If TestClicButtonCell(P, Pc, e) Then Exit Sub
            If TestClicArboView(P, e) Then Exit Sub
            If TestClicGroupPlusMinus(P, e) Then Exit Sub
        End If
        ' This is the header band between GetTopOfColumnHeader and GetTopOfFirstLine, right of any
        ' row header; it is skipped while a resize is already in progress.
        If P.IsGrid And P.ColumnResize Is Nothing And P.ViewColumnHeader And e.Y >= GetTopOfColumnHeader(P) And e.Y <= GetTopOfFirstLine(P) And e.X > If(P.ViewRowHeader, DefaultRowHeaderWidth, 0) Then
            If P.Cursor = Cursors.SizeWE Then
                P.ColumnResize = GetPolyCellStructureByPosition(P, e.X - 6, e.Y)
            ElseIf P.Create Then
                P.CurrentCell = GetCellByPosition(P, e.X, e.Y)
                P.SelectedZones.Clear()
                ' Replaces the selection with one zone whose row bounds are -1 and whose column
                ' bounds are both the clicked column.
                P.SelectedZones.Add("-1," & P.CurrentCell.Column.ToString & ",-1," & P.CurrentCell.Column.ToString)
                P.Refresh()
            Else
                P.ColumnHeaderClick = Pc
                CType(P.CmnuColumnHeader, ToolStrip).Items(0).Text = Appli.App.Traduction("Colonne") & " " & Appli.App.Traduction(Pc.Title)
                ' Inside a combo's list, the first 12 pixels of the leftmost header either open
                ' the menu (single select) or invert membership of every bound row in
                ' BoxSelectedDatarow.
                If P.ParentPolyCombo IsNot Nothing And Pc.Left = 0 And e.X <= 12 Then
                    If Not P.ParentPolyCombo.MultiSelect Then
                        CType(P.CmnuColumnHeader, ToolStripDropDown).Show(P, New Point(e.X, e.Y))
                    Else
                        For Each Dr As DataRowView In P.Bs
                            If P.BoxSelectedDatarow.Contains(Dr.Row) Then
                                P.BoxSelectedDatarow.Remove(Dr.Row)
                            Else
                                P.BoxSelectedDatarow.Add(Dr.Row)
                            End If
                        Next
                    End If
                Else
                    CType(P.CmnuColumnHeader, ToolStripDropDown).Show(P, New Point(e.X, e.Y))
                End If
            End If
        ElseIf P.ColumnResize Is Nothing AndAlso P.CurrentCell IsNot Nothing Then
            ' StartRow = -3 means no anchor is set. The first press records the anchor cell, and
            ' StartSelectedRow is True when it fell in a grid's row header.
            If P.StartRow = -3 Then
                P.StartRow = P.CurrentCell.Row
                P.StartColumn = P.CurrentCell.Column
                P.StartSelectedRow = (P.IsGrid And e.X <= DefaultRowHeaderWidth And P.ViewRowHeader)
            End If

            BuildSelectedCells(P, e.X)
            ' IsBuildSelectedCell is set here and reset in this file only by the Alt drag branch.
            IsBuildSelectedCell = True
            If P.CurrentCell IsNot Nothing Then

                ' Alt turns the press into a drag. PgPolymorphes or design grids drag the grid
                ' itself, GED grids drag the selected file list, and other grids drag their
                ' selected rows via DrsDragDrop with a fixed marker string as payload.
                If My.Computer.Keyboard.AltKeyDown Then
                    If P.Name = "PgPolymorphes" Or P.Create Then
                        P.DoDragDrop(P, DragDropEffects.Copy)
                    End If
                    If P.GED Then
                        Dim d As New DataObject
                        d.SetFileDropList(_GED.GetSelectedFileList)
                        P.DoDragDrop(d, DragDropEffects.Copy)
                    ElseIf Not P.Create Then
                        DrsDragDrop = P.SelectedRowsByCell
                        ' For a BESOIN table, a first selected row whose CLE is "000" cancels the
                        ' row drag.
                        If P.Pol IsNot Nothing AndAlso (P.Pol.TableMain = "BESOIN" And P.CurrentDt.Columns.Contains("CLE") And DrsDragDrop IsNot Nothing) AndAlso P.SelectedRowsByCell(0)("CLE") = "000" Then
                            DrsDragDrop = Nothing
                        End If
                        If DrsDragDrop IsNot Nothing Then
                            P.DoDragDrop("Sequoia_DrsDragDrop", DragDropEffects.Copy)
                        End If
                    End If
                    ' Clearing the anchor after a drag makes the next press start a fresh
                    ' selection.
                    P.StartRow = -3
                    IsBuildSelectedCell = False
                End If

                If P.CurrentCell IsNot Nothing Then
                    If P.Create Then
                        Pols.LoadProperty(P.CurrentCell.Xml)
                    End If

                    ' Checkbox hit box: a square of side DefaultRowHeight*Zoom-10, centred in the
                    ' cell and shifted by the left of the first visible column Hs.Value. Example:
                    ' side 10, cell Left 100, Width 60, Top 40, Height 20, no scroll or row header
                    ' gives x=125, y=45, so presses in 125..135 by 45..55 call SpaceInBooleanCell.
                    Dim w As Decimal = DefaultRowHeight * P.Zoom - 10
                    Dim x As Decimal = -P.Columns(P.Hs.Value).Left + P.CurrentCell.Left + (If(P.ViewRowHeader, DefaultRowHeaderWidth, 0)) + P.CurrentCell.Width / 2 - (w / 2)
                    Dim y As Decimal = P.CurrentCell.Top + P.CurrentCell.Height / 2 - (w / 2)
                    If e.X >= x And e.X <= x + w And e.Y >= y And e.Y <= y + w Then
                        SpaceInBooleanCell(P)
                    End If

                    ' Links are followed only for a hand cursor outside design mode, past the row
                    ' header, with a non-empty field value; errors from following are ignored.
                    If Pc.IsHypertext And P.CurrentDr IsNot Nothing And P.Cursor = Cursors.Hand And Not P.Create And e.X > DefaultRowHeaderWidth Then
                        Try
                            If General.Isnull(P.CurrentDr.Item(Pc.FieldNameWithoutAccodance), "") <> "" Then
                                If P.GED Then
                                    P.GED_FollowHyperLink()
                                Else
                                    FollowHyperLink(P.CurrentDr.Item(Pc.FieldNameWithoutAccodance))
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        End If
        ' Runs for every press that was not consumed earlier, header presses included.
        TestClicButtonSelect(P, Pc, e)
        P.Refresh()
        If P.Un IsNot Nothing Then P.Un.Refresh()
        SendViewMessage(P, "")
    End Sub

    ''' <summary>
    ''' Returns True only when the cell's "tactilekey" attribute has at least five ';' parts and the
    ''' fifth converts to True. "a;b;c;d;true" qualifies; "a;b;c;d" does not. The mouse handler then
    ''' stops after TestCellIsTactileKey.
    ''' </summary>
    Public Function TestTactileAuto(ByVal P As PolyGrid) As Boolean
        If P Is Nothing OrElse P.CurrentCell Is Nothing Then Return False
        If P.CurrentCell.Row < 0 Then Return False
        If P.CurrentCell.Xml Is Nothing Then Return False
        If P.Create Then Return False
        Dim SAttribute As String = P.CurrentCell.Xml.GetAttribute("tactilekey")
        If SAttribute = "" Then Return False
        Dim Str() As String = SAttribute.Split(";")
        If Str.Length < 5 Then Return False
        If Not CBool(General.Isnull(Str(4), "false")) Then Return False

        TestCellIsTactileKey(P, P.CurrentCell.PolyStructure)
        Return True
    End Function

    ''' <summary>
    ''' Handles the last 20*Zoom pixels of a cell: in the filter row it opens the filter popup, and
    ''' in data rows it runs an XD action or ClicButton. Return Nothing in a Boolean function yields
    ''' False, so the handler continues.
    ''' </summary>
    Private Function TestClicButtonCell(ByVal P As PolyGrid, ByVal Pc As PolyCellStructure, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If P.Create Then Return Nothing
        If P.Cursor = Cursors.SizeWE Then Return Nothing
        If e.Button <> MouseButtons.Left Then Return Nothing

        If P.CurrentCell Is Nothing Then Return Nothing
        Dim Pdecell As PolyCell = GetCellByPosition(P, e.X, e.Y)

        ' Columns holding byte arrays get no filter popup.
        If e.Y < GetTopOfColumnHeader(P) And P.ViewFilter Then
            Try
                If P.CurrentDt.Columns(Pc.FieldNameWithoutAccodance).DataType Is GetType(Byte()) Then Return Nothing
                ' d is the cell's right edge after horizontal scrolling. With Left 200, Width 80,
                ' first visible column at 50, no row header and Zoom 1, d=230 and the zone starts
                ' at X=210.
                Dim d As Single = Pc.Left + Pc.Width - P.Columns(P.Hs.Value).Left
                If d + (If(P.ViewRowHeader, DefaultRowHeaderWidth, 0)) - (20 * P.Zoom) <= e.X Then
                    P.CurrentCell = Pdecell
                    BuildSelectedZoneByCurrentCell(P)
                    If _PolyFilter IsNot Nothing Then _PolyFilter.Dispose()
                    _PolyFilter = New PolyFilter()
                    With _PolyFilter
                        .StartPosition = FormStartPosition.Manual
                        .ShowInTaskbar = False
                        .FormBorderStyle = Windows.Forms.FormBorderStyle.None
                        .TopMost = True
                        If .Width < Pdecell.Width Then
                            .Width = Pdecell.Width
                        End If
                        Dim Pos As Point = P.PointToScreen(New Point(Pc.Left + (If(P.ViewRowHeader, DefaultRowHeaderWidth, 0)), Pdecell.Height))
                        Pos.X = Pos.X - P.Columns(P.Hs.Value).Left
                        If .Width < Pc.Width Then .Width = Pc.Width
                        ' Keeps the popup on screen. It shifts left to align with the column's
                        ' right edge near the screen's right side, flips above within 30 pixels of
                        ' the bottom, and then clamps the top at 5 by shrinking the height.
                        If Pos.X + .Width >= Screen.FromPoint(Pos).Bounds.Right Then Pos.X = Pos.X - (.Width - Pc.Width)
                        If Pos.Y + .Height >= Screen.FromPoint(Pos).Bounds.Bottom - 30 Then
                            Pos.Y = Pos.Y - (.Height - Pc.Height)
                            If Pos.Y < 5 Then
                                .Height -= (5 - Pos.Y)
                                Pos.Y = 5
                            End If
                        End If
                        .SetBounds(Pos.X, Pos.Y + 2, .Width, .Height)
                        Dim Dt As DataTable = Nothing
                        ' An existing DataTable filter for the column is passed back so the popup
                        ' starts from the current choices.
                        If P.CurrentFilter.Contains(Pdecell.DisplayWithoutAccodance) AndAlso P.CurrentFilter(Pdecell.DisplayWithoutAccodance).GetType Is GetType(DataTable) Then
                            Dt = P.CurrentFilter(Pdecell.DisplayWithoutAccodance)
                        End If
                        ' The upper half of the filter row for non-boolean columns loads from the
                        ' column definition; the lower half loads values from the binding source.
                        If e.Y <= DefaultRowHeight * P.Zoom / 2 And Not Pc.IsBoolean Then
                            .LoadDataFilter(P.CurrentDt.Columns(Pdecell.DisplayWithoutAccodance), Dt)
                        Else
                            .LoadDataDedoubl(P.Bs, Pdecell.DisplayWithoutAccodance, Dt, Pdecell.PolyStructure.IsColorCell)
                        End If
                        If .ShowDialog() = DialogResult.OK Then
                            ' With a SELECTED column, the filter is kept only while some row has
                            ' SELECTED = 1. Without one, it is replaced and stored only if the
                            ' table has rows. Bs.Filter, totals and the scroll bar are then
                            ' rebuilt from CurrentFilter.
                            If .Dt.Columns.Contains("SELECTED") Then
                                If P.CurrentFilter.Contains(Pdecell.DisplayWithoutAccodance) Then
                                    If .Dt.Select("SELECTED = 1").Length > 0 Then
                                        P.CurrentFilter(Pdecell.DisplayWithoutAccodance) = .Dt
                                    Else
                                        P.CurrentFilter.Remove(Pdecell.DisplayWithoutAccodance)
                                    End If
                                Else
                                    P.CurrentFilter.Add(Pdecell.DisplayWithoutAccodance, .Dt)
                                End If
                            Else
                                If P.CurrentFilter.Contains(Pdecell.DisplayWithoutAccodance) Then
                                    P.CurrentFilter.Remove(Pdecell.DisplayWithoutAccodance)
                                End If
                                If .Dt.Rows.Count > 0 Then P.CurrentFilter.Add(Pdecell.DisplayWithoutAccodance, .Dt)
                            End If
                            Try
                                P.Bs.Filter = GetFilter(P)
                            Catch ex As Exception

                            End Try
                            CalculatePolygridTotal(P)
                            AdjustVerticalScrollBar(P)
                            P.Refresh()
                            SendViewMessage(P, "")
                        End If
                        P.CurrentCell = Pdecell
                    End With
                    Return True
                End If
            Catch ex As Exception
                Return False
            End Try
        End If
        ' Outside the filter row, PolyList children and the grid header band never trigger the
        ' button.
        If P.ParentPolyList IsNot Nothing Then
            Return False
        ElseIf P.IsGrid AndAlso e.Y < GetTopOfFirstLine(P) Then
            Return False
        Else
            Dim d As Single = Pc.Left + Pc.Width - P.Columns(P.Hs.Value).Left
            If d + (If(P.ViewRowHeader, DefaultRowHeaderWidth, 0)) - (20 * P.Zoom) <= e.X Then
                P.CurrentCell = Pdecell
                BuildSelectedZoneByCurrentCell(P)
                ' For fields starting with "{" not disabled at column, grid or row level, the
                ' upper half of the button runs the Action child of the matching XD node. It
                ' consumes the click only when Pol is set; otherwise ClicButton still runs.
                If XD IsNot Nothing AndAlso (Pc.FieldName.StartsWith("{") And Not Pc.Hidden3D And Not P.No3D And Not GetNo3D(P.CurrentDr, Pc.FieldNameWithoutAccodance)) Then
                    Try
                        Dim Node As XmlElement = XD.SelectSingleNode(Pc.FieldNameWithoutAccodance.ToString)
                        If Node IsNot Nothing AndAlso e.Y <= Pdecell.Top + Pdecell.Height / 2 Then
                            If P.Pol IsNot Nothing Then
                                Pols.Action(Node.SelectSingleNode("Action"), "")
                                P.CurrentCell = Pdecell
                                Return True
                            Else
                                Pols.Action(Node.SelectSingleNode("Action"), "")
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                End If
                ' Read-only cells refuse the button unless their format is rtf or text.
                If Is__ReadOnly__(P, P.CurrentDr, P.CurrentCell, False) And Not {"rtf", "text"}.Contains(Pc.Format) Then Return False
                Return ClicButton(P, Pc)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' __No3D__All takes precedence over the per-field __No3D__&lt;FieldName&gt;. A missing row,
    ''' missing columns or an error give False.
    ''' </summary>
    Public Function GetNo3D(ByVal Dr As DataRow, ByVal FieldName As String) As Boolean
        Try
            If Dr Is Nothing Then Return Nothing
            If Dr.Table.Columns.Contains("__No3D__All") Then Return General.Isnull(Dr("__No3D__All"), False)
            If Dr.Table.Columns.Contains("__No3D__" & FieldName) Then Return General.Isnull(Dr("__No3D__" & FieldName), False)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Both button cases are empty and every path returns False, so the handler always continues
    ''' past it.
    ''' </summary>
    Private Function TestClicGroupPlusMinus(ByVal P As PolyGrid, e As System.Windows.Forms.MouseEventArgs) As Boolean
        If P.Create Then Return Nothing
        Select Case e.Button
            Case MouseButtons.Right
            Case MouseButtons.Left
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Tree expander test for the column at Left 0. __ArboView holds three characters per level, so
    ''' "001002" gives Lev 2 and the square sits (Lev-1)*DefaultWidthArboView*Zoom from the cell's
    ''' left.
    ''' </summary>
    Private Function TestClicArboView(ByVal P As PolyGrid, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If P.Cursor = Cursors.SizeWE Then Return Nothing
        If P.Create Then Return Nothing
        If e.Button <> MouseButtons.Left Then Return Nothing
        If P.CurrentCell Is Nothing Then Return Nothing
        If P.CurrentDr Is Nothing Then Return Nothing
        If P.CurrentDr.RowState = DataRowState.Deleted Or P.CurrentDr.RowState = DataRowState.Detached Then Return Nothing
        If Not P.CurrentDr.Table.Columns.Contains("__ArboView") Then Return Nothing
        If P.CurrentCell.Left > 0 Then Return Nothing

        Dim Str As String = General.Isnull(P.CurrentDr("__ArboView"), "")
        If Str = "" Then Return Nothing

        Dim Lev As Short = Str.Length / 3
        Dim Dr As DataRow
        Try
            ' The following row decides the action. For the last row the current row is used,
            ' whose key equals Str, so only removing a filter can apply.
            If P.CurrentCell.Row = P.Bs.Count - 1 Then
                Dr = P.CurrentDr
            Else
                Dr = CType(P.Bs.Item(P.CurrentCell.Row + 1), DataRowView).Row
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Dim r As New RectangleF(P.CurrentCell.Left + 2 + (If(P.ViewRowHeader, DefaultRowHeaderWidth, 0)) + (Lev - 1) * DefaultWidthArboView * P.Zoom, P.CurrentCell.Top + P.CurrentCell.Height / 2 - DefaultWidthArboView / 2 * P.Zoom + 2, DefaultWidthArboView * P.Zoom - 4, DefaultWidthArboView * P.Zoom - 4)
        If e.X >= r.Left And e.X <= r.Left + r.Width And e.Y >= r.Top And e.Y <= r.Top + r.Height Then
            Return AddRemoveArboViewFilter(P, Dr, Str)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' A longer key in Dr means children are visible, so a filter hides rows under Key but keeps
    ''' the row itself. Key "001" gives "(__ArboView NOT LIKE '001%' OR __ArboView = '001')", hiding
    ''' "001002". Otherwise an existing entry is removed to show them again. Either change reruns
    ''' ArboViewPrepare and SetFilter.
    ''' </summary>
    Friend Function AddRemoveArboViewFilter(ByVal P As PolyGrid, ByVal Dr As DataRow, ByVal Key As String) As Boolean
        If Dr("__ArboView").ToString.Length > Key.Length Then
            If P.ArboViewFilter Is Nothing Then P.ArboViewFilter = New SortedList
            If Not P.ArboViewFilter.Contains(Key) Then
                P.ArboViewFilter.Add(Key, "(__ArboView NOT LIKE '" & Key & "%' OR __ArboView = '" & Key & "')")
                ArboViewPrepare(P)
                Call SetFilter(P, GetFilter(P))
            End If
            ' Returns True even when the collapse filter was already present.
            Return True
        Else
            If P.ArboViewFilter Is Nothing Then Return Nothing
            If P.ArboViewFilter.Contains(Key) Then
                P.ArboViewFilter.Remove(Key)
                ArboViewPrepare(P)
                Call SetFilter(P, GetFilter(P))
                Return True
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' In a multi-select combo, a press within 12 pixels of the top-left corner of a first-column
    ''' cell toggles its row in BoxSelectedDatarow.
    ''' </summary>
    Private Sub TestClicButtonSelect(ByVal P As PolyGrid, ByVal PC As PolyCellStructure, e As MouseEventArgs)
        If P.ParentPolyCombo IsNot Nothing AndAlso P.ParentPolyCombo.MultiSelect Then
            If PC.Left = 0 And e.X <= P.CurrentCell.Left + 12 And e.Y <= P.CurrentCell.Top + 12 Then
                If P.BoxSelectedDatarow.Contains(P.CurrentDr) Then
                    P.BoxSelectedDatarow.Remove(P.CurrentDr)
                Else
                    P.BoxSelectedDatarow.Add(P.CurrentDr)
                End If
            End If
        End If
    End Sub
End Module
