' Turns keystrokes on a PolyGrid into navigation, selection, editing and toolbar commands, and
' keeps the module-wide state these actions share. PolyGridCmdKey handles every command key: Alt
' combinations go to the menu shortcuts, and arrow and paging keys go through GotoCell, which
' hands off to a grid walker or to GotoCellUnit and then rebuilds a one-cell selection. Control
' and function keys click the matching toolbar or designer button, and other keys are turned into
' a character by GetAsciiCharacter and passed to EditCell. Selections are strings of the form
' "row1,col1,row2,col2,flag,flag", and a Shift selection is anchored by StartZoneShift.
' InitArboLevel folds the tree view down to a chosen depth.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Microsoft.Data.SqlClient
Imports Microsoft.Web.WebView2.Core
Imports SQL_PASS_DB_PROCESS
Imports SQLITE_X_PZ_V1.Modules
Imports SQPZ.Forms
Imports SQPZFunctions.Control
Imports SQPZFunctions.Forms
Imports SQPZFunctions.Modules


''' <summary>
''' Toutes les fonctions génériques pour l'ensemble du système sont ici
''' </summary>
''' <remarks></remarks>
Partial Public Module GlobalPolymorphe
    ''' <summary>
    ''' Variables globals des polymorphes chargés en Memoire
    ''' </summary>
    ''' <remarks></remarks>
    Public LPols As List(Of Polymorphes) = New List(Of Polymorphes)
    Public IsBuildSelectedCell As Boolean
    Private TestDrawRow As Boolean
    Public _PolyFilter As PolyFilter
    ''' <summary>
    ''' Determine si le hidden menu doit réaparaitre sur lui même
    ''' </summary>
    ''' <remarks></remarks>
    Public AutoHiddenMenu As Boolean = False
    Public AutoHiddenCMenu As Boolean = False
    Public DrsDragDrop As List(Of DataRow)
    Public ActionPanel As Panel
    ''' <summary>
    ''' Taille Maximum autorisée pour 1 cellule en Octets
    ''' </summary>
    ''' <remarks></remarks>
    Public MaxLengthValue As Int16 = 10000
    Public DefaultColumnWidth As Int16 = 100
    Public DefaultRowHeight As Int16 = 30
    Public DefaultGroupHeight As Int16 = 50
    Public DefaultRowHeaderWidth As Int16 = 20
    Public DefaultWidthComboButton As Int16 = 20
    Public DefaultWidthArboView As Int16 = 16
    Public DefaultBooleanCheck As Int16 = 10
    Public PassWordChar As String = "֎"
    Private TactileKeyValueValidate As Boolean = False
    Private Txt_KeyDownIsExecute As Boolean = False
    ''' <summary>
    ''' Table icon créer pour le Cpo_icon
    ''' </summary>
    ''' <remarks></remarks>
    Public DtIcon As DataTable
    ''' <summary>
    ''' Objet Help pour webview2
    ''' </summary>
    ''' <remarks></remarks>
    Public PHelp As PolyHelp
    Public NewMessage As Boolean
    Public NewMsg As Boolean
    Public NewAction As Integer
    Public RefreshDatasNewMessage As Boolean
    ''' <summary>
    ''' Anchor of a Shift selection, stored as "row,col". PolyGridCmdKey sets it only while it is
    ''' empty, so the first cell of a Shift run stays fixed as the cursor moves.
    ''' </summary>
    Public StartZoneShift As String
    Private DuringGlobalChanged As Boolean
    Private ArXlsStyle As List(Of String)
    Public LastPathGED As String
    Private StartCell As Point
    Private Pnl As Panel
    Private GPnl As Graphics
    Private RefreshToPrint As Boolean
    Private RDatas As List(Of DataRow)
    Public CancelDeletedDatarow As Boolean
    ''' <summary>
    ''' Fixed when the module loads, from the application startup folder.
    ''' </summary>
    Private ReadOnly FileDataRowCopy As String = Application.StartupPath & "\DataRowInCopy.xml"
    ''' <summary>
    ''' Gestion d'action Click Handler des touches pour l'activation des fonctions accélerateurs du système
    ''' </summary>
    ''' <param name="P"></param>
    ''' <param name="msg"></param>
    ''' <param name="keyData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PolyGridCmdKey(P As PolyGrid, ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        ' With Alt held and Ctrl up, the first name in the key text picks a shortcut, tried on the
        ' context menu first and then on the main menu. The Alt key alone ("Menu") matches nothing
        ' here and drops through to normal handling.
        If My.Computer.Keyboard.AltKeyDown And Not My.Computer.Keyboard.CtrlKeyDown Then
            Dim Litem As String() = keyData.ToString.Split(",")
            Select Case Litem(0).Trim
                Case "Menu"
                Case Else
                    If Pols.CPMnu.ShortCut(Litem(0).Trim) Then
                        Return True
                    Else
                        Return Pols.PMnu.ShortCut(Litem(0).Trim)
                    End If
            End Select

        End If
        ' Reset on every call. Only the Case Else branch sets it back to True, when no character
        ' could be built, so that the grid's KeyPress types the key instead.
        P.TypeOnKeyPress = False
        Dim Shift_ As Boolean = False
        ' Flags a selection-extending key. The function returns True when it handled the key and
        ' False, through Fin, to let the key go on to default processing.
        If keyData = Keys.Shift + Keys.Down Or keyData = Keys.Shift + Keys.Up Or keyData = Keys.Shift + Keys.Left _
            Or keyData = Keys.Shift + Keys.Right Or keyData = Keys.Shift + Keys.PageUp _
            Or keyData = Keys.Shift + Keys.Next Or keyData = Keys.Shift + Keys.PageDown _
            Or keyData = Keys.Shift + Keys.Home Or keyData = 196644 _
            Or keyData = Keys.Shift + Keys.End Or keyData = Keys.Shift + Keys.Control + Keys.End Then
            Shift_ = True
        End If

        ' Nothing is handled until the grid has a data table, so every key returns False before
        ' data is loaded.
        If P.CurrentDt IsNot Nothing Then
            If P.CurrentDt.Columns.Contains("__ArboView") Then
                ' A key value in this range gives a level from 1 to 9. For example 131123 - 131120
                ' = 3 folds the tree to depth 3. The key still goes on to the normal handling
                ' below.
                If keyData >= 131121 And keyData <= 131129 Then
                    InitArboLevel(P, keyData - 131120)
                End If
            End If

            If keyData = Keys.CapsLock Then GoTo Fin

            ' While an editor TextBox is open, Tab is passed to its KeyDown handler and consumed,
            ' so the edit is committed and focus moves as if the box itself had got the key.
            If keyData = Keys.Tab Then
                If P.Txt IsNot Nothing Then
                    Txt_KeyDown(P.Txt, New KeyEventArgs(keyData))
                    Return True
                End If
            End If
            ' Everything below runs only when no editor is open. With an editor open, every key
            ' except Tab returns False and goes to the TextBox.
            If P.Txt Is Nothing Then
                If P.CurrentCell IsNot Nothing Then
                    ' In a dropdown list, Enter or Space confirms the current row, but only if the
                    ' list has rows. A combo confirms as soon as a row is current.
                    If P.ParentPolyList IsNot Nothing And (keyData = Keys.Enter Or keyData = Keys.Space) Then
                        If P.Bs.Count > 0 Then
                            If P.CurrentCell.Row >= 0 Then
                                P.ParentPolyList.Valid()
                                Return True
                            End If
                        End If
                    End If
                    If P.ParentPolyCombo IsNot Nothing And (keyData = Keys.Enter Or keyData = Keys.Space) Then
                        If P.CurrentCell.Row >= 0 Then
                            P.ParentPolyCombo.Valid()
                            Return True
                        End If
                    End If
                End If
                ' Later steps read CurrentCell without checking it, so a missing cell is first set
                ' to position 0,0.
                If P.CurrentCell Is Nothing Then
                    P.CurrentCell = GetCellByPosition(P, 0, 0)
                End If
                Dim NCol As Int16 = P.Columns.Count
                ' A combo box leaves navigation and confirm keys to default processing.
                If P.IsComboBox Then
                    Select Case keyData
                        Case Keys.Tab, Keys.Enter, Keys.Left, Keys.Right, Keys.Up, Keys.Down
                            GoTo Fin
                        Case Else
                    End Select
                End If
                ' The anchor is taken before the cursor moves, so it records where the Shift
                ' selection starts.
                If Shift_ And StartZoneShift = "" Then
                    StartZoneShift = P.CurrentCell.Row.ToString & "," & P.CurrentCell.Column.ToString
                End If
                Select Case keyData
                    ' These keys return False unhandled, so other handlers can process them.
                    Case Keys.Back
                        GoTo Fin
                    Case Keys.F1
                        GoTo Fin
                    Case Keys.F4
                        GoTo Fin
                    Case Keys.F6
                        GoTo Fin
                    Case Keys.F9
                        GoTo Fin
                    ' The Shift flag goes in as GotoCell's fourth argument, DontRefresh, so a
                    ' Shift move skips its own repaint. The Shift block further down repaints
                    ' once, after it has widened the selection.
                    Case Keys.Left, Keys.Shift + Keys.Tab, Keys.Left + Keys.Shift
                        GotoCell(P, RowAdd:=0, ColumnAdd:=-1, Shift_)
                    Case Keys.Tab, Keys.Enter, Keys.Right, Keys.Right + Keys.Shift
                        GotoCell(P, RowAdd:=0, ColumnAdd:=1, Shift_)
                    Case Keys.Up, Keys.Shift + Keys.Up
                        GotoCell(P, RowAdd:=-1, ColumnAdd:=0, Shift_)
                    Case Keys.Down, Keys.Shift + Keys.Down
                        If Shift_ And StartZoneShift = "" Then
                            StartZoneShift = P.CurrentCell.Row.ToString & "," & P.CurrentCell.Column.ToString
                        End If
                        ' In a grid, Down on the last row adds a new row through the New button
                        ' unless NotInsertedRow is set, and any error from that is swallowed.
                        ' Otherwise the cursor moves one row down.
                        If P.IsGrid Then
                            If P.CurrentCell IsNot Nothing Then
                                If P.CurrentCell.Row = P.Bs.Count - 1 Then
                                    Try
                                        If P.NotInsertedRow = False Then
                                            P.TSNew.PerformClick()
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Else
                                    GotoCell(P, RowAdd:=1, ColumnAdd:=0, Shift_)
                                End If
                            Else
                                GotoCell(P, RowAdd:=1, ColumnAdd:=0, Shift_)
                            End If
                        Else
                            GotoCell(P, RowAdd:=1, ColumnAdd:=0, Shift_)
                        End If

                    ' Paging moves 20 rows and is ignored outside grid mode. No DontRefresh
                    ' argument is passed, so it always repaints, with or without Shift.
                    Case Keys.PageUp + Keys.Shift, Keys.PageUp
                        If P.IsGrid Then
                            GotoCell(P, RowAdd:=-20, ColumnAdd:=0)
                        End If
                    Case Keys.Next, Keys.Next + Keys.Shift
                        If P.IsGrid Then
                            GotoCell(P, RowAdd:=20, ColumnAdd:=0)
                        End If
                    Case Keys.Control + Keys.F
                        ' Search acts on the grid that Pols reports as current, which may not be
                        ' P. Outside grid mode it focuses the global search box.
                        If GlobalFunctions.Pols.CurrentPolyGrid.IsGrid Then
                            GlobalFunctions.Pols.CurrentPolyGrid.TSSearch.PerformClick()
                        Else
                            GlobalFunctions.Pols.TxtSearch.SelectAll()
                            GlobalFunctions.Pols.TxtSearch.Focus()
                        End If
                    Case Keys.Home, Keys.Shift + Keys.Home
                        ' StopRedraw is on while the scroll bar and cell change, so there is one
                        ' paint at the end instead of several. With Shift the paint is left to the
                        ' selection block below.
                        P.StopRedraw = True
                        If P.HSVisible Then P.Hs.Value = 0
                        P.CurrentCell = GetCellByRowColum(P, P.CurrentCell.Row, 0)
                        BuildSelectedZoneByCurrentCell(P)
                        P.StopRedraw = False
                        If Shift_ = False Then P.Refresh()
                    ' Clears the selection and resets both scroll bars before jumping to row 0,
                    ' column 0.
                    Case Keys.Control + Keys.Home, Keys.Shift + Keys.Control + Keys.Home

                        P.StopRedraw = True
                        If P.HSVisible Then P.Hs.Value = 0
                        P.SelectedZones.Clear()
                        If P.VSVisible Then P.Vs.Value = 0
                        P.CurrentCell = GetCellByRowColum(P, 0, 0)
                        BuildSelectedZoneByCurrentCell(P)
                        P.StopRedraw = False
                        If Shift_ = False Then P.Refresh()
                    Case Keys.End, Keys.Shift + Keys.End
                        P.StopRedraw = True
                        If P.HSVisible Then P.Hs.Value = P.Hs.Maximum
                        P.CurrentCell = GetCellByRowColum(P, P.CurrentCell.Row, P.Columns.Count - 1)
                        BuildSelectedZoneByCurrentCell(P)
                        P.StopRedraw = False
                        If Shift_ = False Then P.Refresh()
                    Case Keys.Control + Keys.End, Keys.Shift + Keys.Control + Keys.End
                        P.StopRedraw = True
                        If P.HSVisible Then P.Hs.Value = P.Hs.Maximum
                        If P.VSVisible Then P.Vs.Value = P.Vs.Maximum
                        P.CurrentCell = GetCellByRowColum(P, P.Bs.Count - 1, P.Columns.Count - 1)
                        BuildSelectedZoneByCurrentCell(P)
                        P.StopRedraw = False
                        If Shift_ = False Then P.Refresh()
                    ' Selects the whole table as a single zone. With 10 rows and 5 columns the
                    ' zone is "0,0,9,4,True,False".
                    Case Keys.Control + Keys.A
                        P.SelectedZones.Clear()
                        P.SelectedZones.Add("0,0," & (P.Bs.Count - 1).ToString & "," & (P.Columns.Count - 1).ToString & ",True,False")
                        P.Refresh()
                    ' Selects only the current column over all rows. The fifth field is False, so
                    ' this is not a whole-row selection.
                    Case Keys.Shift + Keys.Control + Keys.A
                        P.SelectedZones.Clear()
                        P.SelectedZones.Add("0," & P.CurrentCell.Column.ToString & "," & (P.Bs.Count - 1).ToString & "," & P.CurrentCell.Column.ToString & ",False,False")
                        P.Refresh()
                    Case Keys.Oem5
                        ' Types "µ" when Caps Lock or Shift is on, and "*" otherwise.
                        EditCell(P, If(My.Computer.Keyboard.CapsLock = True Or My.Computer.Keyboard.ShiftKeyDown = True, "µ", "*"))
                    Case Keys.Delete
                        If P.Create = False Then
                            If P.GED Then
                                _GED.Pg_GedDelete()
                            ElseIf P.IsGrid And P.CurrentCell.Top = 0 And P.ViewFilter Then
                                If P.CurrentFilter.Contains(P.CurrentCell.DisplayWithoutAccodance) Then
                                    P.CurrentFilter.Remove(P.CurrentCell.DisplayWithoutAccodance)
                                    Try
                                        P.Bs.Filter = GetFilter(P)
                                    Catch ex As Exception
                                        P.Bs.Filter = ""
                                    End Try
                                    CalculatePolygridTotal(P)
                                    AdjustVerticalScrollBar(P)
                                    P.Refresh()
                                    SendViewMessage(P, "")
                                End If

                            ElseIf P.IsGrid And P.SelectedRows.Count > 0 Then
                                P.TSDelete_Click(Nothing, Nothing)
                            Else

                                ' Exit Function leaves the Boolean result at its default, False,
                                ' so a read-only cell lets the key go on unhandled. A failure
                                ' while clearing the cell to DBNull is swallowed.
                                If Is__ReadOnly__(P, P.CurrentDr, P.CurrentCell, False) Then Exit Function
                                If TestSecureCell(P) Then
                                    Try
                                        ValueValidate(P, DBNull.Value)
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                        Else
                            ' In design mode a temporary TextBox is created only so that
                            ' Txt_Validating runs as it does for a real edit. Focus then returns
                            ' to the grid and the box is destroyed.
                            If P.Txt Is Nothing Then
                                P.Txt = New TextBox
                                P.Controls.Add(P.Txt)
                                Txt_Validating(P.Txt, Nothing)
                                P.Focus()
                                DestroyTxt(P)
                            End If
                        End If
                    ' In these shortcut cases, normal mode clicks the grid's own toolbar button,
                    ' while design mode (Create) either does nothing or clicks a designer command
                    ' on Pols.
                    Case Keys.Insert
                        If P.Create = False Then
                            P.TSNew.PerformClick()
                        End If
                    Case Keys.Control + Keys.Insert
                        If P.Create = False Then
                            P.TSNewUnder.PerformClick()
                        End If
                    Case Keys.Control + Keys.Left
                        If P.Create Then
                            Pols.Cmnu_InsLeft.PerformClick()
                        End If
                    Case Keys.Control + Keys.Right
                        If P.Create Then
                            Pols.Cmnu_InsRight.PerformClick()
                        End If
                    Case Keys.Control + Keys.Up
                        If P.Create Then
                            Pols.Cmnu_InsTop.PerformClick()
                        End If
                    Case Keys.Control + Keys.Down
                        If P.Create Then
                            Pols.Cmnu_InsBottom.PerformClick()
                        End If
                    Case Keys.Control + Keys.G ' Groupper
                        If P.Create = False Then
                            P.TSGed.PerformClick()
                        Else
                            Pols.TSGroupField.PerformClick()
                        End If
                    Case Keys.Control + Keys.D
                        If P.Create Then
                            Pols.TSDissociateField.PerformClick()
                        Else
                            P.Ts_Unlock.PerformClick()
                        End If
                    Case Keys.Shift + Keys.Control + Keys.F
                        If P.Create = False Then
                            P.TSMultiSearch.PerformClick()
                        End If
                    Case Keys.Control + Keys.Z
                        If P.Create = False Then
                            P.TSUndo.PerformClick()
                        End If
                    Case Keys.Control + Keys.Y
                        If P.Create = False Then
                            P.TSRedo.PerformClick()
                        End If
                    Case Keys.Control + Keys.E
                        If P.Create = False Then
                            P.TSExportXls.PerformClick()
                        End If
                    Case Keys.Control + Keys.H
                        If P.Create = False Then
                            P.TSTab.PerformClick()
                        End If
                    Case Keys.Control + Keys.O 'TSSearchOl
                        If P.Create = False Then
                            P.TSSearchOl.PerformClick()
                        End If
                    Case Keys.Control + Keys.W
                        If P.Create = False Then
                            P.TSDocX.PerformClick()
                        End If
                    Case Keys.Control + Keys.F8 ' TSFrozen
                        If P.Create = False Then
                            P.TSFrozen.PerformClick()
                        End If
                    Case Keys.Control + Keys.S ' TSHiddenColumn
                        If P.Create = False Then
                            P.TSHideColumn.PerformClick()
                        Else
                            Pols.TS_CreateSelect.PerformClick()
                        End If

                    Case Keys.Shift + Keys.Control + Keys.S
                        If P.Create = False Then
                            P.TSViewAllColumn.PerformClick()
                        End If
                    Case Keys.Control + Keys.N ' TSNavigator
                        If P.Create = False Then
                            P.TSNavigator.PerformClick()
                        End If
                    Case Keys.Space
                        SpaceInBooleanCell(P)
                    Case Keys.Control + Keys.Space
                        ' Runs the button action of the current cell's column structure.
                        ClicButton(P, P.CurrentCell.PolyStructure)
                    Case Keys.Escape
                        ' Records that Escape was pressed in the grid and returns False, so the
                        ' key still reaches the form.
                        P.LastEscape = "Grid"
                        GoTo Fin
                    Case Keys.F2
                        EditCell(P, "")
                    Case Keys.F3
                        If P.Create = False Then
                            P.TSCopyBas.PerformClick()
                        End If
                    Case Keys.F5
                        If P.Create = False Then
                            P.TSRefresh.PerformClick()
                        End If
                    Case Keys.F7
                        If P.Create = False Then
                            P.TS_Traduction_Click(Nothing, Nothing)
                        End If
                    Case Keys.F8
                        If P.Create = False Then
                            P.TSProperty.PerformClick()
                        Else
                            Pols.Ts_Close.PerformClick()
                        End If
                    Case Keys.F10
                        If P.Create = False Then
                            P.TSShowTotal.PerformClick()
                        End If
                    Case Keys.F11
                        If P.Create = False Then
                            P.TSPreviousRecord.PerformClick()
                        End If
                    Case Keys.F12
                        If P.Create = False Then
                            P.TSNextRecord.PerformClick()
                        End If
                    Case Keys.Control + Keys.C
                        If P.Create = False Then
                            P.TSCopySelection_Click(Nothing, Nothing)
                        Else
                            Pols.TSCreateCopy.PerformClick()
                        End If
                    Case Keys.Shift + Keys.Control + Keys.C
                        If P.Create = False Then
                            P.TSCopySelection_Click(Nothing, Nothing)
                        End If
                    Case Keys.Control + Keys.V
                        If P.Create = False Then
                            P.TSPasteData.PerformClick()
                        Else
                            Pols.TSCreatePaste.PerformClick()
                        End If
                    Case Keys.Control + Keys.X
                        If P.Create = False Then
                            P.TSCut_Click(Nothing, Nothing)
                        End If
                    Case Else
                        ' ToAscii turns the key into a character. vbNullChar means no single
                        ' character resulted, and the key is left unhandled; its character, if
                        ' any (no user32 under Mono), is typed from the grid's KeyPress.
                        Dim C As String = GetAsciiCharacter(keyData)
                        If C = vbNullChar Then P.TypeOnKeyPress = True : GoTo Fin
                        ' In design mode a typed character opens the editor only when the grid has
                        ' focus. Otherwise False is returned so the key reaches the control that
                        ' does.
                        If P.Create Then
                            If P.Focused Then
                                EditCell(P, C)
                            Else
                                Return False
                            End If
                        Else
                            EditCell(P, C)
                        End If
                End Select
                ' Rebuilds the selection from the anchor and the new current cell, putting the
                ' smaller corner first. From an anchor of "4,3" to a current cell of "2,1", the
                ' test is true and the zone is "2,1,4,3,True,False". From "2,1" to "4,3" it is
                ' false and the zone is the same.
                If Shift_ And StartZoneShift <> "" Then
                    P.SelectedZones.Clear()
                    Dim SCurrentCell As String
                    SCurrentCell = P.CurrentCell.Row.ToString & "," & P.CurrentCell.Column.ToString
                    Dim SLRow_ As Boolean = CInt(StartZoneShift.Split(",")(0)) > CInt(SCurrentCell.Split(",")(0)) Or CInt(StartZoneShift.Split(",")(1)) > CInt(SCurrentCell.Split(",")(1))
                    P.SelectedZones.Add(If(SLRow_, SCurrentCell, StartZoneShift) & "," & If(SLRow_, StartZoneShift, SCurrentCell) & ",True,False")
                    P.Refresh()
                End If
                ' Every handled key notifies the view, unless an editor was opened or the key was
                ' Ctrl+E, and then returns True.
                If P.Txt Is Nothing And keyData <> Keys.Control + Keys.E Then
                    SendViewMessage(P, "")
                End If
                Return True
            End If
        End If
Fin:
        Return False
    End Function

    ''' <summary>
    ''' Moves the cursor by a relative step with drawing suspended, then resets the selection to the
    ''' new cell. In design mode the property panel is loaded from the cell's XML. The final repaint
    ''' is skipped when the caller repaints itself.
    ''' </summary>
    Public Sub GotoCell(ByVal P As PolyGrid, ByVal RowAdd As Integer, ByVal ColumnAdd As Integer, Optional DontRefresh As Boolean = False)
        P.StopRedraw = True
        If P.IsGrid Then
            GotoCellGrid(P, RowAdd, ColumnAdd)
        Else
            GotoCellUnit(P, RowAdd, ColumnAdd)
        End If
        BuildSelectedZoneByCurrentCell(P)
        If P.Create Then Pols.LoadProperty(P.CurrentCell.Xml)
        P.StopRedraw = False
        If DontRefresh = False Then P.Refresh()
    End Sub
    Public Sub BuildSelectedZoneByCurrentCell(P As PolyGrid)
        P.SelectedZones.Clear()
        If P.CurrentCell IsNot Nothing Then
            ' The zone covers one cell. The fifth field (whole row) is True only in RowSelect mode.
            P.SelectedZones.Add(P.CurrentCell.Row.ToString & "," & P.CurrentCell.Column.ToString & "," & P.CurrentCell.Row.ToString & "," & P.CurrentCell.Column.ToString & "," & If(P.SelectionMode = PolyGridSelectionMode.RowSelect, "True", "False") & ",False")
        End If
    End Sub
    ''' <summary>
    ''' Moves through a form-style layout, where the cells are the entries of P.Columns placed by
    ''' RowIndex, ColumnIndex and Left, rather than through table rows.
    ''' </summary>
    Private Sub GotoCellUnit(ByVal P As PolyGrid, ByVal RowAdd As Integer, ByVal ColumnAdd As Integer)
        ' Up from row 0 does nothing.
        If P.CurrentCell.Row = 0 And RowAdd = -1 Then
            Return
        End If
        If ColumnAdd = -1 Or ColumnAdd = 1 Then
            ' When the step would run past an end (left from list index 1, or right from the last
            ' index), the cursor wraps to cell 0,0. The search below then starts from that cell's
            ' index. With 4 columns, Right at index 3 gives 3 + 1 = 4 = Count, which triggers the
            ' wrap.
            If GetCellColumnIndex(P) + ColumnAdd = If(ColumnAdd = -1, 0, P.Columns.Count) Then
                P.CurrentCell = GetCellByRowColum(P, 0, 0)
            End If
            For I As Integer = GetCellColumnIndex(P) + ColumnAdd To If(ColumnAdd = -1, 0, P.Columns.Count - 1) Step If(ColumnAdd = -1, -1, 1)
                ' A target qualifies when its field name starts with "{" and the column is neither
                ' hidden nor read-only. In design mode every column qualifies.
                If (P.Columns(I).FieldName.StartsWith("{") And Not P.Columns(I).Hidden And Not P.Columns(I).ReadOnly) Or P.Create Then
                    P.CurrentCell = GetCellByRowColum(P, P.Columns(I).RowIndex, P.Columns(I).ColumnIndex)
                    Exit For
                End If
            Next
        End If
        If RowAdd = -1 Or RowAdd = 1 Then
            ' Vertical moves scan the column list from the next index in the step direction. The
            ' first qualifying entry must lie on an earlier row and no further right (for Up), or
            ' on a later row and no further left (for Down). Because And binds tighter than Or,
            ' design mode alone is enough to qualify, and this scan does not check ReadOnly.
            For I As Integer = GetCellColumnIndex(P) + RowAdd To If(RowAdd = -1, 0, P.Columns.Count - 1) Step If(RowAdd = -1, -1, 1)
                If P.Columns(I).FieldName.Contains("{"c) And (Not P.Columns(I).Hidden) Or P.Create Then
                    If RowAdd = -1 Then
                        If P.Columns(I).RowIndex < P.CurrentCell.Row And P.Columns(I).Left <= P.CurrentCell.Left Then
                            P.CurrentCell = GetCellByRowColum(P, P.Columns(I).RowIndex, P.Columns(I).ColumnIndex)
                            Exit For
                        End If
                    Else
                        If P.Columns(I).RowIndex > P.CurrentCell.Row And P.Columns(I).Left >= P.CurrentCell.Left Then
                            P.CurrentCell = GetCellByRowColum(P, P.Columns(I).RowIndex, P.Columns(I).ColumnIndex)
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        ' Scrolls one step when the new cell's bottom goes past the control or its top is above
        ' it, staying inside the scroll bar's range.
        If P.CurrentCell.Top + P.CurrentCell.Height > P.Height Then
            If P.Vs.Maximum > P.Vs.Value Then
                P.Vs.Value += 1
            End If
        End If
        If P.CurrentCell.Top < 0 Then
            If P.Vs.Value > 0 Then
                P.Vs.Value -= 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds where the current cell's column structure sits in P.Columns by matching RowIndex and
    ''' ColumnIndex. It returns 0 when the cell has no structure and -1 when nothing matches, so a
    ''' scan that starts at result + 1 begins at the first column.
    ''' </summary>
    Private Function GetCellColumnIndex(P As PolyGrid) As Integer
        If P.CurrentCell.PolyStructure Is Nothing Then Return 0
        For I As Integer = 0 To P.Columns.Count - 1
            If P.Columns(I).RowIndex = P.CurrentCell.PolyStructure.RowIndex And P.Columns(I).ColumnIndex = P.CurrentCell.PolyStructure.ColumnIndex Then
                Return I
            End If
        Next
        Return -1
    End Function
#Region "TYPE GESTION SURCHARGE"

    ''' <summary>
    ''' Collapses the tree view to a given depth. Tree keys grow by 3 characters per level, so level
    ''' 2 picks 6-character keys such as "001002".
    ''' </summary>
    Public Sub InitArboLevel(P As PolyGrid, Level As Integer)

        ' The filter list is rebuilt from scratch, so nodes folded earlier at other depths open
        ' again.
        P.ArboViewFilter = New SortedList
        For Each Dr As DataRow In P.CurrentDt.Select("", "__ArboView")
            If Dr("__ArboView").ToString.Length = Level * 3 _
                And Dr("__ArboViewSign") = 1 Then
                P.ArboViewFilter.Add(Dr("__ArboView"), "(__ArboView NOT LIKE '" + Dr("__ArboView") + "%' OR __ArboView = '" + Dr("__ArboView") + "')")
            End If
        Next
        ' The tree is prepared first, and then the filter built from ArboViewFilter and the other
        ' criteria is applied to the grid.
        ArboViewPrepare(P)
        GlobalPolymorphe.SetFilter(P, GetFilter(P))
    End Sub


#End Region

    ''' <summary>
    ''' Windows API import used to turn a virtual key and a keyboard state into characters.
    ''' </summary>
    <DllImport("User32.dll")>
    Public Function ToAscii(uVirtKey As Integer, uScanCode As Integer, lpbKeyState As Byte(), lpChar As Byte(), uFlags As Integer) As Integer
    End Function

    ''' <summary>
    ''' Fills a 256-byte array with the state of every key, including Shift and Caps Lock.
    ''' </summary>
    <DllImport("User32.dll")>
    Public Function GetKeyboardState(pbKeyState As Byte()) As Integer
    End Function

    ''' <summary>
    ''' Returns the single character that the key produces, or Nothing, which is Chr(0) and equal to
    ''' the vbNullChar checked by the caller. Exceptions other than the two missing-library ones are
    ''' not caught and reach the caller.
    ''' </summary>
    Public Function GetAsciiCharacter(uVirtKey As Integer) As [Char]
        Dim lpChar As Byte() = New Byte(1) {}
        Dim kState As Byte() = New Byte(255) {}

        ' The live keyboard state makes Shift and Caps Lock shape the character. Without user32
        ' (Mono) no character is given.
        Try
            GetKeyboardState(kState)

            ' A result of 1 means exactly one character was written, so only lpChar(0) is read.
            ' Dead keys and keys that give no character or several characters fall through to
            ' Nothing.
            If ToAscii(uVirtKey, 0, kState, lpChar, 0) = 1 Then
                Return Convert.ToChar(lpChar(0))
            End If
        Catch ex As DllNotFoundException
        Catch ex As EntryPointNotFoundException
        End Try

        Return Nothing
    End Function

End Module
