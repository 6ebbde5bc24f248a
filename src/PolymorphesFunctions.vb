' Handles the menu actions, floating submenu windows, identifier editing and grid context menus of
' the Polymorphes user control. Submenus are borderless forms kept in FSMnu, and a form's position
' in that list equals its nesting depth. PMnu_SubMenu creates a form, HideSubMenu disposes forms
' from a given depth upward, and PositionFSMnu places a form from the coordinates and direction
' stored in its Tag. When a polymorphe ID is edited, ValueValidate proposes a free ID and default
' SQL, Validating rejects IDs already in use, and Validated renames the ID in both tables, in the
' XML references and in the .xsd file names before reloading.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports Microsoft.Data.SqlClient
Imports SQPZFunctions
Imports SQPZFunctions.General

Partial Class Polymorphes
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Parses the row's PARAMETERS text into the mail parameter table, using ¦ and ¶ as separators,
    ''' and uses only its first row. The same array first receives the DOC files and then the ATTACH
    ''' files before it reaches ActionSendMail. If no row results, nothing is sent.
    ''' </summary>
    Private Sub ActionMail(Dr As DataRow)
        Dim Dt = Appli.TablesDefinition.GetMailParams
        LoadDatatableWithStringValue(Dt, Isnull(Dr("PARAMETERS"), ""), "¦", "¶")
        If Dt.Rows.Count <> 0 Then
            Dim myFiles(0) As String
            GetFilesAssociatesDocs(Pols.CurrentPol, myFiles, Dt.Rows(0), "DOC")
            GetFilesAssociatesDocs(Pols.CurrentPol, myFiles, Dt.Rows(0), "ATTACH")
            ActionSendMail(Dt.Rows(0), myFiles)
        End If
    End Sub

    ''' <summary>
    ''' A null or empty PARAMETERS does nothing. Otherwise the text is resolved against the current
    ''' polymorphe and row, and the link is opened only if that resolution returns a non-empty
    ''' string.
    ''' </summary>
    Private Sub ActionFollowHyperlink(Dr As DataRow)

        If Isnull(Dr("PARAMETERS"), "") <> "" Then

            Dim Hl As String = Dr("PARAMETERS")
            Hl = ReplaceAccodanceAndExecuteSQL(CurrentPol, CurrentDatarow, Hl, True, True, Nothing, Nothing, False, True)
            If Hl <> "" Then FollowHyperLink(Hl)
        End If

    End Sub

    ''' <summary>
    ''' The nesting depth comes from the caller. A menu raised by Pnl_Menu or Pnl_CPmnu is at depth
    ''' 0, and a menu raised from any other parent is one deeper than the first element of the
    ''' parent's Tag. For example, opening from a depth-1 submenu gives depth 2.
    ''' </summary>
    Friend Sub PMnu_SubMenu(ParentControl As Control, Id As String, Menu As XmlElement, x As Integer, y As Integer, ViewDirection As PolyMenu.Direction, MenuOrigin As String, ISShortcut As Boolean) Handles CPMnu.SubMenu, PMnu.SubMenu
        _SubMenu = True
        Dim SbMenuIndex As Integer = 0
        If ParentControl IsNot Pnl_Menu And ParentControl IsNot Pnl_CPmnu Then
            If ParentControl.Tag IsNot Nothing Then
                SbMenuIndex = ParentControl.Tag(0) + 1
            End If
        End If
        ' Closes any forms already open at this depth or deeper, so the new form is added at the
        ' index matching its depth.
        If SbMenuIndex <= FSMnu.Count - 1 Then HideSubMenu(SbMenuIndex)
        Dim F As Form
        ' The Tag array holds depth, x, y and direction in that order. Pmnu_New_Del_Action reads
        ' these values back by index, so the order must not change.
        Dim NewForm = New Form With {
            .Tag = {SbMenuIndex, x, y, ViewDirection},
            .StartPosition = FormStartPosition.Manual,
            .ShowInTaskbar = False,
            .FormBorderStyle = FormBorderStyle.None
        }
        F = NewForm
        FSMnu.Add(F)

        ' A horizontal submenu uses the top menu's height as its item size, and a vertical one
        ' uses the side menu's width.
        Dim S = New PolyMenu With {
            .Dock = DockStyle.Fill,
            .ViewDirection = ViewDirection,
            .WidthMenu = If(ViewDirection = PolyMenu.Direction.Horizontal, PMnuHeigt, CPMnuWidth),
            .Name = MenuOrigin,
            .SubMenuIsShortCut = ISShortcut
        }

        F.Controls.Add(S)

        S.LoadData(Id, Menu, True, False)
        ' The nested menu is wired to the same handlers, so its own submenus come back through
        ' this method at the next depth. HideSubMenu removes exactly these four handlers.
        AddHandler S.Action, AddressOf Me.Action
        AddHandler S.SubMenu, AddressOf PMnu_SubMenu
        AddHandler S.NewAction, AddressOf Pmnu_New_Del_Action
        AddHandler S.DeleteAction, AddressOf Pmnu_New_Del_Action
        F.Visible = False
        F.Show(Me)
        ' Positioning runs after LoadData, because the form's length depends on the menu's item
        ' count.
        PositionFSMnu(F, S, x, y, ViewDirection)

    End Sub

    Private Sub PMnu_HideSubMenu() Handles CPMnu.HideSubMenu, PMnu.HideSubMenu
        HideSubMenu()
    End Sub

    ''' <summary>
    ''' Disposes every form from the last index down to x. Walking backwards keeps RemoveAt from
    ''' shifting the indexes still to be visited. The result is True if at least one index was
    ''' visited and False otherwise. An exception on one form is swallowed and the loop continues.
    ''' </summary>
    Public Function HideSubMenu(Optional x As Integer = 0) As Boolean
        For f = FSMnu.Count - 1 To x Step -1
            HideSubMenu = True
            Try
                Dim S = CType(FSMnu(f).Controls(0), PolyMenu)
                RemoveHandler S.Action, AddressOf Action
                RemoveHandler S.SubMenu, AddressOf PMnu_SubMenu
                RemoveHandler S.NewAction, AddressOf Pmnu_New_Del_Action
                RemoveHandler S.DeleteAction, AddressOf Pmnu_New_Del_Action
                S.Dispose()
                FSMnu(f).Dispose()
                FSMnu.RemoveAt(f)
            Catch
            End Try
        Next

    End Function

    ''' <summary>
    ''' An x or y of -1 means that the menu's own position is used. A horizontal menu is centred
    ''' along its width and a vertical one along its height.
    ''' </summary>
    Public Sub PositionFSMnu(F As Form, S As PolyMenu, x As Integer, y As Integer, ViewDirection As PolyMenu.Direction)
        If x = -1 Then
            x = CInt(If(ViewDirection = PolyMenu.Direction.Horizontal, S.Left + S.Width / 2, S.Left))
        End If
        If y = -1 Then
            y = CInt(If(ViewDirection = PolyMenu.Direction.Vertical, S.Top + S.Height / 2, S.Top))
        End If

        ' ScrO is the control's client origin in screen coordinates. ScrW is the screen size
        ' translated by that same offset, and both serve as the bounds checked below.
        Dim ScrW As New Point(My.Computer.Screen.Bounds.Width, My.Computer.Screen.Bounds.Height)
        ScrW = PointToScreen(ScrW)
        Dim ScrO As New Point(0, 0)
        ScrO = PointToScreen(ScrO)
        ' The menu's length is the item count times the item size, and a menu with no items gets
        ' three item sizes. Example: 5 items of 60 give 300.
        Dim Width = S.MenuCount * If(ViewDirection = PolyMenu.Direction.Horizontal, PMnuHeigt, CPMnuWidth)
        If Width = 0 Then Width = S.WidthMenu * 3

        Dim Height As Integer

        If ViewDirection = PolyMenu.Direction.Horizontal Then
            ' A negative origin means the control lies left of the primary screen's origin. The
            ' menu is then limited to that distance minus a 10-pixel margin.
            If ScrO.X < 0 Then
                If Width > Math.Abs(ScrO.X) Then
                    Width = Math.Abs(ScrO.X) - 10
                    x = ScrO.X + 10
                Else
                    x = CInt(x - Width / 2)
                    If x < ScrO.X Then x = ScrO.X + 10

                End If
            Else
                If Width > ScrW.X - 10 Then
                    Width = ScrW.X - 10
                    x = 10
                Else
                    ' The menu is centred on x and then clamped. Example: x=500 and Width=300 give
                    ' 350. If ScrW.X were 600, then 350+300 overflows by 50, and x moves left by
                    ' 60 (the overflow plus a margin of 10) to 290.
                    x = CInt(x - Width / 2)
                    If x < ScrO.X + 10 Then x = ScrO.X + 10

                    If x + Width > ScrW.X Then x = x - (x + Width - ScrW.X + 10)
                End If

            End If
            Height = S.WidthMenu
        Else
            ' The vertical case mirrors the horizontal one, using y and the computed length as
            ' Height.
            If ScrO.Y < 0 Then
                If Width > Math.Abs(ScrO.Y) Then
                    Height = Math.Abs(ScrO.Y) - 10
                    y = ScrO.Y + 10
                Else
                    Height = Width
                    y = CInt(y - Width / 2)
                    If y < ScrO.Y Then y = ScrO.Y + 10
                End If
            Else
                If Width > ScrW.Y - 10 Then
                    Height = ScrW.Y - 10
                    y = 10
                Else
                    Height = Width
                    y = CInt(y - Width / 2)
                    If y < 10 Then y = 10

                    If y + Height > ScrW.Y Then y = y - (y + Height - ScrW.Y + 10)
                End If
            End If
            Width = S.WidthMenu
        End If

        ' The cross dimension is taken from the main menus, CPMnu.Width for vertical and
        ' PMnu.Height for horizontal. The computed value is used only along the menu's axis.
        F.SetBounds(x, y, If(ViewDirection = PolyMenu.Direction.Vertical, CPMnu.Width, Width), If(ViewDirection = PolyMenu.Direction.Horizontal, PMnu.Height, Height))
    End Sub

    ''' <summary>
    ''' Repositions a submenu form after an item is added or removed, because its length depends on
    ''' the item count. It uses the x, y and direction stored in the form's Tag by PMnu_SubMenu.
    ''' </summary>
    Private Sub Pmnu_New_Del_Action(ByVal P As PolyMenu)
        PositionFSMnu(CType(P.Parent, Form), P, CInt(P.Parent.Tag(1)), CInt(P.Parent.Tag(2)), CType(CInt(P.Parent.Tag(3)), PolyMenu.Direction))
    End Sub

    ''' <summary>
    ''' Resizing the top menu also resizes its dependent controls. Example: Wh=90 gives FLP 60,
    ''' buttons 58 and the search box at 60. Each size is saved under a key that includes the
    ''' machine name, so each computer keeps its own.
    ''' </summary>
    Private Sub PMnu_RedimMenu(sender As PolyMenu, ByVal Wh As Short) Handles CPMnu.RedimMenu, PMnu.RedimMenu
        If sender Is PMnu Then

            PMnuHeigt = Wh
            Pnl_Menu.Height = Wh
            FLP.Height = Wh - 30
            BtnAction.Height = FLP.Height - 2
            BtnYouTube.Height = BtnAction.Height
            TxtSearch.Top = FLP.Height
            LblSearch.Top = FLP.Height
            Appli.App.SetConfigElement("PMnuHeight_" & My.Computer.Name, Wh.ToString)
        Else
            CPMnuWidth = Wh
            Pnl_CPmnu.Width = Wh
            Appli.App.SetConfigElement("CPMnuHeight_" & My.Computer.Name, Wh.ToString)

        End If
    End Sub

    ''' <summary>
    ''' When a non-empty table name is chosen and no ID is typed yet, the next free ID is derived
    ''' from that name, and a default query is built if none exists.
    ''' </summary>
    Private Sub Pg_TableMain_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg_TableMain.ValueValidate
        If Not IsDBNull(NewValue) AndAlso NewValue <> "" Then
            If Txt_Id.Text = "" Then
                ' The query returns the name itself or a name followed by one character and
                ' numeric text. SUBSTRING starts at length+2, so for "CLIENT" it checks characters
                ' 8 to 10. Ordering by length and then ID descending picks the longest and highest
                ' match.
                Dim c As String = Pold.GetDataScalar("Select (SELECT TOP 1 ID FROM POLYMORPHE3 WHERE ID = @p0 OR (ID LIKE @p1 AND ISNUMERIC(SUBSTRING(ID," + (NewValue.Length + 2).ToString + ",3)) = 1) ORDER BY LEN(ID) DESC, ID DESC)", False, False, 30000, {NewValue, NewValue & "%"})
                If c <> "" Then
                    ' If only the bare name exists, the suffix starts at 1. Otherwise the
                    ' digits after "name_" are incremented. For example, with "CLIENT" and
                    ' "CLIENT_2" stored, the query gives "CLIENT_2" and the new ID becomes
                    ' "CLIENT_3".
                    Dim lst = If(c = NewValue, 1, CInt(c.Substring(NewValue.Length + 1)) + 1)
                    Txt_Id.Text = NewValue + "_" + lst.ToString
                Else
                    Txt_Id.Text = NewValue
                End If

            End If
            If Txt_SQL.Text = "" Then
                ' The first letter of the table serves as alias. Example: "CLIENT" gives "SELECT
                ' C.* FROM CLIENT C".
                Txt_SQL.Text = "SELECT " + NewValue.Substring(0, 1) + ".* " + vbCrLf + "FROM " + NewValue + " " + NewValue.Substring(0, 1)

            End If
        End If
        ' Runs whether or not a value was given, so CurrentPol is always refreshed from the editor
        ' fields.
        Txt_SQL_Validated(Txt_SQL, Nothing)
    End Sub

    ''' <summary>
    ''' Runs only when an already loaded polymorphe gets a different ID. It updates both tables,
    ''' then every XML reference to the old ID, then the .xsd files, and finally reloads.
    ''' </summary>
    Private Sub Txt_Id_Validated(sender As Object, e As EventArgs) Handles Txt_Id.Validated
        If CurrentPol.Id <> "" And CurrentPol.Id <> Txt_Id.Text Then
            Pold.ExecuteQuery("UPDATE POLYMORPHE3 SET ID = '" & Txt_Id.Text.Replace("'", "''") & "' WHERE ID = '" & CurrentPol.Id.Replace("'", "''") & "'", False, 0)
            Pold.ExecuteQuery("UPDATE POLYMENU3 SET ID = '" & Txt_Id.Text.Replace("'", "''") & "' WHERE ID = '" & CurrentPol.Id.Replace("'", "''") & "'", False, 0)
            ' In each menu XML, actions of type "polymorphe" or "polymorphe secondaire"
            ' (case-insensitive) name their target in the first ¶-separated segment of PARAMETERS.
            ' A match is replaced and the rest is kept. Example: "CLIENT¶X" becomes "CUSTOMER¶X".
            ' Only changed rows are saved.
            Dim Dt = Pold.GetDataQuery("SELECT * FROM POLYMENU3 WHERE XML IS NOT NULL", "POLYMENU3", False, False, False, Nothing, 30000, False, False)
            For Each Dr As DataRow In Dt.Rows
                Dim Xml = GetXmlElementFromString(Dr("XML"))
                Dim Modif As Boolean = False
                For Each Xml2 As XmlElement In Xml.SelectNodes("actions/actionlist/DocumentElement/actionlist")
                    If Xml2.SelectSingleNode("ACTION") IsNot Nothing _
                        AndAlso (Xml2.SelectSingleNode("ACTION").InnerXml.ToLower = "polymorphe" Or Xml2.SelectSingleNode("ACTION").InnerXml.ToLower = "polymorphe secondaire") _
                            AndAlso Xml2.SelectSingleNode("PARAMETERS") IsNot Nothing Then
                        Dim Pars = Xml2.SelectSingleNode("PARAMETERS").InnerXml
                        If Pars.Split("¶")(0).ToUpper = CurrentPol.Id.ToUpper Then
                            Pars = Txt_Id.Text & Pars.Substring(CurrentPol.Id.Length)
                            Xml2.SelectSingleNode("PARAMETERS").InnerXml = Pars
                            Modif = True
                        End If
                    End If
                Next
                If Modif Then
                    Dr("XML") = Xml.OuterXml
                    Pold.SaveDataRow(Dr, False, "")
                End If
            Next
            ' Applies the same replacement to actions nested under each child of head/attachpol in
            ' every polymorphe's XML.
            Dim Dt2 = Pold.GetDataQuery("SELECT * FROM POLYMORPHE3 WHERE XML IS NOT NULL", "POLYMORPHE3", False, False, False, Nothing, 30000, False, False)
            For Each Dr As DataRow In Dt2.Rows
                Dim Xml = GetXmlElementFromString(Dr("XML"))
                Dim Modif As Boolean = False
                For Each Xm As XmlElement In Xml.SelectNodes("head/attachpol")
                    For Each Xml2 As XmlElement In Xm.ChildNodes
                        For Each Xml3 As XmlElement In Xml2.SelectNodes("Action/actionlist/DocumentElement/actionlist")
                            If Xml3.SelectSingleNode("ACTION") IsNot Nothing _
                                AndAlso (Xml3.SelectSingleNode("ACTION").InnerXml.ToLower = "polymorphe" Or Xml3.SelectSingleNode("ACTION").InnerXml.ToLower = "polymorphe secondaire") _
                                    AndAlso Xml3.SelectSingleNode("PARAMETERS") IsNot Nothing Then
                                Dim Pars = Xml3.SelectSingleNode("PARAMETERS").InnerXml
                                If Pars.Split("¶")(0).ToUpper = CurrentPol.Id.ToUpper Then
                                    Pars = Txt_Id.Text & Pars.Substring(CurrentPol.Id.Length)
                                    Xml3.SelectSingleNode("PARAMETERS").InnerXml = Pars
                                    Modif = True
                                End If
                            End If
                        Next
                    Next
                Next
                If Modif Then
                    Dr("XML") = Xml.OuterXml
                    Pold.SaveDataRow(Dr, False, "")
                End If
            Next
            ' The IDs are copied into locals because the background task can still run after
            ' CurrentPol.Id changes below.
            Dim OldId As String = CurrentPol.Id
            Dim NewId As String = Txt_Id.Text
            Task.Run(
             Sub()
                 Try
                     ' Renames every .xsd file whose path contains the old ID, replacing every
                     ' case-sensitive occurrence and overwriting any existing target. The first
                     ' error ends the loop silently.
                     For Each F As String In Directory.GetFiles(Path.Combine(UserRegistryKey, "Polymorphes"), "*.xsd")
                         Dim NewF As String = F.Replace(OldId, NewId)
                         If NewF = F Then Continue For
                         If File.Exists(NewF) Then File.Delete(NewF)
                         File.Move(F, NewF)
                     Next
                 Catch ex As Exception
                 End Try
             End Sub
            )

            ' The new ID is set before reloading, so the menu and configuration load under it.
            CurrentPol.Id = Txt_Id.Text

            LoadMenuAndConfig()
            CPMnu.LoadData(CurrentPol.Id, Nothing, True, True)

        End If
    End Sub

    Public Function PolymorpheIsUsed(ID As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Copies the old element's content into a new element named after the lowercased ID and swaps
    ''' it in at the same place. Only InnerXml is copied, so attributes of the old element are not
    ''' carried over.
    ''' </summary>
    Private Sub ReplaceConfigNode(Xml As XmlElement, OldElt As XmlElement)
        Dim NewElt = Xml.OwnerDocument.CreateElement(Txt_Id.Text.ToLower)
        NewElt.InnerXml = OldElt.InnerXml
        OldElt.ParentNode.ReplaceChild(NewElt, OldElt)
    End Sub

    ''' <summary>
    ''' Setting Cancel keeps the focus in Txt_Id, and it is set only when another record already has
    ''' exactly the typed ID.
    ''' </summary>
    Private Sub Txt_Id_Validating(sender As Object, e As CancelEventArgs) Handles Txt_Id.Validating
        If Txt_Id.Text <> CurrentPol.Id AndAlso Pold.GetDataScalar("SELECT ID FROM POLYMORPHE3 WHERE ID = '" & Txt_Id.Text.Replace("'", "''") & "'", False, False, 30000) = Txt_Id.Text Then
            'id déjà utilisé
            PolyMessage(Appli.App.Traduction("Ce nom a déjà été attribué à un polymorphe, vous devez le modifier."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the query, main table and ID from the editor into CurrentPol and reloads its data.
    ''' The table name for CurrentDt is the first column of the grid's current row.
    ''' </summary>
    Private Sub Txt_SQL_Validated(sender As Object, e As EventArgs) Handles Txt_SQL.Validated
        CurrentPol.SQL = Txt_SQL.Text
        CurrentPol.TableMain = Isnull(Pg_TableMain.SelectedValue, "")
        CurrentPol.CurrentDt = Pold.GetDataQuery(Pols.Txt_SQL.Text, Isnull(Pols.Pg_TableMain.CurrentDr(0), ""), False, True, False, Nothing, 30000, False, False)
        CurrentPol.Id = Txt_Id.Text
        CurrentPol.ModifyCreate = True
        LoadList()
        CurrentPol.LoadData(CurrentPol.Where, False, Nothing)

    End Sub

    Private Sub Label3_Click_1(sender As Object, e As EventArgs) Handles Label3.Click
        ' The edited query is then validated again, so the data reloads at once.
        Txt_SQL.Text = EditQuery(Txt_SQL.Text, "Requête de base du polymorphe " & CurrentPol.Id, True, False, Nothing, Nothing)
        Txt_SQL_Validated(Txt_SQL, Nothing)
    End Sub

    ''' <summary>
    ''' The dialog is filled from CurrentPol and its values are copied back only on OK. The primary
    ''' key is kept only when there is no main table and is cleared otherwise.
    ''' </summary>
    Private Sub BtnPar_Click(sender As Object, e As EventArgs) Handles BtnPar.Click
        Dim Pf As New PolymorpheParam(CurrentPol)
        Pf.Txt_Field_Search.Text = CurrentPol.SQLSearch
        Pf.Txt_PolSec.Text = CurrentPol.Libs
        Pf.Txt_GEDPath.Text = CurrentPol.GedPath
        Pf.Txt_PhotoPath.Text = CurrentPol.PhotoPath
        Pf.Txt_Ged.Text = CurrentPol.Ged
        Pf.CbPk.SelectedItem = CurrentPol.PrimaryKey
        If Pf.ShowDialog = DialogResult.OK Then
            CurrentPol.SQLSearch = Pf.Txt_Field_Search.Text
            CurrentPol.Libs = Pf.Txt_PolSec.Text
            CurrentPol.Ged = Pf.Txt_Ged.Text
            CurrentPol.GedPath = Pf.Txt_GEDPath.Text
            CurrentPol.PhotoPath = Pf.Txt_PhotoPath.Text
            CurrentPol.PrimaryKey = If(CurrentPol.TableMain = "", Pf.CbPk.SelectedItem, "")
            ' An existing head/attachpol node gets its content replaced. Otherwise the dialog's
            ' node is appended under head.
            Dim ele As XmlElement = CType(CurrentPol.Xml.DocumentElement.SelectSingleNode("head/attachpol"), XmlElement)
            If ele IsNot Nothing Then
                ele.InnerXml = Pf.AttachPol.InnerXml
            Else
                ele = CType(CurrentPol.Xml.DocumentElement.SelectSingleNode("head"), XmlElement)
                ele.AppendChild(Pf.AttachPol)
            End If


            CurrentPol.ModifyCreate = True
        End If
    End Sub

    ''' <summary>
    ''' The splitter position is saved only while the form is maximized and both panels are shown,
    ''' and not while events are suppressed.
    ''' </summary>
    Private Sub Sp_MouseUp(sender As Object, e As MouseEventArgs) Handles Sp.MouseUp
        If Pold Is Nothing OrElse CurrentPol Is Nothing OrElse _StopEvt Then Exit Sub
        If ParentForm.WindowState <> FormWindowState.Maximized OrElse Sp.Panel2Collapsed Then Exit Sub

        Appli.App.SetConfigElement("polymorphes/splitterdistance", e.X)
    End Sub

    Private Sub CmnuCreate_Opening(sender As Object, e As CancelEventArgs) Handles CmnuCreate.Opening
        ' The insert, group and dissociate items apply only in form mode. The pivot, total and
        ' row-height items apply only in grid mode.
        Cmnu_InsBottom.Visible = Not CurrentPolyGrid.IsGrid
        Cmnu_InsTop.Visible = Not CurrentPolyGrid.IsGrid
        Cmnu_Pivot.Visible = CurrentPolyGrid.IsGrid
        TSGroupField.Visible = Not CurrentPolyGrid.IsGrid
        TSDissociateField.Visible = Not CurrentPolyGrid.IsGrid
        Cmnu_TotalColumn.Visible = CurrentPolyGrid.IsGrid
        Cmnu_FixedHeightLine.Visible = CurrentPolyGrid.IsGrid
        Cmnu_MaxHeightLine.Visible = CurrentPolyGrid.IsGrid

        If CurrentCell() IsNot Nothing Then
            If CurrentCell.Pivot Is Nothing Then
                Cmnu_Pivot.Text = "Insérer une colonne Pivot"
            Else

                Cmnu_Pivot.Text = "Modifier la colonne Pivot"
            End If
            If CurrentPolyGrid.IsGrid Then
                ' A total can be set only on a numeric column. The item is checked when the
                ' column's TotalColumn is "empty".
                Cmnu_TotalColumn.Enabled = PolyGridColumnIsNumeric(CurrentPolyGrid, CurrentCell.PolyStructure)
                Cmnu_TotalColumn.Checked = CurrentCell.PolyStructure.TotalColumn.ToLower = "empty"
            End If
        End If
        If My.Computer.Clipboard.ContainsText() Then
            ' Paste is offered only when the clipboard text starts with "<partialpolygrid".
            TSCreatePaste.Enabled = My.Computer.Clipboard.GetText.StartsWith("<partialpolygrid")
        Else
            TSCreatePaste.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' One handler serves both commands. Any sender other than Cmnu_InsRight is passed as True,
    ''' which requests insertion on the left.
    ''' </summary>
    Private Sub Cmnu_InsRight_Click(sender As Object, e As EventArgs) Handles Cmnu_InsRight.Click, Cmnu_InsLeft.Click

        If CurrentPolyGrid.IsGrid Then
            If CurrentPolyGrid.CurrentCell Is Nothing Then
                GetNewColumn(CurrentPolyGrid, {""}, Nothing, False)
            Else
                GetNewColumn(CurrentPolyGrid, {""}, CurrentPolyGrid.CurrentCell.Xml, sender IsNot Cmnu_InsRight)
            End If
        Else
            If CurrentPol.Un.CurrentCell Is Nothing Then
                GetNewColumn(CurrentPolyGrid, {""}, Nothing, False)
            Else
                ' In form mode the new cell is inserted as a sibling of the current cell inside
                ' that cell's row.
                CreateNewCell(CurrentPolyGrid, CType(CurrentPolyGrid.CurrentCell.Xml.ParentNode, XmlElement), {""}, CurrentPolyGrid.CurrentCell.Xml, sender IsNot Cmnu_InsRight)
            End If

        End If
        FinalizeNewRowAndColumn(sender)

    End Sub

    Private Sub Cmnu_InsBottom_Click(sender As Object, e As EventArgs) Handles Cmnu_InsTop.Click, Cmnu_InsBottom.Click
        Dim xx As XmlElement = CurrentPolyGrid.CurrentCell?.Xml

        ' With no current cell, a row holding one empty cell is created first, and that cell
        ' serves as the reference. If that fails, nothing is inserted.
        If xx Is Nothing Then
            Try
                xx = CurrentPolyGrid.Xml.OwnerDocument.CreateElement("row")
                CurrentPolyGrid.Xml.AppendChild(xx)
                GlobalPolymorphe.CreateNewCell(CurrentPolyGrid, xx, {""}, Nothing, False)
                xx = xx.FirstChild
            Catch
                Exit Sub
            End Try

        End If
        ' The new row is placed next to the reference cell's row within that row's parent, above
        ' it when the sender is Cmnu_InsTop and below it otherwise.
        GetNewRow(CurrentPolyGrid, CType(xx.ParentNode.ParentNode, XmlElement), {""}, CType(xx.ParentNode, XmlElement), sender Is Cmnu_InsTop)
        FinalizeNewRowAndColumn(sender)

    End Sub


End Class
