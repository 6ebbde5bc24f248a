' Drives a PolyGrid user control: it sets the control's defaults, then passes drag-and-drop,
' mouse, keyboard, focus, resize and scroll events to GlobalPolymorphe, which does the painting,
' hit-testing and editing. Drag state lives in PDragDrop and IDragDrop between DragOver and
' DragDrop, and DragOver also scrolls the view when the pointer nears an edge. A drop either
' rewrites the XML layout (Create mode) or reorders the rows of CurrentDt (grid mode), and both
' paths reset PDragDrop, StartRow and the selection afterwards. Keys go through ProcessCmdKey,
' which tries the grid's own command keys, then its context menu shortcuts, then the base class.
Imports System.Xml
Imports Microsoft.Data.SqlClient
Imports Sequoia_PX_NET.GlobalFunctions
Imports Sequoia_PX_NET.GlobalPolymorphe
Imports SQPZFunctions
Imports SQPZFunctions.General

Partial Public Class PolyGrid
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Sets every flag, list and position to its starting value before the designer components are
    ''' built, then NewInit translates the menus and takes the default colors.
    ''' </summary>
    Public Sub New()
        Columns = New List(Of PolyCellStructure)
        DeleteColumns = New List(Of String)
        FreezeColumns = New List(Of PolyCellStructure)
        FreezeCount = 0
        _SimpleMenu = False
        No3D = True
        _Ged = False
        NoDragDropCells = False
        _Isgrid = False
        _IsComboBox = False
        IsReadOnly = False
        ViewFilter = True
        ViewColumnHeader = True
        AutoResizeRow = True
        ViewRowHeader = True
        ViewTotal = False
        FixedRowHeight = 0
        BoxSelectedDatarow = New List(Of DataRow)
        ' PDragDrop is reset to this same point on every drag exit path, and IDragDrop -1 matches
        ' none of the drop positions (0 to 3) that the drop code tests.
        PDragDrop = New Point(999999, 0)
        IDragDrop = -1
        Bs = New BindingSource()
        Zoom = 1
        IsPolydyn = False
        SelectionMode = GlobalFunctions.PolyGridSelectionMode.CellSelect
        CurrentFilter = New SortedList()
        SelectedZones = New List(Of String)
        StartRow = -3
        InitializeComponent()
        NewInit()
    End Sub

    Private Sub NewInit()
        ' Menu texts are translated once, and the colors are read from GlobalFunctions when the
        ' grid is constructed, so they hold the defaults in force at that moment.
        GlobalFunctions.Traduction_ContextMenuStrip(Cmnu)
        GlobalFunctions.Traduction_ContextMenuStrip(CmnuColumnHeader)
        GlobalFunctions.Traduction_ContextMenuStrip(CmnuText)
        PDefaultBackColorPolymoprhe = GlobalFunctions.DefaultBackColorPolymorphe
        PDefaultBackColorTitleColumn = GlobalFunctions.DefaultBackColorTitleColumn
        PDefaultBorderLineColorCell = GlobalFunctions.DefaultBorderLineColorCell
        PDefaultBorderLineColorTitle = GlobalFunctions.DefaultBorderLineColorTitle
        PDefaultFontColorTitleColumn = GlobalFunctions.DefaultFontColorTitleColumn
    End Sub

    ''' <summary>
    ''' Decides the drop effect, stores the pointer position in PDragDrop and repaints. It runs
    ''' repeatedly during a drag, and PDragDrop is recomputed from the pointer each time, so the
    ''' column offset added below never accumulates.
    ''' </summary>
    Private Sub PolyRows_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        Try
            If NoDragDropCells Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            Dim OkDr As Boolean = False
            ' A GED grid accepts only file drops, shown as Copy, and skips the autoscroll and cell
            ' checks.
            If Me.GED Then
                If e.Data.GetDataPresent("FileGroupDescriptor") Or e.Data.GetDataPresent("FileDrop") Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.None
                End If
                Exit Sub
            End If
            ' In Create mode only another PolyGrid is accepted. Otherwise the data must be the
            ' string marker and the grid must be in grid mode.
            If Create Then
                If e.Data.GetDataPresent("Sequoia_PX_NET.PolyGrid", True) Then OkDr = True
            Else
                If e.Data.GetData("System.String") = "Sequoia_DrsDragDrop" And IsGrid Then OkDr = True
            End If
            PDragDrop = PointToClient(New Point(e.X, e.Y))
            ' Edge autoscroll: within 40 pixels of the right edge (inside Vs when VSVisible) or of
            ' the row header, Hs moves one step. DMove limits this to one step per 200 ms, so a
            ' pointer held at the edge steps about five times a second.
            If HSVisible Then
                If PDragDrop.X >= Width - If(VSVisible, Vs.Width, 0) - 40 Then
                    If Hs.Value < Hs.Maximum And DMove.AddMilliseconds(200) < Now Then
                        DMove = Now
                        Hs.Value += 1
                    End If
                ElseIf PDragDrop.X <= (If(ViewRowHeader, GlobalPolymorphe.DefaultRowHeaderWidth, 0)) + 40 Then
                    If Hs.Value > 0 And DMove.AddMilliseconds(200) < Now Then
                        DMove = Now
                        Hs.Value -= 1
                    End If
                End If
            End If
            ' The same for rows: within 20 pixels of the bottom (inside Hs), or of the filter row
            ' and column title when they are shown, Vs moves by one. Example: with a 20-pixel
            ' filter row and a 25-pixel title, any Y up to 65 scrolls up.
            If VSVisible Then
                If PDragDrop.Y >= Height - If(HSVisible, Hs.Height, 0) - 20 Then
                    If Vs.Value < Vs.Maximum And DMove.AddMilliseconds(200) < Now Then
                        DMove = Now
                        Vs.Value += 1
                    End If
                End If
                If PDragDrop.Y <= (If(ViewFilter, GlobalPolymorphe.DefaultRowHeight, 0)) + (If(ViewColumnHeader, GlobalPolymorphe.GetRowHeight(Me, Nothing, GlobalPolymorphe.DrawRowType.DrawColumnTitle, -1), 0)) + 20 Then
                    If Vs.Value > 0 And DMove.AddMilliseconds(200) < Now Then
                        DMove = Now
                        Vs.Value -= 1
                    End If
                End If
            End If
            ' In grid mode a drop on a negative row, or on the row index equal to Bs.Count, is
            ' refused.
            If Not Create And IsGrid Then
                Dim CL = GlobalPolymorphe.GetCellByPosition(Me, PDragDrop.X, PDragDrop.Y)
                If CL IsNot Nothing AndAlso (CL.Row < 0 Or CL.Row = Bs.Count) Then
                    OkDr = False
                End If
            End If
            ' The stored X is shifted by the Left of the column at Hs.Value, and DragDrop
            ' subtracts the same amount before hit-testing. Example: pointer X 150 with that Left
            ' at 300 stores 450, and DragDrop then looks up the cell at 150.
            If OkDr Then
                e.Effect = DragDropEffects.Copy
                If Columns.Count > 0 Then PDragDrop.X += Columns(Hs.Value).Left
            Else
                e.Effect = DragDropEffects.None
                PDragDrop = New Point(999999, 0)
            End If
            Me.Refresh()
        Catch
            e.Effect = DragDropEffects.None
            PDragDrop = New Point(999999, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Keys pressed while Vs or Hs has focus are suppressed there, so neither acts on a key itself.
    ''' </summary>
    Private Sub Vs_KeyDown(sender As Object, e As KeyEventArgs) Handles Vs.KeyDown, Hs.KeyDown
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' After scrolling, an open Txt follows its cell while the current row lies between Vs.Value
    ''' and LastVisibleRow, and is hidden otherwise. Pcb moves by the same delta. Example: Txt.Top
    ''' 100 and CurrentCell.Top 60 put Txt at 61 and move Pcb up by 39.
    ''' </summary>
    Private Sub Vs_ValueChanged(sender As Object, e As EventArgs) Handles Vs.ValueChanged, Hs.ValueChanged
        If Not StopRedraw Then
            Me.Refresh()
            If Txt IsNot Nothing Then
                If Vs.Value <= CurrentCell.Row And LastVisibleRow >= CurrentCell.Row Then
                    Txt.Visible = True
                    Dim Top As Short = Txt.Top
                    Txt.Top = CurrentCell.Top + 1
                    If Pcb IsNot Nothing Then
                        Pcb.Visible = True
                        Pcb.Top -= (Top - Txt.Top)
                    End If
                Else
                    Txt.Visible = False
                    If Pcb IsNot Nothing Then Pcb.Visible = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the control clears the drag point and repaints.
    ''' </summary>
    Private Sub PolyGrid_DragLeave(sender As Object, e As EventArgs) Handles Me.DragLeave
        PDragDrop = New Point(999999, 0)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Applies a drop using the PDragDrop and IDragDrop that DragOver left behind. GED grids hand
    ''' the event to _GED, Create mode edits the XML layout, and grid mode moves the dragged
    ''' DataRows inside CurrentDt. An exception only clears the drag point and StartRow, and changes
    ''' made before it stay.
    ''' </summary>
    Private Sub PolyRows_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If NoDragDropCells Then Exit Sub
        If Me.GED Then
            If GlobalFunctions._GED IsNot Nothing Then GlobalFunctions._GED.DragDropEvent(e)
            Exit Sub
        End If
        Try
            ' Removes the column offset added in DragOver, so the hit test uses client
            ' coordinates.
            If Columns.Count > 0 Then PDragDrop.X -= Columns(Hs.Value).Left
            Dim CL = GlobalPolymorphe.GetCellByPosition(Me, PDragDrop.X, PDragDrop.Y)
            ' When DragDropICon refuses the target row, the drop is cancelled with the same reset
            ' used after a Create drop.
            If CL IsNot Nothing AndAlso Not GlobalPolymorphe.DragDropICon(Me, CL.Dr) Then
                SelectedZones.Clear()
                PDragDrop = New Point(999999, 0)
                GlobalPolymorphe.PolyGridInitPaint(Me)
                StartRow = -3
                Me.Refresh()
                CurrentCell = Nothing
                Exit Sub
            End If
            Dim PArm As PolyGrid = e.Data.GetData("Sequoia_PX_NET.PolyGrid", True)
            If Create Then
                Pol.ModifyCreate = True
                ' Dropping onto the grid named PgPolymorphes detaches the dragged elements from
                ' their parents, unless the source is in grid mode.
                If Me.Name = "PgPolymorphes" Then
                    For i As Integer = PArm.SelectedZones.Count - 1 To 0 Step -1
                        Dim XE = PArm.SelectedXlmElements(0)
                        If Not PArm.IsGrid AndAlso XE.ParentNode IsNot Nothing Then
                            XE.ParentNode.RemoveChild(XE)
                        End If
                    Next
                Else
                    ' From PgPolymorphes the selected values become a new cell, column or row.
                    ' IDragDrop 0 and 2 insert next to the target (0 passes True), while 1 and 3
                    ' go through GetNewRow (1 passes True).
                    Dim Elt As XmlElement = CL?.Xml
                    If PArm.Name = "PgPolymorphes" Then
                        If PArm.SelectedValues IsNot Nothing Then
                            Dim TbStr(PArm.SelectedValues.Length - 1) As String
                            For i As Integer = 0 To PArm.SelectedValues.Length - 1
                                TbStr(i) = PArm.SelectedValues(i)
                            Next
                            ' With no cell under the drop, a non-grid layout gets a new row
                            ' element of default height appended to Xml, and a grid gets a new
                            ' column.
                            If Elt Is Nothing Then
                                If Not IsGrid Then
                                    Elt = Xml.OwnerDocument.CreateElement(If(IsGrid, "column", "row"))
                                    Elt.SetAttribute("height", CInt(GlobalPolymorphe.DefaultRowHeight))
                                    Xml.AppendChild(Elt)
                                    GlobalPolymorphe.CreateNewCell(Me, Elt, TbStr, Nothing, False)
                                Else
                                    GlobalPolymorphe.GetNewColumn(Me, TbStr, Nothing, False)
                                End If
                            Else
                                Elt.SetAttribute("height", CInt(GlobalPolymorphe.DefaultRowHeight))
                                If IDragDrop = 0 Or IDragDrop = 2 Then
                                    If IsGrid Then
                                        GlobalPolymorphe.GetNewColumn(Me, TbStr, Elt, IDragDrop = 0)
                                    Else
                                        GlobalPolymorphe.CreateNewCell(Me, Elt.ParentNode, TbStr, Elt, IDragDrop = 0)
                                    End If
                                Else
                                    GlobalPolymorphe.GetNewRow(Me, Elt.ParentNode.ParentNode, TbStr, Elt.ParentNode, IDragDrop = 1)
                                End If
                            End If
                        End If
                    Else
                        ' Other sources bring their selected XML elements. From another grid, a
                        ' fresh element copies the attributes and inner XML, so the source keeps
                        ' its own. From this grid, the element itself is moved.
                        For Each XEl In PArm.SelectedXlmElements
                            If XEl Is Nothing Then Continue For
                            Dim XE As XmlElement
                            If PArm IsNot Me Then
                                XE = Xml.OwnerDocument.CreateElement(If(IsGrid, "column", "row"))
                                For Each xatt As XmlAttribute In XEl.Attributes
                                    XE.SetAttribute(xatt.Name, xatt.Value)
                                Next
                                XE.InnerXml = XEl.InnerXml
                            Else
                                XE = XEl
                            End If
                            ' After a 2, 1 or 3 placement, Elt points at the element just placed
                            ' and IDragDrop becomes 2, so the remaining elements follow in order.
                            ' Example: dropping A, B and C with IDragDrop 1 puts A in a new row,
                            ' then B after A and C after B.
                            If IDragDrop = 0 Then
                                Elt.ParentNode.InsertBefore(XE, Elt)
                            ElseIf IDragDrop = 2 Then
                                Elt.ParentNode.InsertAfter(XE, Elt)
                                Elt = XE
                            ElseIf IDragDrop = 1 Or IDragDrop = 3 Then
                                GlobalPolymorphe.GetNewRow(PArm, Elt.ParentNode.ParentNode, Nothing, Elt.ParentNode, IDragDrop = 1).AppendChild(XE)
                                IDragDrop = 2
                                Elt = XE
                            End If
                        Next
                    End If
                End If
                ' The layout is marked modified and the list reloaded. Then the selection, drag
                ' point, paint state, StartRow and CurrentCell are reset.
                If Pol IsNot Nothing And Create Then
                    Pol.ModifyCreate = True
                    GlobalFunctions.Pols.LoadList()
                End If
                SelectedZones.Clear()
                PDragDrop = New Point(999999, 0)
                GlobalPolymorphe.PolyGridInitPaint(Me)
                StartRow = -3
                Me.Refresh()
                CurrentCell = Nothing
            ElseIf GlobalPolymorphe.DrsDragDrop IsNot Nothing And CL IsNot Nothing Then
                Dim R1 As Integer = CurrentDt.Rows.IndexOf(GlobalPolymorphe.DrsDragDrop(0))
                Dim R2 As Integer = CurrentDt.Rows.IndexOf(CL.Dr) + If(IDragDrop = 3, 1, 0)
                ' DtRow holds a copy of the target row for the DragDropRow event, because
                ' CurrentDt's rows are replaced below.
                Dim DtRow = CurrentDt.Clone
                DtRow.ImportRow(CL.Dr)
                Dim NewDt = CurrentDt.Clone
                Dim NewDrs As New List(Of DataRow)
                For i As Integer = 0 To R2 - 1
                    Dim Dr1 = CurrentDt.Rows(i)
                    If Not GlobalPolymorphe.DrsDragDrop.Contains(Dr1) Then NewDt.ImportRow(Dr1)
                Next
                For Each Dr In GlobalPolymorphe.DrsDragDrop
                    NewDt.ImportRow(Dr)
                    NewDrs.Add(NewDt.Rows(NewDt.Rows.Count - 1))
                Next
                For i As Integer = R2 To CurrentDt.Rows.Count - 1
                    Dim Dr1 = CurrentDt.Rows(i)
                    If Not GlobalPolymorphe.DrsDragDrop.Contains(Dr1) Then NewDt.ImportRow(Dr1)
                Next
                ' The same table object is refilled rather than swapped, so existing references to
                ' CurrentDt stay valid.
                CurrentDt.Rows.Clear()
                For Each Dr As DataRow In NewDt.Rows
                    CurrentDt.ImportRow(Dr)
                Next
                ' In fieldsearch, rows with no __BackColor__All get ORDRE 0, 1, 2 and so on, and a
                ' colored row sets the counter to 1000. Example: plain, plain, colored, plain
                ' gives ORDRE 0, 1, none, 1000.
                If CurrentDt.TableName = "fieldsearch" Then
                    Dim Ordre As Integer = 0
                    For Each dr As DataRow In CurrentDt.Rows
                        If IsDBNull(dr("__BackColor__All")) Then
                            dr("ORDRE") = Ordre
                            Ordre += 1
                        Else
                            Ordre += 1000 - Ordre
                        End If
                    Next
                End If
                ' A DragDropRow handler can set Arret to leave the selection untouched. NewDrs are
                ' the moved rows as they stand in NewDt.
                Dim Arret As Boolean = False
                If DtRow.Rows.Count = 1 Then
                    RaiseEvent DragDropRow(NewDrs, DtRow.Rows(0), CShort(IDragDrop), Arret)
                End If
                If Not Arret Then
                    ' When the dragged row came from above the target, R2 counted it, so one is
                    ' subtracted to find its new index. In the example above R2 goes from 3 to 2,
                    ' where B now sits, and the selection spans the moved rows in the current
                    ' column.
                    If R2 > R1 Then R2 -= 1
                    SelectedZones.Clear()
                    SelectedZones.Add(R2.ToString & "," & CurrentCell.Column.ToString & "," & (R2 + NewDrs.Count - 1).ToString & "," & CurrentCell.Column.ToString & ",false,false")
                    CurrentCell = GlobalPolymorphe.GetCellByRowColum(Me, R2, CurrentCell.Column)
                End If
                PDragDrop = New Point(999999, 0)
                StartRow = -3
            End If
        Catch ex As Exception
            PDragDrop = New Point(999999, 0)
            StartRow = -3
        End Try
    End Sub

    Private Sub PolyGrid_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        GlobalPolymorphe.PolyGrid_MouseMove(Me, e)
    End Sub

    Public Sub EventColumnHeaderResize()
        RaiseEvent ColumnHeaderResize()
    End Sub

    Private Sub PolyGrid_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' Runs the Enter logic first when Pols holds another grid as current, so the click is
        ' handled with this grid as the current one.
        If GlobalFunctions.Pols?.CurrentPolyGrid IsNot Me Then PolyGrid_Enter(sender, New EventArgs())
        GlobalPolymorphe.PolyGrid_MouseDown(Me, e)
    End Sub

    Private Sub PolyGrid_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Me.MouseDoubleClick
        ' Inside a combo every double-click is passed on. Otherwise a current cell is required,
        ' and under a ParentPolyList only negative rows pass.
        If ParentPolyCombo IsNot Nothing Then
            GlobalPolymorphe.PolyGrid_MouseDoubleClick(Me)
        Else
            If CurrentCell IsNot Nothing AndAlso Not (ParentPolyList IsNot Nothing And CurrentCell.Row >= 0) Then GlobalPolymorphe.PolyGrid_MouseDoubleClick(Me)
        End If
    End Sub

    Private Sub PolyGrid_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        GlobalPolymorphe.PolyGrid_MouseUp(Me)
        ' Column widths are pushed to PRBCreate after GlobalPolymorphe has handled the mouse-up.
        If PRBCreate IsNot Nothing Then PRBCreate.SetColumnWidth(Me)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' In the report designer a grid's keys go to the designer, as where the report holds no grid.
        If PRBCreate IsNot Nothing AndAlso PRBCreate.Create Then Return MyBase.ProcessCmdKey(msg, keyData)
        ' A grid outside a Pol tries its own command keys first. A grid inside a Pol skips CmdKey
        ' here.
        If Pol Is Nothing AndAlso CmdKey(msg, keyData) Then Return True
        ' A shortcut of this grid's own menu runs on this grid only, as on Windows: the menu keeps it in ShortcutKeyDisplayString, out of the
        ' application-wide list that Mono fires from any control. An open cell editor keeps its own editing keys.
        Dim Item As ToolStripMenuItem = If(Txt IsNot Nothing AndAlso {Keys.Control Or Keys.C, Keys.Control Or Keys.V, Keys.Control Or Keys.X, Keys.Control Or Keys.Z}.Contains(keyData), Nothing, ShortcutItem(ContextMenuStrip?.Items, keyData))
        If Item Is Nothing Then Return MyBase.ProcessCmdKey(msg, keyData)
        ' Under Mono an error raised while a key is pre-processed never reaches Application.ThreadException: it is shown as for a click.
        Try
            Item.PerformClick()
        Catch ex As Exception
            Application.OnThreadException(ex)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Searches the menu depth-first for an enabled item whose shortcut equals keyData. A display
    ''' string, parsed with KeysConverter, takes precedence over ShortcutKeys. A disabled item is
    ''' never matched, but its sub-items are still searched, and OfType skips separators.
    ''' </summary>
    Private Function ShortcutItem(Items As ToolStripItemCollection, keyData As Keys) As ToolStripMenuItem
        If Items Is Nothing Then Return Nothing
        For Each It As ToolStripMenuItem In Items.OfType(Of ToolStripMenuItem)
            Dim Shortcut As Keys = If(It.ShortcutKeyDisplayString = "", It.ShortcutKeys, CType(New KeysConverter().ConvertFromString(It.ShortcutKeyDisplayString), Keys))
            Dim Found As ToolStripMenuItem = If(It.Enabled AndAlso Shortcut = keyData, It, ShortcutItem(It.DropDownItems, keyData))
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Must be True before the KeyPress arrives. The handler clears it, so one setting types one
    ''' character, and only when no Txt is open.
    ''' </summary>
    Friend TypeOnKeyPress As Boolean
    Private Sub PolyGrid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' A key that PolyGridCmdKey could not turn into a character (no user32 under Mono) types here.
        If TypeOnKeyPress AndAlso Txt Is Nothing AndAlso Not Char.IsControl(e.KeyChar) Then
            TypeOnKeyPress = False
            GlobalPolymorphe.EditCell(Me, e.KeyChar)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True when PolyGridCmdKey handled the key. Otherwise Escape cancels the search in
    ''' Pols, but only for a grid under ParentPolyList with no open Txt, and every other key is
    ''' reported unhandled.
    ''' </summary>
    Public Function CmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        If Not GlobalPolymorphe.PolyGridCmdKey(Me, msg, keyData) Then
            If ParentPolyList IsNot Nothing And Txt Is Nothing Then
                Select Case keyData
                    Case Keys.Escape
                        GlobalFunctions.Pols.SearchCancel(Nothing, Nothing)
                        Return True
                End Select
            End If
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Rebuilds paint state and row heights before adjusting the vertical range (grid mode) and
    ''' repainting, then repositions Txt and hides Pcb. Any error in this sequence is swallowed.
    ''' </summary>
    Private Sub PolyGrid_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If StopRedraw Then Exit Sub
        Try
            If Pol IsNot Nothing AndAlso GlobalFunctions.Pols.StopEvt Then Exit Sub
            GlobalPolymorphe.PolyGridInitPaint(Me)
            GlobalPolymorphe.InitRowHeight(Me)
            If IsGrid Then GlobalPolymorphe.AdjustVerticalScrollBar(Me)
            Me.Refresh()
            GlobalPolymorphe.PositioningTxt(Me)
            If Pcb IsNot Nothing Then Pcb.Visible = False
        Catch

        End Try
    End Sub

    Private Sub PolyGrid_Enter(sender As Object, e As EventArgs) Handles Me.Enter
        If GlobalFunctions.Pols IsNot Nothing Then
            If Pol IsNot Nothing Then
                Pol.CurrentPolyGrid = Me
                GlobalFunctions.Pols.CurrentPolyGrid = Me
                GlobalFunctions.Pols.HideSubMenu(0)
                ' CPMnu is reloaded only when it holds data for another Id.
                If GlobalFunctions.Pols.CPMnu.Id <> Id Then GlobalFunctions.Pols.CPMnu.LoadData(Id, Nothing, True, False)
                Pol.SetActivePolSec(Pol, Pol)
            Else
                ' A grid outside a Pol becomes current only when its parent is one of the two
                ' Spc_Double panels.
                If Parent Is GlobalFunctions.Pols.Spc_Double.Panel1 Or Parent Is GlobalFunctions.Pols.Spc_Double.Panel2 Then
                    GlobalFunctions.Pols.CurrentPolyGrid = Me
                    GlobalFunctions.Pols.HideSubMenu(0)
                End If
            End If
        End If
    End Sub

    Private Sub PolyGrid_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        Try
            Me.Refresh()
        Catch

        End Try
    End Sub

    Private Sub PolyGrid_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        GlobalPolymorphe.PolyGrid_MouseWheel(Me, e)
    End Sub

    Public Sub SendKey(e As KeyEventArgs)
        ' Only KeyCode is passed, so modifiers are dropped, and the key goes straight to CmdKey
        ' without the menu shortcut search that ProcessCmdKey performs.
        CmdKey(New Message, e.KeyCode)
    End Sub

    Public Sub EventBeforeValueValidate(ByRef NewValue As Object)
        ' ByRef lets BeforeValueValidate handlers replace the value the caller goes on to use.
        RaiseEvent BeforeValueValidate(Me, NewValue)
    End Sub

    Public Sub EventDeleteDatarow()
        RaiseEvent DeleteDatarow(Me, CurrentDr)
    End Sub

    Public Sub EventDeleteDatarow(Dr As DataRow)
        RaiseEvent DeleteDatarow(Me, Dr)
    End Sub

    Public Sub EventValueValidate(NewValue As Object)
        RaiseEvent ValueValidate(Me, NewValue)
    End Sub

    Private Sub PolyGrid_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyData = Keys.ShiftKey Then
            ' Releasing Shift clears the anchor kept in StartZoneShift.
            GlobalPolymorphe.StartZoneShift = ""
        End If
    End Sub

    Private Sub PolyGrid_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        ' PolyDoubleClick is raised only for rows 0 and up.
        If CurrentCell IsNot Nothing AndAlso CurrentCell.Row >= 0 Then
            RaiseEvent PolyDoubleClick()
        End If
    End Sub

    Public Sub GED_FollowHyperLink()
        RaiseEvent GedFollowHyperLink()
    End Sub

    Public Sub LoadData(Elt As XmlElement, SQL As String, ViewFilter As Boolean, ViewColumnHeader As Boolean, ViewRowHeader As Boolean, Optional NumberFreezeColumn As Short = 0)
        GlobalPolymorphe.LoadData(Me, Elt, SQL, ViewFilter, ViewColumnHeader, ViewRowHeader, NumberFreezeColumn)
    End Sub

    Public Sub LoadData(Dt As DataTable, ViewFilter As Boolean, ViewColumnHeader As Boolean, ViewRowHeader As Boolean, Optional NumberFreezeColumn As Short = 0)
        ' The typed Nothing selects the XmlElement overload of GlobalPolymorphe.LoadData.
        GlobalPolymorphe.LoadData(Me, CType(Nothing, XmlElement), Dt, ViewFilter, ViewColumnHeader, ViewRowHeader, NumberFreezeColumn)
    End Sub

    Public Sub LoadData(Elt As XmlElement, Dt As DataTable, ViewFilter As Boolean, ViewColumnHeader As Boolean, ViewRowHeader As Boolean)
        ' This overload never freezes columns.
        GlobalPolymorphe.LoadData(Me, Elt, Dt, ViewFilter, ViewColumnHeader, ViewRowHeader, 0)
    End Sub

    Public Sub LoadData(Elt As XElement, Dt As DataTable, Optional ViewFilter As Boolean = False, Optional ViewColumnHeader As Boolean = True, Optional ViewRowHeader As Boolean = True)
        ' Converts the XElement and defaults to no filter row, with column and row headers shown.
        LoadData(SQPZFunctions.General.GetXmlElementFromXElement(Elt), Dt, ViewFilter, ViewColumnHeader, ViewRowHeader)
    End Sub

    Public Sub NextRecord()
        If IsGrid Then
            ' Replays Down through the full ProcessCmdKey with an empty Message, so a menu
            ' shortcut bound to the same key also applies. The other paging helpers below work the
            ' same way, and outside grid mode they all do nothing.
            ProcessCmdKey(New Message, Keys.Down)
        End If
    End Sub

    Public Sub PreviousRecord()
        If IsGrid Then
            ProcessCmdKey(New Message, Keys.Up)
        End If
    End Sub

    Public Sub NextPageRecord()
        If IsGrid Then
            ProcessCmdKey(New Message, Keys.PageDown)
        End If
    End Sub

    Public Sub PreviousPageRecord()
        If IsGrid Then
            ProcessCmdKey(New Message, Keys.PageUp)
        End If
    End Sub

    Public Sub SelectFirstCell()
        ' Needs data in Bs, CurrentDt and Columns. It builds the current cell at row 0, column 0
        ' from column 0's geometry, then derives the selected zone from it.
        If CurrentDt IsNot Nothing AndAlso (Bs.Count > 0 And Columns.Count > 0 And CurrentDt.Rows.Count > 0) Then
            CurrentCell = New PolyCell(Me, 0, 0, CurrentDt.Rows(0), Columns(0).Left, Columns(0).Width, Columns(0).Top, Columns(0).Height)
            CurrentDr = CurrentDt.Rows(0)
            GlobalPolymorphe.BuildSelectedZoneByCurrentCell(Me)
        End If
    End Sub

    Public Sub SelectedRow(rowindex As Integer)
        SelectedZones.Clear()
        ' Zones are strings of first row, first column, last row and last column plus two flags.
        ' Example: row 4 of a 6-column grid gives "4,0,4,5,True,False".
        SelectedZones.Add(rowindex & ",0," & rowindex & "," & (Columns.Count - 1) & ",True,False")
        CurrentCell = GlobalPolymorphe.GetCellByRowColum(Me, rowindex, 0)
        Me.Refresh()
    End Sub

End Class
