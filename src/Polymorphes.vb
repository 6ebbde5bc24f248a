Imports System.Data.Common
Imports System.Xml
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Data.SqlClient
Imports System.Drawing.Printing
Imports Microsoft.Web.WebView2.WinForms
Imports SQPZFunctions
Imports SQPZFunctions.Appli
Imports SQPZFunctions.General
Partial Public Class Polymorphes
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Template grid definition: a "polygrid" root holding one column whose field attribute is the
    ''' literal text {name} and whose width is "*".
    ''' </summary>
    Private ReadOnly xField As New XElement("polygrid", New XElement("columns", New XElement("column", New XAttribute("field", "{name}"), New XAttribute("width", "*"), "")))
    Public CurrentPol As Polymorphe
    Public SpeakerCornerPol As Polymorphe
    Public CurrentFlash As FlashCB
    Private _Tactile As Boolean = False
    Private _TactileKeyboard As Boolean = False
    Public Event PolymorpheDeleteDatarow As PolymorpheDeleteDatarowEventHandler
    Public Event DragDropRow As DragDropRowEventHandler
    Public Event ExecPersoFunction As ExecPersoFunctionEventHandler
    Public Event ExecStandardFunction As ExecStandardFunctionEventHandler
    Public Event ShowPlanning As ShowPlanningEventHandler
    Private WithEvents PQuery As PolyQueryEditor2
    Friend WithEvents Pgraph As PolyGraph
    Public FSMnu As New List(Of Form)
    ''' <summary>
    ''' Stays Nothing unless Init finds unread messages, in which case it holds the French notice
    ''' built there, ending with the ¥ character.
    ''' </summary>
    Friend MsgNotification As String
    Public Event StInfosTextChanged As StInfosTextChangedEventHandler
    Public Event StOperationsTextChanged As StOperationsTextChangedEventHandler
    Friend CutMenu As PolyMenu = Nothing
    Private WithEvents Wb As WebView2
    ''' <summary>
    ''' Only Init sets this, and only to True; nothing shown sets it back to False.
    ''' </summary>
    Private UseOldreportFormat As Boolean = False
    Public IsNewReport As Boolean = True
    Private BtnShared As Boolean = True

    ''' <summary>
    ''' The shared constructor runs once for the type, so the report image handler is attached a
    ''' single time however many controls are created.
    ''' </summary>
    Shared Sub New()
        AddHandler General.ReportImageEvent, AddressOf PolyReportBuild.GetReportImage
    End Sub

    Public Sub New()
        InitializeComponent()
        Sp.Panel2Collapsed = True
        ' The splitter starts in the middle; for a width of 801, 801 / 2 = 400.5, and CInt rounds
        ' half to even, giving 400.
        Spc_Double.SplitterDistance = CInt(Spc_Double.Width / 2)
        PgPolymorphes.IsReadOnly = True
        GlobalFunctions.Traduction_ContextMenuStrip(Cmnu)
        GlobalFunctions.Traduction_ContextMenuStrip(CmnuCreate)
        GlobalFunctions.Traduction_ContextMenuStrip(CmnuTxtSearch)
    End Sub

    ''' <summary>
    ''' Rebuilds the shared global state each time it is called: plannings, parameters,
    ''' translations, menus and config, the XD dimension XML, then background notification and font
    ''' loading. StopSaveConfig is cleared only at the end.
    ''' </summary>
    Public Sub Init()
        GlobalFunctions.Plannings = New List(Of Planning)
        ' The parameter text is compared in lower case, so "True" or "TRUE" also selects the old
        ' report format; any other value leaves the field unchanged.
        If GlobalFunctions.Pold.GetParameter("Polyreport_Utiliser_Ancien_Format", "false").ToLower = "true" Then UseOldreportFormat = True
        App.LoadTraduction()
        PMnu.LoadTraduction()
        CPMnu.LoadTraduction()

        ' The default template carries {width}, {height} and {text} tokens, and the same string is
        ' copied to General.QRCodeSite.
        GlobalFunctions.QRCodeString = GlobalFunctions.Pold.GetParameter("QRCodeLink", "https://chart.apis.google.com/chart?cht=qr&chs={width}x{height}&chl={text}")
        General.QRCodeSite = GlobalFunctions.QRCodeString
        GlobalFunctions.LattitudeLongitudeString = GlobalFunctions.Pold.GetParameter("LattitudeLongitudeLink", "https://maps.googleapis.com/maps/api/geocode/json?address={address}&sensor=false")
        GlobalPolymorphe.LoadColor()
        LoadMenuAndConfig()
        ApplyUserUnlockRight()
        ' CBool throws on text that is not a boolean; the empty Catch keeps the previous
        ' UseReadonlyInverse value in that case.
        Try
            GlobalFunctions.UseReadonlyInverse = CBool(GlobalFunctions.Pold.GetParameter("Gestion_Readonly_Inverse", "False"))
        Catch
        End Try
        ' Counts the current database user's messages whose VALIDE is 0 or NULL, so a NULL flag
        ' counts as unread.
        Dim nbMsg As Short = CShort(GlobalFunctions.Pold.GetDataScalar("SELECT COUNT(*) FROM MESSAGE WHERE UTILISATEUR = USER AND ISNULL(VALIDE,0) = 0", False, False, 30000))
        If nbMsg > 0 Then
            ' Plural endings depend on the count: 1 gives "Vous avez 1 message non lu¥", while 3
            ' gives "Vous avez 3 messages non lus¥".
            MsgNotification = "Vous avez " & nbMsg.ToString & " message" & If(nbMsg > 1, "s", "") & " non lu" & If(nbMsg > 1, "s", "") & "¥"
        End If
        PgPolymorphes.NotInsertedRow = True
        PgPolymorphes.IsReadOnly = True
        CPMnu.ViewDirection = PolyMenu.Direction.Vertical

        VisibleHiddenMenu()
        VisibleHiddenCMenu()
        GlobalFunctions.DtXD = GlobalFunctions.Pold.GetDataQuery("SELECT ID, XML FROM POLYMENU3 WHERE ID = 'XD'", "POLYMENU3", False, False, False, Nothing, 30000, False, False)
        ' If the query returns no table or a table without columns, XD is left as it was.
        If Not GlobalFunctions.DtXD Is Nothing AndAlso GlobalFunctions.DtXD.Columns.Count > 0 Then
            ' When no XD row exists yet, one is created with ID "XD" from the xDimension config
            ' element and saved, so later calls to Init read it from the database instead.
            If GlobalFunctions.DtXD.Rows.Count = 0 Then
                GlobalFunctions.DtXD.Rows.Add({"XD"})
                GlobalFunctions.XD = General.GetXmlElementFromXElement(App.Xelt("xDimension"))
                GlobalFunctions.DtXD.Rows(0)("XML") = GlobalFunctions.XD.OuterXml
                GlobalFunctions.Pold.SaveDataRow(GlobalFunctions.DtXD.Rows(0), False, "")
            Else
                GlobalFunctions.XD = General.GetXmlElementFromString(CStr(GlobalFunctions.DtXD.Rows(0)("XML")))
            End If
        End If
        ' Both tasks run off the UI thread; fonts are fetched only while the shared list is still
        ' empty.
        Task.Run(Sub() StartNotification())
        Task.Run(Sub()
                     If General.InstallFonts.Count = 0 Then General.InstallFonts = App.GetComputerFont()
                 End Sub)
        ' The zoom is stored per screen dimension and defaults to "1".
        PTab.Zoom = App.GetConfigElement("polytab/zoom/" & GlobalFunctions.GetScreenDim(), "1")

        GlobalFunctions.StopSaveConfig = False
        ' The handler is added to a shared event, so each call to Init adds another subscription.
        AddHandler General.GetAccCompleteEvent, AddressOf ReplaceAcc
    End Sub

    ''' <summary>
    ''' Rewrites Value in place through ReplaceAccodance, using CurrentPol and CurrentDatarow as
    ''' context. Cancel is passed on by reference so the callee can set it.
    ''' </summary>
    Public Sub ReplaceAcc(ByRef Value As String, ByRef Cancel As Boolean)
        Value = GlobalFunctions.ReplaceAccodance(CurrentPol, CurrentDatarow, Value, True, Cancel, Nothing, Nothing, False, False, False, Nothing)

    End Sub
    Private Sub StartNotification()
        ' The SqlNotification handler is attached only after notifications have been started, and
        ' only when they are active.
        If GlobalFunctions.Pold.SQLNotificationIsActive() Then
            GlobalFunctions.Pold.StartNotification()
            AddHandler GlobalFunctions.Pold.SqlNotification, AddressOf SQLNotification
        End If
    End Sub

    Public Sub LoadMenuAndConfig()
        GlobalFunctions.XmlMenus = New List(Of XmlElement)
        Dim ConfigVide As Boolean = False
        App.SetConfig()
        ' ConfigVide marks a config that is nothing but an empty <config /> element.
        If App.Config.InnerXml = "<config />" Then ConfigVide = True
        Dim rpts As XmlElement = CType(App.Config.ChildNodes(0).SelectSingleNode("reports"), XmlElement)
        If rpts IsNot Nothing Then
            ' The reports node is dropped when the config is empty, or when it has no newstat
            ' attribute (GetAttribute returns "" if the attribute is missing).
            If ConfigVide Then App.Config.ChildNodes(0).RemoveChild(rpts) Else If rpts.GetAttribute("newstat") = "" Then App.Config.ChildNodes(0).RemoveChild(rpts)
        End If

        Tactile = CBool(App.GetConfigElement("Tactile", "False"))
        TactileKeyboard = CBool(App.GetConfigElement("TactileKeyboard", "False"))

        GlobalPolymorphe.AutoHiddenMenu = CBool(App.GetConfigElement("AutoHiddenMenu", "False"))
        PMnu.TSAutoHidden.Checked = GlobalPolymorphe.AutoHiddenMenu

        GlobalPolymorphe.AutoHiddenCMenu = CBool(App.GetConfigElement("AutoHiddenCMenu", "False"))
        CPMnu.TSAutoHidden.Checked = GlobalPolymorphe.AutoHiddenCMenu

        ' A machine-specific key wins over the general one. The "xxx" default only detects its
        ' absence, so with no PMnuHeight_<computer> entry the height comes from PMnuHeight, or
        ' 100.
        If App.GetConfigElement("PMnuHeight_" & My.Computer.Name, "xxx") = "xxx" Then GlobalFunctions.PMnuHeigt = CShort(App.GetConfigElement("PMnuHeight", "100")) Else GlobalFunctions.PMnuHeigt = CShort(App.GetConfigElement("PMnuHeight_" & My.Computer.Name, "100"))
        PMnu.WidthMenu = GlobalFunctions.PMnuHeigt

        ' Same lookup for the CPMnu width, even though its keys are named Height.
        If App.GetConfigElement("CPMnuHeight_" & My.Computer.Name, "xxx") = "xxx" Then GlobalFunctions.CPMnuWidth = CShort(App.GetConfigElement("CPMnuHeight", "100")) Else GlobalFunctions.CPMnuWidth = CShort(App.GetConfigElement("CPMnuHeight_" & My.Computer.Name, "100"))
        CPMnu.WidthMenu = GlobalFunctions.CPMnuWidth

        PMnu_RedimMenu(PMnu, GlobalFunctions.PMnuHeigt)
        PMnu_RedimMenu(CPMnu, GlobalFunctions.CPMnuWidth)
        GlobalFunctions.MnuOnLeft = CBool(App.GetConfigElement("MnuOnLeft", "False"))
        GlobalFunctions.CPMnuOnLeft = CBool(App.GetConfigElement("CPMnuOnLeft", "False"))


        ' Positioning runs after MnuOnLeft and CPMnuOnLeft have been read.
        CPMnu.PositioningMenuLeftRight()
        PositioningMenuLeftRight()
        Dim menus As String = CStr(GlobalFunctions.Pold.GetDataScalar("SELECT dbo.Sys_GetMenus(NULL)", False, False, 30000))
        ' An empty result falls back to the single menu "General"; otherwise names are separated
        ' by "|".
        If menus = "" Then menus = "General"
        Dim tabm() As String = menus.Split("|")
        ' Looping backwards keeps RemoveAt from shifting items not yet visited. Clearing the old
        ' "Perso" items keeps repeated calls from duplicating them.
        For i As Integer = Cmnu.Items.Count - 1 To 0 Step -1
            If (Cmnu.Items(i).Tag = "Perso") Then
                Cmnu.Items.RemoveAt(i)
            End If
        Next
        For i = 0 To tabm.Length - 1
            ' Only names that exist as POLYMENU3 IDs get an item, and single quotes are doubled.
            ' And evaluates both sides, so the query also runs for empty names.
            If tabm(i) <> "" And GlobalFunctions.Pold.GetDataScalar("SELECT COUNT(*) FROM POLYMENU3 WHERE ID = '" & tabm(i).Replace("'", "''") & "'", False, False, 30000) = 1 Then
                Dim tsm As ToolStripMenuItem = New ToolStripMenuItem(tabm(i)) With {.ForeColor = If(tabm(i) = "Nouveautés", System.Drawing.Color.Red, System.Drawing.Color.Blue), .Tag = "Perso"}
                Dim T = tsm
                ' Only the first name in the list is checked and loaded. For "A|B", A is loaded;
                ' if that first name is skipped, nothing is loaded.
                If i = 0 Then
                    T.Checked = True
                    PMnu.LoadData(tabm(i), Nothing, True, True)
                End If

                AddHandler T.Click, AddressOf Menus_Click
                ' Inserting before the last item keeps Cmnu's final entry at the bottom.
                Cmnu.Items.Insert(Cmnu.Items.Count - 1, T)
            End If
        Next
    End Sub

    Private Sub Menus_Click(sender As Object, e As EventArgs)
        HideSubMenu(0)
        HideSubMenu(0)
        Dim tsm As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' Acts like a radio group: every "Perso" item is unchecked before the clicked one is
        ' checked and its menu loaded.
        For Each t In Cmnu.Items
            If t.Tag = "Perso" Then t.Checked = False
        Next
        tsm.Checked = True
        PMnu.LoadData(tsm.Text, Nothing, True, True)
    End Sub

    ''' <summary>
    ''' Short overload that forwards to the full LoadPolymorphe with a fixed set of flags and
    ''' Nothing for the last argument.
    ''' </summary>
    Public Sub LoadPolymorphe(Id As String, Where As String, Optional Link As String = "", Optional Title As String = "", Optional PolyDynId As String = "")
        LoadPolymorphe(Id, Where, Link, Title, PolyDynId, False, False, False, True, False, False, False, False, False, Nothing)
    End Sub
End Class
