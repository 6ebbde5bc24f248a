Imports System.Xml
Imports SQPZFunctions
Imports SQPZFunctions.Appli

''' <summary>
''' Menu bar of actions read from POLYMENU3.XML (root element whose "actions" children are the
''' entries): one button per visible entry, with its icon and title, laid out in ViewDirection.
''' An entry holding "subactions" opens a sub-menu, any other raises Action. For dbo the context
''' menu adds, edits (PolyAction), and deletes entries and saves the menu back.
''' </summary>
Public Class PolyMenu

    ''' <summary>
    ''' Horizontal lays the tiles left to right, each the full height of the control; Vertical lays
    ''' them top to bottom, each the full width (see Arrange).
    ''' </summary>
    Public Enum Direction
        Horizontal
        Vertical
    End Enum

    ''' <summary>
    ''' Raised from RunEntry and AutoStartAction with the entry element and this control's Name as
    ''' origin.
    ''' </summary>
    Public Event Action(Xml As XmlElement, MenuOrigin As String)
    ''' <summary>
    ''' x and y are screen coordinates computed in RunEntry, next to the clicked tile.
    ''' </summary>
    Public Event SubMenu(ParentControl As Control, Id As String, Menu As XmlElement, x As Integer, y As Integer, ViewDirection As Direction, MenuOrigin As String, IsShortCut As Boolean)
    Public Event HideSubMenu()
    ''' <summary>
    ''' Carries the new tile size after a Ctrl + wheel change.
    ''' </summary>
    Public Event RedimMenu(sender As PolyMenu, Wh As Short)
    Public Event NewAction(P As PolyMenu)
    Public Event DeleteAction(P As PolyMenu)

    ''' <summary>
    ''' POLYMENU3 key of the loaded menu; "" means no menu, and ids starting with System__ cannot be
    ''' edited.
    ''' </summary>
    Public Property Id As String = ""
    ''' <summary>
    ''' Root element of the menu document; entries are its direct "actions" children, and sub-menus
    ''' are "subactions" elements inside the same document.
    ''' </summary>
    Public _Xml As XmlElement
    ''' <summary>
    ''' One row per shown entry in document order; row i is shown by Buttons(i).
    ''' </summary>
    Public Property DtMenu As DataTable
    Public Property Pol As Polymorphe
    ''' <summary>
    ''' Space kept under the icon for the title: the icon side is WidthMenu minus this minus 8.
    ''' </summary>
    Public _HeightLabel As Integer = 30
    Public Property SubMenuIsShortCut As Boolean
    Private ReadOnly Buttons As New List(Of Button)
    ''' <summary>
    ''' Row of the tile that was right-clicked; a mouse down on the bar itself clears it.
    ''' </summary>
    Private ClickedRow As DataRow
    Private _ViewDirection As Direction = Direction.Horizontal
    ''' <summary>
    ''' Tile size along the layout direction: width when horizontal, height when vertical.
    ''' </summary>
    Private _WidthMenu As Short = 100

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property ViewDirection As Direction
        Get
            Return _ViewDirection
        End Get
        Set(value As Direction)
            _ViewDirection = value
            Arrange()
        End Set
    End Property

    Public Property WidthMenu As Short
        Get
            Return _WidthMenu
        End Get
        Set(value As Short)
            _WidthMenu = value
            ' Every tile is rebuilt because the icon sizes depend on this value.
            BuildButtons()
        End Set
    End Property

    Public ReadOnly Property MenuCount As Integer
        Get
            Return Buttons.Count
        End Get
    End Property

    ''' <summary>
    ''' Menu given: shows it (system menus, sub-menus). Otherwise reads POLYMENU3.XML of Id, unless
    ''' that menu is already loaded and ForceReload is False. An empty Id without Menu empties the bar.
    ''' </summary>
    Public Sub LoadData(Id As String, Menu As XmlElement, Refresh As Boolean, ForceReload As Boolean)
        Id = If(Id, "")
        If Menu IsNot Nothing Then
            _Xml = Menu
        ElseIf Id = "" Then
            _Xml = Nothing
        ElseIf ForceReload OrElse Id <> Me.Id OrElse _Xml Is Nothing Then
            Dim Dt As DataTable = General.Pold.GetDataQuery("SELECT XML FROM POLYMENU3 WHERE ID = @p0", "POLYMENU3", False, False, True, Nothing, 30000, False, False, {Id})
            ' A missing row or an empty XML column leaves _Xml Nothing and the bar empty.
            _Xml = If(Dt Is Nothing OrElse Dt.Rows.Count = 0, Nothing, General.GetXmlElementFromString(General.Isnull(Dt.Rows(0)("XML"), "")))
        End If
        ' Stored even when Menu is given, so later edits are saved under this Id.
        Me.Id = Id
        LoadDtMenu()
        If Refresh Then Me.Refresh()
    End Sub

    ''' <summary>
    ''' Rebuilds DtMenu from the loaded XML: entries hidden from the user by their "menuvisibility"
    ''' are left out, and titles get the values of the current row of Pol.
    ''' </summary>
    Public Sub LoadDtMenu()
        Dim Dt As New DataTable("polymenu")
        Dt.Columns.Add("ID")
        Dt.Columns.Add("TITLE")
        Dt.Columns.Add("ICON", GetType(Byte()))
        ' Typed Object so that the row holds the live XmlElement; RunEntry and the edit handlers
        ' work on the document node itself.
        Dt.Columns.Add("XML", GetType(Object))
        If _Xml IsNot Nothing Then
            For Each X As XmlElement In _Xml.SelectNodes("actions")
                If X.SelectSingleNode("menuvisibility") IsNot Nothing Then
                    Dim DtVis As DataTable = TablesDefinition.GetMenuVisibility
                    XmlUtilities.FillDataTableWithXml(X.SelectSingleNode("menuvisibility"), DtVis)
                    ' A True result from GetActionVisibility leaves the entry out of the bar.
                    If App.GetActionVisibility(DtVis) Then Continue For
                End If
                ' The TITLE parameter wins over the title attribute; with neither present
                ' GetAttribute gives "".
                Dim Title As String = If(X.SelectSingleNode("params/DocumentElement/actionparams/TITLE")?.InnerText, X.GetAttribute("title"))
                ' "{" marks values resolved against the current row of Pol; if resolving fails the
                ' raw title is kept.
                If Title.Contains("{") AndAlso Pol IsNot Nothing Then
                    Try
                        Title = ReplaceAccodanceAndExecuteSQL(Pol, Pol.CurrentDr, Title, False, False, Nothing, Nothing, False, False)
                    Catch
                    End Try
                End If
                Dim Icon As Byte() = Nothing
                Dim N As XmlNode = X.SelectSingleNode("params/DocumentElement/actionparams/ICON")
                ' An icon that is not valid Base64 is dropped, and the entry shows text only.
                If N IsNot Nothing AndAlso N.InnerText <> "" Then
                    Try
                        Icon = Convert.FromBase64String(N.InnerText)
                    Catch
                    End Try
                End If
                ' The ID cell is null when the entry has no ID parameter; the title is translated
                ' after substitution.
                Dt.Rows.Add(X.SelectSingleNode("params/DocumentElement/actionparams/ID")?.InnerText, App.Traduction(Title), Icon, X)
            Next
        End If
        DtMenu = Dt
        BuildButtons()
    End Sub

    Public Overrides Sub Refresh()
        ' Tiles are rebuilt only when their count no longer matches DtMenu.
        If DtMenu Is Nothing OrElse DtMenu.Rows.Count <> Buttons.Count Then BuildButtons()
        MyBase.Refresh()
    End Sub

    Private Sub BuildButtons()
        SuspendLayout()
        For Each B As Button In Buttons
            Controls.Remove(B)
            ' Each tile owns its scaled bitmap, so the bitmap is disposed with it.
            B.Image?.Dispose()
            B.Dispose()
        Next
        Buttons.Clear()
        If DtMenu IsNot Nothing Then
            ' E.g. WidthMenu 100 with _HeightLabel 30 gives 62-pixel icons; the side never falls
            ' below 8.
            Dim Side As Integer = Math.Max(WidthMenu - _HeightLabel - 8, 8)
            For Each Dr As DataRow In DtMenu.Rows
                Dim B As New Button With {
                    .Text = General.Isnull(Dr("TITLE"), ""),
                    .Tag = Dr,
                    .FlatStyle = FlatStyle.Flat,
                    .ForeColor = If(BackColor.GetBrightness < 0.5, Color.White, Color.Black),
                    .TextImageRelation = TextImageRelation.ImageAboveText,
                    .TextAlign = ContentAlignment.BottomCenter,
                    .ImageAlign = ContentAlignment.TopCenter,
                    .UseMnemonic = True
                }
                B.FlatAppearance.BorderSize = 0
                Dim Img As Image = GetImageFromBytes(If(IsDBNull(Dr("ICON")), Nothing, Dr("ICON")))
                If Img IsNot Nothing Then
                    ' Keeps the aspect ratio: a 124×62 icon with side 62 gets ratio 0.5 and
                    ' becomes 62×31, never less than 1 pixel.
                    Dim Ratio As Double = Math.Min(Side / Img.Width, Side / Img.Height)
                    B.Image = New Bitmap(Img, Math.Max(CInt(Img.Width * Ratio), 1), Math.Max(CInt(Img.Height * Ratio), 1))
                    Img.Dispose()
                End If
                AddHandler B.MouseUp, AddressOf Button_MouseUp
                AddHandler B.MouseLeave, AddressOf Button_MouseLeave
                Buttons.Add(B)
                Controls.Add(B)
            Next
        End If
        Arrange()
        ResumeLayout()
    End Sub

    Private Sub Arrange()
        For i As Integer = 0 To Buttons.Count - 1
            If ViewDirection = Direction.Horizontal Then
                ' AutoScrollPosition is negative once scrolled, which shifts every tile by the
                ' same offset.
                Buttons(i).SetBounds(AutoScrollPosition.X + i * WidthMenu, 0, WidthMenu, ClientSize.Height)
            Else
                Buttons(i).SetBounds(0, AutoScrollPosition.Y + i * WidthMenu, ClientSize.Width, WidthMenu)
            End If
        Next
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        Arrange()
    End Sub

    ''' <summary>
    ''' Leaving for one of the buttons is not leaving the menu, so MouseLeave (auto-hidden menus)
    ''' is raised only once the cursor is outside the control.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        If Not ClientRectangle.Contains(PointToClient(Cursor.Position)) Then MyBase.OnMouseLeave(e)
    End Sub

    Private Sub Button_MouseLeave(sender As Object, e As EventArgs)
        OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Cleared so that a context menu opened on the bar's background hides Modify and Delete.
        ClickedRow = Nothing
        If e.Button = MouseButtons.Left Then RaiseEvent HideSubMenu()
    End Sub

    ''' <summary>
    ''' Ctrl + wheel changes the size of the tiles, which the host keeps through RedimMenu.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        If (ModifierKeys And Keys.Control) = Keys.Control Then
            ' Steps of 10 clamped to 40..300; e.g. 295 scrolled up gives 300, and further
            ' scrolling keeps 300.
            WidthMenu = CShort(Math.Max(40, Math.Min(300, WidthMenu + Math.Sign(e.Delta) * 10)))
            RaiseEvent RedimMenu(Me, WidthMenu)
        Else
            MyBase.OnMouseWheel(e)
        End If
    End Sub

    Private Sub Button_MouseUp(sender As Object, e As MouseEventArgs)
        Dim B As Button = CType(sender, Button)
        If e.Button = MouseButtons.Right Then
            ClickedRow = B.Tag
            Cmnu.Show(B, e.Location)
        ElseIf e.Button = MouseButtons.Left AndAlso B.ClientRectangle.Contains(e.Location) Then
            RunEntry(B.Tag, False)
        End If
    End Sub

    Private Sub RunEntry(Dr As DataRow, IsShortCut As Boolean)
        Dim X As XmlElement = Dr("XML")
        Dim SubActions As XmlElement = X.SelectSingleNode("subactions")
        If SubActions Is Nothing Then
            ' An entry without subactions is an action; the control's Name tells the host which
            ' menu raised it.
            RaiseEvent Action(X, Name)
            Exit Sub
        End If
        ' Row and tile indexes match because BuildButtons creates one tile per row in order.
        Dim B As Button = Buttons(DtMenu.Rows.IndexOf(Dr))
        Dim P As Point
        If ViewDirection = Direction.Horizontal Then
            ' A horizontal bar opens the sub-menu under the middle of the tile.
            P = B.PointToScreen(New Point(B.Width \ 2, B.Height))
        Else
            P = B.PointToScreen(New Point(0, B.Height \ 2))
            ' A vertical bar on the right opens it one menu width to the left, and one on the left
            ' opens it one width to the right.
            If Not CPMnuOnLeft Then P.X -= Width Else P.X += Width
        End If
        RaiseEvent SubMenu(Parent, Id, SubActions, P.X, P.Y, ViewDirection, Name, IsShortCut)
    End Sub

    ''' <summary>
    ''' Alt + Key: the entry whose title marks Key with "&amp;" (e.g. "&amp;Factures" for F) is run.
    ''' </summary>
    Public Function ShortCut(Key As String) As Boolean
        If DtMenu Is Nothing OrElse Key = "" Then Return False
        ' Digit keys arrive as "D0".."D9" and are reduced to the digit, so "D1" matches "&1 …".
        If Key.Length = 2 AndAlso Key.StartsWith("D") AndAlso Char.IsDigit(Key(1)) Then Key = Key.Substring(1)
        For Each Dr As DataRow In DtMenu.Rows
            Dim Title As String = General.Isnull(Dr("TITLE"), "")
            Dim i As Integer = Title.IndexOf("&")
            ' Only the first "&" counts, compared case-insensitively; an "&" at the end of the
            ' title matches nothing.
            If i >= 0 AndAlso i < Title.Length - 1 AndAlso String.Compare(Title.Substring(i + 1, 1), Key, True) = 0 Then
                RunEntry(Dr, True)
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetShortCutElement(IdAction As String) As XmlElement
        If _Xml Is Nothing Then Return Nothing
        ' descendant:: also searches sub-menus; the first entry whose ID matches, ignoring case,
        ' is returned.
        For Each X As XmlElement In _Xml.SelectNodes("descendant::actions")
            If String.Compare(X.SelectSingleNode("params/DocumentElement/actionparams/ID")?.InnerText, IdAction, True) = 0 Then Return X
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the actions whose "autostart" table selects the user (same rule as the visibility).
    ''' </summary>
    Public Sub AutoStartAction(MenuXml As XmlElement)
        If MenuXml Is Nothing Then Exit Sub
        For Each X As XmlElement In MenuXml.SelectNodes("descendant::actions")
            If X.SelectSingleNode("autostart") Is Nothing Then Continue For
            Dim Dt As DataTable = TablesDefinition.GetMenuVisibility
            XmlUtilities.FillDataTableWithXml(X.SelectSingleNode("autostart"), Dt)
            ' Here a True result runs the action instead of hiding it.
            If App.GetActionVisibility(Dt) Then RaiseEvent Action(X, Name)
        Next
    End Sub

    Public Sub LoadTraduction()
        GlobalFunctions.Traduction_ContextMenuStrip(Cmnu)
    End Sub

    Public Sub PositioningMenuLeftRight()
        If Parent IsNot Nothing Then Parent.Dock = If(CPMnuOnLeft, DockStyle.Left, DockStyle.Right)
    End Sub

    Private ReadOnly Property DesignMode_ As Boolean
        Get
            ' Editing is offered only to dbo, on a menu stored under an Id, and never on System__
            ' menus.
            Return General.Pold IsNot Nothing AndAlso General.Pold.Username = "dbo" AndAlso Id <> "" AndAlso Not Id.StartsWith("System__")
        End Get
    End Property

    Private Sub Cmnu_Opening(sender As Object, e As ComponentModel.CancelEventArgs) Handles Cmnu.Opening
        ' Auto-hide and side options appear only when the menu sits in a container rather than
        ' directly on a form.
        TSAutoHidden.Visible = Parent IsNot Nothing AndAlso Not TypeOf Parent Is Form
        TSMenuOnLeft.Visible = TSAutoHidden.Visible AndAlso ViewDirection = Direction.Vertical
        TSSeparator.Visible = DesignMode_
        TSNewAction.Visible = DesignMode_
        TSModifyAction.Visible = DesignMode_ AndAlso ClickedRow IsNot Nothing
        ' An entry that already holds subactions cannot get a second one.
        TSNewSubMenu.Visible = TSModifyAction.Visible AndAlso CType(ClickedRow("XML"), XmlElement).SelectSingleNode("subactions") Is Nothing
        TSDeleteAction.Visible = TSModifyAction.Visible
    End Sub

    Private Sub TSAutoHidden_Click(sender As Object, e As EventArgs) Handles TSAutoHidden.Click
        If Pols Is Nothing Then Exit Sub
        ' The main bar and any other bar keep separate auto-hide settings.
        If Me Is Pols.PMnu Then
            AutoHiddenMenu = TSAutoHidden.Checked
            App.SetConfigElement("AutoHiddenMenu", AutoHiddenMenu)
            Pols.VisibleHiddenMenu()
        Else
            AutoHiddenCMenu = TSAutoHidden.Checked
            App.SetConfigElement("AutoHiddenCMenu", AutoHiddenCMenu)
            Pols.VisibleHiddenCMenu()
        End If
    End Sub

    Private Sub TSMenuOnLeft_Click(sender As Object, e As EventArgs) Handles TSMenuOnLeft.Click
        CPMnuOnLeft = Not CPMnuOnLeft
        PositioningMenuLeftRight()
        App.SetConfigElement("CPMnuOnLeft", CPMnuOnLeft)
    End Sub

    Private Sub TSNewAction_Click(sender As Object, e As EventArgs) Handles TSNewAction.Click
        ' With no menu loaded, a new document with an empty polymenus root is started.
        If _Xml Is Nothing Then _Xml = General.GetXmlElementFromString("<polymenus></polymenus>")
        ' Created by the menu's own document so it can be appended to it.
        Dim X As XmlElement = _Xml.OwnerDocument.CreateElement("actions")
        ' A cancelled edit leaves the document unchanged.
        If Not EditAction(X) Then Exit Sub
        _Xml.AppendChild(X)
        SaveMenu()
        RaiseEvent NewAction(Me)
    End Sub

    Private Sub TSModifyAction_Click(sender As Object, e As EventArgs) Handles TSModifyAction.Click
        ' Saved only when the dialog ends with OK.
        If EditAction(ClickedRow("XML")) Then SaveMenu()
    End Sub

    Private Sub TSNewSubMenu_Click(sender As Object, e As EventArgs) Handles TSNewSubMenu.Click
        Dim X As XmlElement = ClickedRow("XML")
        ' From then on a click on this entry raises SubMenu instead of Action.
        X.AppendChild(X.OwnerDocument.CreateElement("subactions"))
        SaveMenu()
    End Sub

    Private Sub TSDeleteAction_Click(sender As Object, e As EventArgs) Handles TSDeleteAction.Click
        If PolyMessage("Etes-vous certain de vouloir supprimer l'action " & ClickedRow("TITLE") & " ?", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        Dim X As XmlElement = ClickedRow("XML")
        ' Removing through ParentNode works for entries at the root and for those inside a
        ' subactions element.
        X.ParentNode.RemoveChild(X)
        SaveMenu()
        RaiseEvent DeleteAction(Me)
    End Sub

    Private Function EditAction(X As XmlElement) As Boolean
        Dim Pa As New PolyAction
        Pa.LoadData(Id, X, If(Pol Is Nothing, Nothing, Pol.CurrentPolyGrid))
        EditAction = Pa.ShowDialog() = DialogResult.OK
        Pa.Dispose()
    End Function

    ''' <summary>
    ''' Writes the whole menu document (sub-menus share it) to POLYMENU3 under Id, then redraws.
    ''' </summary>
    Private Sub SaveMenu()
        Dim Dt As DataTable = General.Pold.GetDataQuery("SELECT ID, XML FROM POLYMENU3 WHERE ID = @p0", "POLYMENU3", False, False, False, Nothing, 30000, False, False, {Id})
        If Dt Is Nothing Then Exit Sub
        ' A menu stored for the first time gets a new row keyed by Id.
        If Dt.Rows.Count = 0 Then Dt.Rows.Add({Id})
        ' The whole document is written, so a sub-menu bar saves the full tree it belongs to.
        Dt.Rows(0)("XML") = _Xml.OwnerDocument.DocumentElement.OuterXml
        General.Pold.SaveDataRow(Dt.Rows(0), True, "")
        ' The bar is redrawn from the edited _Xml, not re-read from the database.
        LoadDtMenu()
    End Sub

End Class
