' Handles in-cell editing of a PolyGrid: whether the current cell may be edited, where the edit
' TextBox sits, and the drop-down PolyCombo list that helps fill it. The list's SQL comes from the
' cell's XML "list" node or from per-row "__LIST__" columns. Each combo is cached per field in
' P.Pcbs and wired to Pcb_ValueValidate and Pcb_KeyDown. A picked value is written back to the
' TextBox and checked through Txt_Validating, or, for a mapped multiple selection, inserted as new
' rows. Txt_KeyDown sends navigation keys to the open list, or validates and passes the key to the
' grid; the shared flag Txt_KeyDownIsExecute blocks re-entry during that pass.
Imports System.ComponentModel
Imports Sequoia_PX_NET.GlobalFunctions
Imports SQPZFunctions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports System.Drawing.Printing


Partial Public Module GlobalPolymorphe
	''' <summary>
	''' Returns True in every branch except one: a Secure cell whose confirmation the user answers
	''' No. Create mode, row -2, no row, a deleted or detached row, a missing column and a DBNull
	''' non-boolean value all pass without a prompt, because there is no stored value to protect.
	''' </summary>
	Public Function TestSecureCell(ByVal P As PolyGrid) As Boolean
        If P.Create Then
            TestSecureCell = True
        ElseIf P.IsGrid And P.CurrentCell.Row = -2 Then
            TestSecureCell = True
        ElseIf P.CurrentDr Is Nothing Then
            TestSecureCell = True
        ElseIf P.CurrentDr.RowState = DataRowState.Deleted Or P.CurrentDr.RowState = DataRowState.Detached Then
            TestSecureCell = True
        ElseIf Not P.CurrentDr.Table.Columns.Contains(P.CurrentCell.FieldNameWithoutAccodance) Then
            TestSecureCell = True
        ElseIf P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance) Is DBNull.Value And Not CellIsBoolean(P.CurrentDr, P.CurrentCell.PolyStructure) Then
            TestSecureCell = True
        ElseIf P.CurrentCell.Secure Then
            ' The default button is Button2 (No), so pressing Enter on the prompt refuses the
            ' edit.
            If PolyMessage(Appli.App.Traduction("Attention, vous tentez de modifier une cellule sécurisée.") & vbCrLf & Appli.App.Traduction("La modification sera tracée dans le journal des évènements.") & vbCrLf & Appli.App.Traduction("Voulez-vous continuer ?"), "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                TestSecureCell = False
                Exit Function
            End If
            TestSecureCell = True
        Else
            TestSecureCell = True
        End If
    End Function
	''' <summary>
	''' Places the TextBox 1 pixel inside the cell borders. The column position is moved into
	''' visible coordinates by adding the row header width when shown and subtracting the Left of
	''' the column indexed by the horizontal scrollbar. Example with no header: cell Left 300,
	''' scrolled column Left 120, width 100 gives X 181 and width 98.
	''' </summary>
	Public Sub PositioningTxt(ByVal P As PolyGrid)

        If P.Txt Is Nothing Then Exit Sub
        If P.CurrentCell Is Nothing Or Not P.Txt.Visible Then Exit Sub
        P.Txt.SetBounds(CInt((P.CurrentCell.Left + If(Not P.ViewRowHeader, 0, DefaultRowHeaderWidth)) - P.Columns.Item(P.Hs.Value).Left + 1), CInt(P.CurrentCell.Top + 1), CInt(P.CurrentCell.Width - 2), CInt(P.CurrentCell.Height - 2))
    End Sub


	Public Sub ViewPolyCombobox(ByVal P As PolyGrid, ByVal NewValue As String, ByVal NoFilter As Boolean)
        ' User wildcards "*" become SQL "%".
        NewValue = NewValue.Replace("*", "%")
        ' Every "*" was just replaced, so only a leading "%" prevents the prefix: "abc" becomes
        ' "*abc", "*abc" stays "%abc".
        If P.IsComboBox And Not NewValue.StartsWith("*") And Not NewValue.StartsWith("%") Then NewValue = "*" & NewValue
        If P.CurrentCell.Row = -2 Then Exit Sub
        Dim AddNew As Boolean
        Dim Sql As String = ""
		Dim listOnly As Boolean
		Dim list As Xml.XmlElement = Nothing
		Dim Params As Boolean
        Dim widthCombo As Integer
        Dim heightCombo As Integer
        ' In create mode only text starting with "{" opens a list, and that list holds the column
        ' names of the query being designed.
        If P.Create Then
            If Not P.Txt.Text.StartsWith("{") Then
                Exit Sub
            End If
            Sql = GetListFieldInCreateMode()
        End If
		If Sql = "" Then
			' The cell's XML list node is the default. A "__LIST__<field>" column in the row
			' overrides it. When that SQL differs from the sql of the list cached in Txt.Tag, a
			' new element is built, and the optional LIMITED, WIDTH, HEIGHT and SEARCH columns are
			' copied into it. AddNew then forces the cached combo to be rebuilt.
			If P.Txt.Tag Is Nothing Or P.CurrentDt.Columns.Contains("__LIST__" + P.CurrentCell.FieldNameWithoutAccodance) Then
				list = P.CurrentCell.Xml.SelectSingleNode("list")
				If Not P.CurrentDr Is Nothing Then
					If P.CurrentDt.Columns.Contains("__LIST__" + P.CurrentCell.FieldNameWithoutAccodance) Then
						If CStr(Isnull(P.CurrentDr.Item("__LIST__" + P.CurrentCell.FieldNameWithoutAccodance), "")) <> If(P.Txt.Tag Is Nothing, "", P.Txt.Tag.GetAttribute("sql")) Then
							list = GetXmlElementFromXElement(Appli.App.Xelt("xList"))
							list.SetAttribute("sql", Isnull(P.CurrentDr.Item("__LIST__" + P.CurrentCell.FieldNameWithoutAccodance), ""))
							If P.CurrentDt.Columns.Contains("__LIST_LIMITED__" + P.CurrentCell.FieldNameWithoutAccodance) And Not list Is Nothing Then list.SetAttribute("listonly", Isnull(P.CurrentDr.Item("__LIST_LIMITED__" + P.CurrentCell.FieldNameWithoutAccodance), "False"))
							If P.CurrentDt.Columns.Contains("__LIST_WIDTH__" + P.CurrentCell.FieldNameWithoutAccodance) And Not list Is Nothing Then list.SetAttribute("width", Isnull(P.CurrentDr.Item("__LIST_WIDTH__" + P.CurrentCell.FieldNameWithoutAccodance), "0"))
							If P.CurrentDt.Columns.Contains("__LIST_HEIGHT__" + P.CurrentCell.FieldNameWithoutAccodance) And Not list Is Nothing Then list.SetAttribute("height", Isnull(P.CurrentDr.Item("__LIST_HEIGHT__" + P.CurrentCell.FieldNameWithoutAccodance), "0"))
							If P.CurrentDt.Columns.Contains("__LIST_SEARCH__" + P.CurrentCell.FieldNameWithoutAccodance) And Not list Is Nothing Then list.SetAttribute("searchfields", Isnull(P.CurrentDr.Item("__LIST_SEARCH__" + P.CurrentCell.FieldNameWithoutAccodance), ""))
							AddNew = True
						Else
							list = DirectCast(P.Txt.Tag, Xml.XmlElement)
						End If
					End If
				End If
			Else
				list = DirectCast(P.Txt.Tag, Xml.XmlElement)
			End If
            ' Caching the element in Tag lets the next call compare its sql attribute.
            P.Txt.Tag = list
            If Not Params Then
                If list Is Nothing Then Exit Sub
                Sql = list.GetAttribute("sql")
                ' The keyword "printers" turns into an inline "LIST:" of the installed printer
                ' names, separated by "|".
                If Sql.ToLower = "printers" Then
                    Sql = "LIST:"
                    For Each sprinter As String In PrinterSettings.InstalledPrinters
                        Sql = Sql & sprinter & "|"
                    Next
                    Sql = Sql.Substring(0, Sql.Length - 1)
                End If
                ' With a {NewValue} placeholder, the typed text filters on the server, and the
                ' client-side filter further down is skipped.
                Params = Sql.Contains("{NewValue}")
			End If

			If Sql = "" Then Exit Sub
			' Any remaining "{" means the SQL depends on row placeholders, so a cached combo
			' reloads whenever the resolved SQL changes.
			listOnly = Sql.Contains("{")

            If Params Then
                NewValue = ReplaceFilterAccent(NewValue)
            End If
            ' Single quotes are doubled so the typed text stays inside its SQL literal.
            Sql = Sql.Replace("{NewValue}", NewValue.Replace("'", "''"))
            If Not NewValue.StartsWith("{") Then
                Sql = ReplaceAccodance(P.Pol, P.CurrentDr, Sql, False, False, Nothing, Nothing, True, False, False, Nothing)
            End If
            If IsNumeric(list.GetAttribute("width")) Then widthCombo = CInt(list.GetAttribute("width"))
            If IsNumeric(list.GetAttribute("height")) Then heightCombo = CInt(list.GetAttribute("height"))
        End If

        ' Default height 500; the width defaults to the cell width.
        If heightCombo = 0 Then heightCombo = 500
        ' A stored width or height of 0 or non-numeric falls back to the cell width or 500.
        If widthCombo = 0 Then widthCombo = CInt(P.CurrentCell.Width)
        Dim fieldName As String = P.CurrentCell.FieldName
        ' P.Pcbs keeps one combo per full FieldName. A stale entry is removed when AddNew signals
        ' a changed list definition.
        If P.Pcbs Is Nothing Then P.Pcbs = New Collection
        If AddNew And P.Pcbs.Contains(fieldName) Then P.Pcbs.Remove(fieldName)
        If P.Pcbs.Contains(fieldName) Then
            P.Pcb = P.Pcbs.Item(fieldName)
            ' A cached create-mode combo is reloaded because the designed query's columns may have
            ' changed.
            If P.Create And Sql.StartsWith("LIST:") Then
                P.Pcb.LoadData(Sql)
            End If
        Else
            ' A new combo's grid id joins the owner id and field, and its zoom is read from config
            ' per screen size. The list attributes set the result field, search fields,
            ' multi-select, list-only, hidden columns (split on "¦"), cell selection and row
            ' height.
            P.Pcb = New PolyCombo With {.P = P}
            AddNew = True
            P.Pcb.Pg.Id = P.Id + "_LIST_" + P.CurrentCell.FieldNameWithoutAccodance
            P.Pcb.Pg.Zoom = Appli.App.GetConfigElement("polymorphe/" & P.Pcb.Pg.Id & "/gr/zoom/" & GetScreenDim(), "1")
            If Not list Is Nothing Then
                P.Pcb.List = list
                P.Pcb.FieldResult = list.GetAttribute("fieldresult")
                P.Pcb.SearchFields = list.GetAttribute("searchfields")
                P.Pcb.MultiSelect = Isnull(list.GetAttribute("multiple"), "false").ToString.ToLower = "true"
                P.Pcb.ListOnly = Isnull(list.GetAttribute("listonly"), "false").ToString.ToLower = "true"
                If list.GetAttribute("hiddencolumns") <> "" Then
                    P.Pcb.Pg.PolyComboHiddenColumn = list.GetAttribute("hiddencolumns").Split("¦")
                End If
                If list.GetAttribute("selectedcell").ToLower = "true" Then
                    P.Pcb.Pg.SelectionMode = PolyGridSelectionMode.CellSelect
                End If
                If IsNumeric(list.GetAttribute("rowheight")) Then P.Pcb.Pg.FixedRowHeight = CInt(list.GetAttribute("rowheight"))
            End If
            ' Handlers are attached only when the combo is created, so reusing a cached combo does
            ' not stack duplicate handlers.
            AddHandler P.Pcb.ValueValidate, AddressOf Pcb_ValueValidate
            AddHandler P.Pcb.Pg.KeyDown, AddressOf Pcb_KeyDown
            P.Pcbs.Add(P.Pcb, fieldName)
        End If
        If Not P.Pcb.Visible Then
            ' Placement is computed only while the combo is hidden. It starts under the cell, in
            ' screen coordinates, with the same scroll offset as PositioningTxt, and is never
            ' narrower than the cell.
            Dim pointScreen As Point = P.PointToScreen(New Point(CInt(P.CurrentCell.Left + If(Not P.ViewRowHeader, 0, DefaultRowHeaderWidth)), CInt(P.CurrentCell.Top + P.CurrentCell.Height)))
            Dim pointParent As Point = P.ParentForm.PointToScreen(New Point(P.ParentForm.Left, P.ParentForm.Top))
            pointScreen.X = CInt(pointScreen.X - P.Columns.Item(P.Hs.Value).Left)
            If widthCombo < P.CurrentCell.Width Then widthCombo = CInt(P.CurrentCell.Width)
            ' When the combo would pass the right screen edge, it shifts left by its extra width
            ' so that right edges line up. A 300-wide combo under a 100-wide cell moves 200 left.
            If pointScreen.X + widthCombo >= pointParent.X + My.Computer.Screen.Bounds.Width Then
                pointScreen.X = CInt(pointScreen.X - (widthCombo - P.CurrentCell.Width))
            End If
            ' In the lower half of the screen, an overflowing combo flips above the cell. If it
            ' then starts above the top, it is pinned at Y 50 and shortened: Y -120 with height
            ' 500 becomes height 330. In the upper half, the height is cut instead to leave 50
            ' pixels at the bottom: screen 800 and Y 380 give height 370.
            If pointScreen.Y > My.Computer.Screen.Bounds.Height / 2 Then
                If pointScreen.Y + heightCombo >= pointParent.Y + My.Computer.Screen.Bounds.Height Then
					pointScreen.Y = CInt(pointScreen.Y - (heightCombo + P.CurrentCell.Height))
					If pointScreen.Y < 0 Then
						heightCombo = heightCombo + (pointScreen.Y - 50)
						pointScreen.Y = 50
					End If
				End If
			ElseIf pointScreen.Y + heightCombo > My.Computer.Screen.Bounds.Height Then
				heightCombo = My.Computer.Screen.Bounds.Height - pointScreen.Y - 50
			End If
            P.Pcb.SetBounds(pointScreen.X, pointScreen.Y, widthCombo, heightCombo)
        End If
        If P.Pcbs Is Nothing Then P.Pcbs = New Collection
        ' A new combo always loads. A cached one reloads only when text-dependent or row-dependent
        ' SQL has changed from its last _SQLString, or when refreshonopen is "true".
        If Not AddNew Then
            If Params Or listOnly Then
                If Sql <> P.Pcb._SQLString Then P.Pcb.LoadData(Sql)
            End If
            If Not list Is Nothing Then
                If list.GetAttribute("refreshonopen").ToLower = "true" Then P.Pcb.LoadData(Sql)
            End If
        Else
            P.Pcb.LoadData(Sql)
        End If
        If Not P.Pcb.Visible Then
            ' Before the first display, columns with no saved width in config are auto-sized. A
            ' single column fills the combo instead.
            If P.Pcb.Pg.Columns.Count > 1 Then
                For Each cc As PolyCellStructure In P.Pcb.Pg.Columns
                    If Appli.App.GetConfigElement("polymorphe/" & P.Pcb.Pg.Id & "/columnwidth/" & cc.FieldNameWithoutAccodance, "") = "" Then
                        cc.Width = AdjustCol(P.Pcb.Pg, cc, 0)
                    End If
                Next
            ElseIf P.Pcb.Pg.Columns.Count = 1 Then
                P.Pcb.Pg.Columns.Item(0).Width = P.Pcb.Width
            End If
            P.Pcb.Pg_ColumnHeaderResize()
            ' Keeps the combo at least 40 pixels wide, or the cell width if that is larger.
            If P.Pcb.Width <= 40 Then P.Pcb.Width = CInt(If(P.CurrentCell.Width < 40, 40, P.CurrentCell.Width))
            P.Pcb.Show(P.ParentForm)
            If P.Pcb.Pg.Columns.Count = 1 Then P.Pcb.Pg.Columns.Item(0).Width = P.Pcb.Width
        End If
        Try
            If Not P.Pcb.Pg.CurrentDt Is Nothing Then
                ' Client-side filtering runs only when the typed text was not put into the SQL.
                ' Without search fields, or with one column, the first column is filtered;
                ' otherwise ApplyFilter searches the listed fields.
                If Not Params And P.Pcb.Pg.CurrentDt.Columns.Count > 0 Then
                    If Not NoFilter Then
                        If (P.Pcb.SearchFields = "" Or P.Pcb.Pg.Columns.Count = 1) Then
                            SetFilter(P.Pcb.Pg, GetStringFilter(If(P.Create, NewValue.ToString.Replace("{", ""), NewValue), P.Pcb.Pg.CurrentDt.Columns.Item(0).ColumnName, P.Pcb.Pg.CurrentDt.Columns.Item(0).DataType))
                        Else
                            P.Pcb.Pg.ApplyFilter(NewValue, P.Pcb.SearchFields)
                        End If
                    Else
                        ' With NoFilter, the list is not narrowed. It moves to the matching row,
                        ' and the jump skips SelectedRow(0) so that this position is kept.
                        P.Pcb.Pg.SearchRowue(P.Pcb.Pg.CurrentDt.Columns(0).ColumnName, NewValue.Replace("%", ""))
                        GoTo FocusTxt
                    End If
                End If
            End If
        Catch
            ' If filtering throws, the first row is selected when the list has any rows.
            If P.Pcb.Pg.CurrentDt.Rows.Count > 0 Then P.Pcb.Pg.SelectedRow(0)
        End Try
        P.Pcb.Pg.SelectedRow(0)
FocusTxt:
        ' Focus returns to the TextBox so typing can continue while the list stays open.
        P.Txt.Focus()
    End Sub


	''' <summary>
	''' Returns "LIST:" followed by the column names of the query in Pols.Txt_SQL, joined by ";".
	''' Columns ID and NAME give "LIST:ID;NAME". The result is "" when no table or no columns come
	''' back.
	''' </summary>
	Private Function GetListFieldInCreateMode() As String

		Dim ret As String = "LIST:"
		Dim dt As DataTable = General.Pold.GetDataQuery(Pols.Txt_SQL.Text, "", False, True, False, Nothing, 30000, False, False)
		If dt Is Nothing Then Return ""
		For Each dc As DataColumn In dt.Columns
			ret = ret + dc.ColumnName + ";"
		Next
		If ret = "LIST:" Then Return ""
		Return ret.Substring(0, ret.Length - 1)
	End Function

    Public Sub Pcb_ValueValidate(ByVal P As PolyGrid, ByVal Result As String)
        If P.Create Then
            ' Create mode wraps the choice in braces, matching the "{" prefix that opens the list.
            P.Txt.Text = "{" & Result & "}"
            Txt_Validating(P.Txt, New CancelEventArgs)
            Exit Sub
        End If
		If P.Pcb.List Is Nothing Then Exit Sub
		Dim fieldresult As String = P.Pcb.List.GetAttribute("fieldresult")
		' When fieldresult is not a column of the list, the first column is used.
		If Not P.Pcb.Pg.CurrentDt.Columns.Contains(fieldresult) Then fieldresult = P.Pcb.Pg.CurrentDt.Columns.Item(0).ColumnName
		' A list-only list with no current row keeps the editor open. Line breaks from Enter are
		' removed and the caret goes to the end.
		If P.Pcb.List.GetAttribute("listonly").ToLower = "true" Then
			If P.Pcb.Pg.CurrentDr Is Nothing Then
				PolyMessage(Appli.App.Traduction("Vous devez sélectionner une valeur de la liste"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
				P.Txt.Text = P.Txt.Text.Replace(vbLf, "").Replace(vbCr, "")
				P.Txt.SelectionStart = P.Txt.Text.Length
				P.Txt.Focus()
				Exit Sub
			End If

		End If
		Dim map As String = P.Pcb.List.GetAttribute("map")
		' For a multiple selection with a map, each selected row becomes a new row that is saved
		' at once. Map entries "source¶target" are separated by "¦", and a column is copied only
		' when it exists on both sides. A failure reports the mapping and moves on to the next
		' selected row.
		If P.Pcb.List.GetAttribute("multiple").ToLower = "true" And map <> "" And Result.ToString.Contains("|") Then
			DestroyTxt(P)
			For Each drSelected As DataRow In P.Pcb.Pg.SelectedRows
				Try
					Dim ndr As DataRow = GetNewDatarow(P, Nothing)
					ndr.Item(P.CurrentCell.FieldNameWithoutAccodance) = drSelected(fieldresult)
					For Each mapping As String In map.Split("¦")
						Dim mp() As String = mapping.Split("¶")
						If mp.Length >= 2 AndAlso (ndr.Table.Columns.Contains(mp(1)) And drSelected.Table.Columns.Contains(mp(0))) Then
							ndr.Item(mp(1)) = drSelected.Item(mp(0))
						End If
					Next
					P.CurrentDt.Rows.Add(ndr)
					General.Pold.SaveDataRow(ndr, True, "")
				Catch ex As Exception
					PolyMessage(Appli.App.Traduction("Votre Mappage entre la liste déroulante et votre polymorphe n'est pas correct.") & vbCrLf + ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
				End Try
			Next
			P.Pol.RefreshDatas()
            If P.Pol.ParentPolymorphe IsNot Nothing Then P.Pol.ParentPolymorphe.RefreshCurrentData(P.Pol)
        Else
            If P.Txt IsNot Nothing Then
                ' The typed text is kept when the chosen row's result is empty and listonly is
                ' exactly "false"; otherwise the result replaces it.
                If Not (Isnull(P.Pcb.Pg.CurrentDr.Item(fieldresult).ToString, "") = "" And P.Pcb.List.GetAttribute("listonly").ToLower = "false") Then P.Txt.Text = Result
                Txt_Validating(P.Txt, New CancelEventArgs)
            Else
                ValueValidate(P, Result)
            End If
            GotoCell(P, 0, 0, False)
        End If
    End Sub

    ''' <summary>
    ''' Escape closes the editor of Pols.CurrentPolyGrid, not one found through the sender.
    ''' </summary>
    Private Sub Pcb_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Escape
                DestroyTxt(Pols.CurrentPolyGrid)
        End Select
    End Sub

    Private Sub Txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim Txt As TextBox = sender
        ' The length counter is shown only for plain text, with no list in Tag and a MaxLength
        ' under Int16.MaxValue. MaxLength 50 with 12 characters shows 12 used and 38 remaining.
        If Txt.Tag Is Nothing Then
            If Txt.MaxLength < Int16.MaxValue Then
                PolyStatusInfos("Longueur de votre texte : " &
                                Txt.Text.Length.ToString &
                                " car., reste : " &
                                (Txt.MaxLength - Txt.Text.Length).ToString &
                                "car.", Nothing)
            End If
        End If
    End Sub

    Private Sub Txt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' P.SendKey below passes the key to the grid, and this flag stops that key from being
        ' handled here again.
        If Txt_KeyDownIsExecute Then Return
        Dim P As PolyGrid = sender.Parent, IsVisiblePcb As Boolean
        If Not P.Pcb Is Nothing Then IsVisiblePcb = P.Pcb.Visible
        If IsVisiblePcb Then
            Select Case e.KeyCode
                Case Keys.Down
                    P.Pcb.Pg.NextRecord()
                Case Keys.Up
                    P.Pcb.Pg.PreviousRecord()
                Case Keys.PageDown
                    P.Pcb.Pg.NextPageRecord()
                Case Keys.PageUp
                    P.Pcb.Pg.PreviousPageRecord()
                Case Keys.Escape
                    DestroyTxt(P)
                ' When the list has rows and Ctrl is not held, the highlighted row is validated
                ' and the editor closes. Otherwise the typed text is validated. Both paths then
                ' call GotoCell with 0, 1.
                Case Keys.Tab, Keys.Enter
                    e.SuppressKeyPress = True
                    If P.Pcb.Pg.Bs.Count > 0 And Not e.Control Then
                        P.Pcb.Valid()
                        DestroyTxt(P)
                    Else
                        Txt_Validating(P.Txt, Nothing)
                    End If
                    GotoCell(P, 0, 1, False)
                Case Keys.F5
                    P.TSRefresh_Click(Nothing, Nothing)
            End Select
        Else
            ' Other keys fall to the end of the method and are left for the TextBox to handle.
            Select Case e.KeyCode
                Case Keys.Tab, Keys.Enter
                    GoTo LBE
                Case Keys.Escape
                    GoTo LEscape
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                    GoTo LBE
                Case Else
                    GoTo leenabaj
            End Select
LBE:
            ' The key stays inside the text when Shift is held, when Left or Right acts on a
            ' selection, or when the caret can still move. In "abc" with the caret in the middle,
            ' Right moves the caret, but at the end it leaves the cell.
            If My.Computer.Keyboard.ShiftKeyDown OrElse
                    ((e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right) And P.Txt.SelectionLength > 0) OrElse
                    e.KeyCode = Keys.Right And P.Txt.SelectionStart < P.Txt.TextLength Then
                GoTo leenabaj
            ElseIf e.KeyCode = Keys.Left And P.Txt.SelectionStart > 0 Then
                GoTo leenabaj
            Else
                e.SuppressKeyPress = True
                ' Header rows (Row < 0) outside create mode are dropped without validation.
                If P.CurrentCell.Row < 0 And Not P.Create Then
                    DestroyTxt(P)
                Else
                    Txt_Validating(P.Txt, New CancelEventArgs(False))
                End If
                Txt_KeyDownIsExecute = True
                P.SendKey(e)
                Txt_KeyDownIsExecute = False
                P.Focus()
                P.Refresh()
            End If
            Exit Sub
LEscape:
            ' LastEscape records that Escape came from the cell editor.
            P.LastEscape = "Txt"
            DestroyTxt(P)
        End If
leenabaj:

    End Sub

End Module
