' Mouse, wheel, double-click and command-key handling for a text editor control for SQL, plus
' Ctrl+click context menus for database objects. A plain click records an anchor offset in
' _SelectionStartMouseDown, and both Shift+click and left-button dragging build the selection from
' that anchor. An Alt+drag stores a drop offset in _SelectionMove during MouseMove, and MouseUp
' uses it to move the selected text. Ctrl+click menu items carry Tag strings shaped
' "kind#name#id", and each click handler splits them on "#" to read the name at index 1 and the id
' at index 2.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports SQPZFunctions
Imports SQPZFunctions.General
Imports SQPZFunctions.Appli
Imports SQPZFunctions.Appli.App

Partial Public Class PolyQuery
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' _MouseDownIsOk is set before any early exit, so MouseMove may drag after any press,
    ''' including right-click or Alt+press; the Alt exit keeps the current selection intact so an
    ''' Alt+drag can move it.
    ''' </summary>
    Private Sub PolyRTF_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        _MouseDownIsOk = True
        If e.Button = MouseButtons.Right = True Then
            Exit Sub
        End If
        If My.Computer.Keyboard.AltKeyDown = True Then
            Exit Sub
        End If
        ' Shift+click extends from the stored anchor in either direction; for example, anchor 10
        ' and click offset 4 give start 4, length 6.
        If My.Computer.Keyboard.ShiftKeyDown = True Then
            Dim P As Integer = GetSelectionFromPosition(e.X, e.Y)
            ' A click in the left margin adds the row's length to the offset, which reaches toward
            ' the end of that line.
            If e.X < _Marge Then
                P += Lines(GetRowFromPosition(e.Y)).Length
            End If
            SelectionStart = If(P < _SelectionStartMouseDown, P, _SelectionStartMouseDown)
            SelectionLength = Math.Abs(P - _SelectionStartMouseDown)
            _LengthShift = _SelectionLength
            Me.Refresh()
        Else
            ' Length is cleared before the start is set, so the start never sits with a stale
            ' length; the new start becomes the anchor for later Shift+clicks and drags.
            SelectionLength = 0
            SelectionStart = GetSelectionFromPosition(e.X, e.Y)
            _SelectionStartMouseDown = _SelectionStart
        End If
        _ViewTextCursor = True
        ' Ctrl+click takes the word under the caret, made of letters, digits and underscores. The
        ' first loop walks left to the word's start, and the second walks right to its end.
        If My.Computer.Keyboard.CtrlKeyDown = True Then
            Dim _kk As Integer
            For _kk = SelectionStart To 1 Step -1
                If Char.IsLetterOrDigit(Text(_kk - 1)) = False And {"_"}.Contains(Text(_kk - 1).ToString) = False Then
                    Exit For
                End If
            Next
            Dim i As Integer
            For i = _kk To Text.Length - 1
                If Char.IsLetterOrDigit(Text(i)) = False And {"_"}.Contains(Text(i).ToString) = False Then
                    Exit For
                End If
            Next
            Dim Mot As String = Text.Substring(_kk, i - _kk)


            ' Each keyword list is pipe-delimited, so wrapping the word in pipes matches whole
            ' entries only; a keyword opens a help page instead of a menu.
            If _MagentaList.Contains("|" + Mot.ToUpper + "|") Then
                FollowHyperLink("https://docs.microsoft.com/fr-fr/sql/t-sql/functions/" + Mot.ToLower + "-transact-sql?view=sql-server-2017")
                Exit Sub
            End If
            If _BlueList.Contains("|" + Mot.ToUpper + "|") Then
                FollowHyperLink("https://docs.microsoft.com/fr-fr/sql/t-sql/queries/" + Mot.ToLower + "-transact-sql?view=sql-server-2017")
                Exit Sub
            End If

            ' The object lookup's first row chooses the menu: "u" tables, "v" views, and "p",
            ' "fn", "tr" or "tf" routines.
            Dim Dta As DataTable = Pold.GetDataQuery("SELECT xtype, id FROM SysObjects WHERE name ='" + Mot.Replace("'", "''") + "'", "", False, False, True, Nothing, 30000, False, False)
            Dim C As New ContextMenuStrip
            ' Disposal is posted through BeginInvoke, so the menu is not destroyed while its own
            ' Closed event is still being raised.
            AddHandler C.Closed, Sub(s As Object, ev As ToolStripDropDownClosedEventArgs) Me.BeginInvoke(New MethodInvoker(AddressOf C.Dispose))
            Dim Tsmi As ToolStripItem
            If Dta IsNot Nothing Then
                Dim Dr As DataRow = Dta.Rows(0)
                Select Case Dr.Item("xtype").ToString.Trim.ToLower
                    Case "u"
                        Tsmi = C.Items.Add(Traduction("Ouvrir la table"), My.Resources.Open)
                        Tsmi.Tag = "u#" + Mot
                        AddHandler Tsmi.Click, AddressOf OpenTableClick
                        Tsmi = C.Items.Add(Traduction("Modifier"), My.Resources.Modify)
                        ' Menu items that use AlterObject or SearchDepedency need the id as the
                        ' third "#" field; OpenTableClick and GenerateScriptCreateTable read only
                        ' the name.
                        Tsmi.Tag = "u#" + Mot + "#" + Dr.Item("ID").ToString
                        AddHandler Tsmi.Click, AddressOf AlterTable
                        Tsmi = C.Items.Add(Traduction("Rechercher les dépendances"), My.Resources.List_Point)
                        Tsmi.Tag = "u#" + Mot + "#" + Dr.Item("ID").ToString
                        AddHandler Tsmi.Click, AddressOf SearchDepedency
                        Tsmi = C.Items.Add(Traduction("Générer un script de création"), My.Resources.Parameters)
                        Tsmi.Tag = "u#" + Mot
                        AddHandler Tsmi.Click, AddressOf GenerateScriptCreateTable
                        ' Triggers whose parent object has this name are listed under a bold
                        ' header, and clicking one opens it for alteration.
                        Dta = Pold.GetDataQuery("SELECT O.NAME, O.ID" +
                                                " FROM SYSOBJECTS O INNER JOIN SYSOBJECTS OO ON O.PARENT_OBJ = OO.ID" +
                                                " WHERE OO.NAME = '" + Mot.Replace("'", "''") + "'" +
                                                " AND O.XTYPE = 'TR'", "", False, False, True, Nothing, 30000, False, False)
                        If Dta IsNot Nothing Then
                            C.Items.Add(New ToolStripSeparator)
                            Tsmi = C.Items.Add(Traduction("TRIGGER"), My.Resources.Parameters)
                            Tsmi.Font = New Font(Tsmi.Font, FontStyle.Bold)
                            Tsmi.ForeColor = Color.Blue
                            For Each drr As DataRow In Dta.Rows
                                Tsmi = C.Items.Add(drr.Item(0))
                                Tsmi.Tag = "tr#" + drr.Item("NAME") + "#" + drr.Item("ID").ToString
                                AddHandler Tsmi.Click, AddressOf AlterObject
                            Next
                        End If
                        ' Indexes of the table with a row count above zero are listed, with blank
                        ' names skipped, followed by a bold item that runs the reindex procedure.
                        Dta = Pold.GetDataQuery("SELECT S.NAME, S.ID" +
                                                " FROM SYSINDEXES S INNER JOIN SYSOBJECTS O ON S.ID = O.ID" +
                                                " WHERE O.TYPE = 'U' AND S.ROWS > 0 AND O.NAME = '" + Mot.Replace("'", "''") + "'", "", False, False, True, Nothing, 30000, False, False)
                        If Dta IsNot Nothing Then
                            C.Items.Add(New ToolStripSeparator)
                            Tsmi = C.Items.Add(Traduction("INDEX"), My.Resources.Parameters)
                            Tsmi.Font = New Font(Tsmi.Font, FontStyle.Bold)
                            Tsmi.ForeColor = Color.Blue
                            For Each drr As DataRow In Dta.Rows
                                If Isnull(drr.Item(0), "") <> "" Then
                                    Tsmi = C.Items.Add(drr.Item(0))
                                    Tsmi.Tag = "i#" + drr.Item("NAME") + "#" + drr.Item("ID").ToString
                                    AddHandler Tsmi.Click, AddressOf AlterObject
                                End If
                            Next
                            Tsmi = C.Items.Add(Traduction("Rédindexer la table"), My.Resources.BlackOK)
                            Tsmi.Font = New Font(Tsmi.Font, FontStyle.Bold)
                            Tsmi.Tag = Mot
                            AddHandler Tsmi.Click, AddressOf ReindexTable
                        End If
                    Case "v"
                        Tsmi = C.Items.Add(Traduction("Ouvrir la vue"), My.Resources.Open)
                        Tsmi.Tag = "v#" + Mot + "#" + Dr.Item("ID").ToString
                        AddHandler Tsmi.Click, AddressOf OpenTableClick
                        C.Items.Add(New ToolStripSeparator)
                        Tsmi = C.Items.Add(Traduction("Modifier"), My.Resources.Modify)
                        Tsmi.Tag = "v#" + Mot + "#" + Dr.Item("ID").ToString
                        AddHandler Tsmi.Click, AddressOf AlterObject
                        Tsmi = C.Items.Add(Traduction("Rechercher les dépendances"), My.Resources.List_Point)
                        Tsmi.Tag = "v#" + Mot + "#" + Dr.Item("ID").ToString
                        AddHandler Tsmi.Click, AddressOf SearchDepedency
                    Case "p", "fn", "tr", "tf"
                        Tsmi = C.Items.Add(Traduction("Modifier"), My.Resources.Modify)
                        Tsmi.Tag = Dr.Item("xtype").ToString.Trim.ToLower + "#" + Mot + "#" + Dr.Item("ID").ToString
                        AddHandler Tsmi.Click, AddressOf AlterObject
                        Tsmi = C.Items.Add(Traduction("Rechercher les dépendances"), My.Resources.List_Point)
                        Tsmi.Tag = Dr.Item("xtype").ToString.Trim.ToLower + "#" + Mot + "#" + Dr.Item("ID").ToString
                        AddHandler Tsmi.Click, AddressOf SearchDepedency
                End Select
            Else
                ' A word that matches no object is checked against column names; if any column has
                ' that name, only a dependency search tagged "c#" is offered.
                Dta = Pold.GetDataQuery("SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME = '" + Mot.Replace("'", "''") + "'", "", False, False, False, Nothing, 30000, False, False)
                If Dta IsNot Nothing Then
                    Tsmi = C.Items.Add(Traduction("Rechercher les dépendances"), My.Resources.List_Point)
                    Tsmi.Tag = "c#" + Mot
                    AddHandler Tsmi.Click, AddressOf SearchDepedency
                End If
            End If
            ' An empty menu would never be shown, so it would never raise Closed; it is disposed
            ' here instead.
            If C.Items.Count > 0 Then C.Show(Me.PointToScreen(New Point(e.X, e.Y))) Else C.Dispose()
        End If
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Left-button drags either extend the selection from the anchor or, with Alt held, track a
    ''' drop offset; an offset inside the current selection is stored as -1, meaning no move.
    ''' </summary>
    Private Sub PolyRTF_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        If e.Button = MouseButtons.Left = True And _MouseDownIsOk = True Then
            Dim P As Integer = GetSelectionFromPosition(e.X, e.Y)
            If My.Computer.Keyboard.AltKeyDown = True Then
                If P >= SelectionStart And P <= SelectionStart + SelectionLength Then
                    _SelectionMove = -1
                Else
                    _SelectionMove = P
                End If
                Me.Refresh()
            Else
                ' In the margin, the row length is added only when dragging forward from the
                ' anchor, so whole lines are taken while moving down.
                If e.X < _Marge And P >= _SelectionStartMouseDown Then
                    P += Lines(GetRowFromPosition(e.Y)).Length
                End If
                SelectionStart = If(P < _SelectionStartMouseDown, P, _SelectionStartMouseDown)
                SelectionLength = Math.Abs(P - _SelectionStartMouseDown)
                _LengthShift = SelectionLength
            End If
            Me.Refresh()

            ' Within 10 pixels of an edge, each move event scrolls one step, keeping each scroll
            ' bar within its range; this gives auto-scroll while dragging.
            If e.Y <= 10 And VS.Value > 0 Then VS.Value -= 1
            If e.Y >= Me.Height - 10 And VS.Value < VS.Maximum Then VS.Value += 1

            If e.X <= 10 And HS.Value > 0 Then HS.Value -= 1
            If e.X >= Me.Width - 10 And HS.Value < HS.Maximum Then HS.Value += 1

        End If
        OverFlight(e.X, e.Y)
    End Sub
    ''' <summary>
    ''' With Ctrl held, the cursor becomes a hand and the pointer position is stored for the
    ''' repaint; otherwise _Overx = -1 turns the hover off.
    ''' </summary>
    Private Sub OverFlight(ByVal x As Integer, ByVal y As Integer)
        If My.Computer.Keyboard.CtrlKeyDown = True Then
            Me.Cursor = Cursors.Hand
            _Overx = x
            _Overy = y
            Me.Refresh()
        Else
            Me.Cursor = Cursors.Default
            _Overx = -1
        End If
    End Sub

    ''' <summary>
    ''' This performs the Alt+drag move. For example, with "abcdef", selection "ef" at 4 and drop at
    ''' 1, the result is "aefbcd" with start 1. With "ab" at 0 and drop at 4, the result is "cdabef"
    ''' with start 4-2=2.
    ''' </summary>
    Private Sub PolyQuery_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If _SelectionMove >= 0 Then
            If _SelectionMove < SelectionStart Then
                Text = Text.Substring(0, _SelectionMove) + SelectedText + Text.Substring(_SelectionMove, SelectionStart - _SelectionMove) + Text.Substring(_SelectionStart + _SelectionLength)
                SelectionStart = _SelectionMove
            ElseIf _SelectionMove > SelectionStart Then
                Text = Text.Substring(0, SelectionStart) + Text.Substring(SelectionStart + SelectionLength, _SelectionMove - (SelectionStart + SelectionLength)) + SelectedText + Text.Substring(_SelectionMove)
                SelectionStart = _SelectionMove - _SelectionLength
            End If
            _SelectionMove = -1
        End If
        ' The list box is hidden once the caret leaves the position where the list was opened.
        If LB.Visible = True And SelectionStart <> StartIndexList Then LB.Visible = False
        LastMouseUpColumn = FirstSelectedColumn
    End Sub

    ''' <summary>
    ''' A count of 0 leaves out the TOP clause; 10 gives "SELECT TOP 10 * FROM [name]". Brackets are
    ''' added only when the name has none. Any failure, including a cancelled input, is swallowed.
    ''' </summary>
    Private Sub OpenTableClick(sender As Object, e As System.EventArgs) Handles TSOpen.Click
        Try
            Dim Nb As Integer = PolyInputBox("Combien de lignes souhaitez-vous visualiser ? (0=Toutes)", "Polymorphe 3.0", 10, "", False)
            Dim Tbl As String = sender.tag.split("#")(1)
            If Tbl.Contains("[") = False Then Tbl = "[" + Tbl + "]"
            Dim SqlQuery As String = "SELECT " + If(Nb = 0, "", "TOP " + Nb.ToString) + " * FROM " + Tbl
            Pqe.ExecuteQuery(SqlQuery)
        Catch
        End Try
    End Sub

    Private Sub AlterTable(sender As Object, e As System.EventArgs)
        Pqe.TableCreateMode(sender.tag.split("#")(1))
    End Sub

    ''' <summary>
    ''' The creation script is built from the table name and opened in a new text pane inside Pqe.
    ''' </summary>
    Private Sub GenerateScriptCreateTable(sender As Object, e As System.EventArgs)
        Dim Tbl As String = sender.Tag.ToString.Split("#")(1)
        Dim Sql As String = Disconnect.CreateTable(Tbl)
        Pqe.AddRtb(Sql, "Script Création Table " + Tbl, False, Nothing)
    End Sub

    Private Sub SearchDepedency(sender As Object, e As System.EventArgs)
        ShowDepedency(sender.tag.split("#")(1))
    End Sub

    ''' <summary>
    ''' A Nothing result from the dependency procedure means nothing was found, so a message is
    ''' shown. Otherwise the lower panel opens with the results in a read-only grid, scrolled to the
    ''' top, with the first cell selected and the word kept in the grid's Tag.
    ''' </summary>
    Public Sub ShowDepedency(ByVal Word As String)
        Dim DTA As DataTable = Pold.GetDataQuery("EXEC QueryGetDepedency '" + Word.Replace("'", "''") + "'", "", False, False, True, Nothing, 30000, False, False)
        If DTA Is Nothing Then
            PolyMessage("Aucune dépendance du mot " + Word + ", n'a été trouvée.", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Pqe.Sp.Panel2Collapsed = False
        Pqe.Lbl_Pg.Text = Traduction("Dépendance du mot ") + Word
        Pqe.Pg.IsReadOnly = True
        Pqe.Pg.NotInsertedRow = True
        Pqe.Pg.NotDeletedRow = True
        Pqe.Pg.Vs.Value = 0
        Pqe.Pg.LoadData(DTA, True, True, True, 0)
        Pqe.Pg.CurrentCell = GetCellByRowColum(Pqe.Pg, 0, 0)
        BuildSelectedZoneByCurrentCell(Pqe.Pg)
        Pqe.Pg.Tag = Word
    End Sub

    ''' <summary>
    ''' Tag fields are passed to the ALTER event as the id (index 2) and then the kind (index 0) or
    ''' name (index 1) as split; a tag without a third field would fail here.
    ''' </summary>
    Private Sub AlterObject(sender As Object, e As System.EventArgs) Handles TSModify.Click
        Dim C() As String = sender.tag.split("#")
        RaiseEvent ALTER("ALTER", C(2), C(1), False)
    End Sub

    ''' <summary>
    ''' The Tag holds the bare table name, with quotes doubled before it goes into the procedure
    ''' call.
    ''' </summary>
    Private Sub ReindexTable(sender As Object, e As EventArgs)
        Pold.ExecuteQuery("EXEC Sys_Optimisation '" + sender.Tag.ToString.Replace("'", "''") + "'", False, 0)
        PolyMessage("Rédindexation de la table " + sender.Tag + " terminée.", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Ctrl+wheel scales the zoom by 1.1 per notch, so 1.0 becomes 1.1 and then 1.21. The value is
    ''' clamped to 0.25 to 20, then saved to configuration. Without Ctrl, each wheel event scrolls
    ''' one row within bounds, whatever the delta size.
    ''' </summary>
    Private Sub PolyRTF_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If My.Computer.Keyboard.CtrlKeyDown Then
            Dim X As Single = Zoom()
            If e.Delta > 0 Then X *= 1.1 Else X /= 1.1
            If X < 0.25 Then X = 0.25
            If X > 20 Then X = 20
            Zoom = X
            App.SetConfigElement("PolyQueryEditor2/Zoom", _Zoom)
        Else
            If VS.Visible Then
                Dim I As Integer = VS.Value + If(e.Delta > 0, -1, 1)
                If I < 0 Then I = 0
                If I > VS.Maximum Then I = VS.Maximum
                VS.Value = I
            End If
        End If
    End Sub

    Private Sub PolyRTF_DoubleClick(sender As Object, e As System.EventArgs) Handles Me.DoubleClick
        Dim StartSelectStart As Integer = _SelectionStart
        Try
            While _SelectionStart > 0
                If Not (Char.IsLetterOrDigit(Text(_SelectionStart - 1)) _
                    Or {"_", "@"}.Contains(Text(_SelectionStart - 1).ToString)) _
                        Then Exit While
                _SelectionStart -= 1
            End While
            _SelectionLength = 0
            For i As Integer = _SelectionStart To Text.Length - 1
                If Not (Char.IsLetterOrDigit(Text(i)) _
              Or {"_", "@"}.Contains(Text(i).ToString)) _
                  Then Exit For
                _SelectionLength += 1
            Next
            SelectionStart = _SelectionStart
            SelectionLength = _SelectionLength
        Catch
            _SelectionStart = StartSelectStart
            _SelectionLength = 0
        End Try
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Key codes in the exclusion list go straight to the base handler. All other keys stop the
    ''' timer, go to the list-box handler or the plain handler depending on LB visibility, and
    ''' restart the timer afterward.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
                                               ByVal keyData As System.Windows.Forms.Keys) As Boolean

        If Not (keyData = 393234 Or keyData = 393233 Or keyData = 65552 Or keyData = 131089 _
             Or keyData = 196624 Or keyData = 131085 Or keyData = 221 Or keyData = 65757) Then
            Tps.Stop()
            Dim Ok As Boolean = If(LB.Visible, KeyDownLBVisible(keyData), KeyDownLBNotVisible(keyData))
            _ViewTextCursor = True
            Me.Refresh()
            Tps.Start()
            ' A key handled by either handler is consumed; otherwise it is remembered in _KeyData,
            ' one specific code triggers SelectAll, and everything else falls through to the base
            ' class.
            If Ok = True Then Return True
            _KeyData = keyData
            If keyData = 131137 Then SelectAll() : Return True
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function


End Class
