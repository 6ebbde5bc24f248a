' Main window of the application. On load it sets the culture, publishes the status-bar items,
' wires General's message, mail and refresh events, asks for a connection, updates the database
' and restores the saved window bounds. It then starts timers that poll user actions and an
' optional exchange file. It also handles the grid events raised by the embedded Polymorphe P: it
' keeps tree-ordered NOMENCLATURE rows numbered, guards the TIERS user flag, reorders rows through
' DragDrop_<table> stored procedures and calls customer hooks found by reflection in an optional
' PERSO assembly. Closing saves the bounds in the same "X,Y,W,H,M" string that loading parses.
Imports System.IO
Imports System.Security.Principal
Imports System.Text
Imports SQPZFunctions
Imports SQPZFunctions.Appli

Public Class Samarkand
    ''' <summary>
    ''' Load order matters here. The UI context and culture are set before any background task
    ''' starts. The connection dialog must succeed before General.Pold is used. Update_DataBase runs
    ''' synchronously before the tasks that query the database.
    ''' </summary>
    Private Sub Samarkand_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Captured here, on the UI thread, so background code can post work back to it; every
        ' Task.Run below comes after this line.
        GlobalFunctions.UiContext = System.Threading.SynchronizationContext.Current

        ' A CultureInfo built from a culture name is writable, so its decimal separator can be
        ' forced to "."; under fr-FR, 3.5 is then formatted "3.5" instead of "3,5" on this thread
        ' and in the application culture.
        ApplicationCultureInfo = New Globalization.CultureInfo(My.Application.Culture.Name)
        ApplicationCultureInfo.NumberFormat.NumberDecimalSeparator = "."
        Application.CurrentCulture = ApplicationCultureInfo
        Threading.Thread.CurrentThread.CurrentCulture = ApplicationCultureInfo
        ' As on Windows, an error left uncaught in an event shows the exception box and the program goes on.
        AddHandler Application.ThreadException, Sub(s, ev) If New ThreadExceptionDialog(ev.Exception).ShowDialog() = DialogResult.Abort Then Application.Exit()
        ' Provisional title; it is replaced once the connection details are known.
        Me.Text = "Séquoia PX.NET - Version " & General.Version
        ' Under UAC a non-elevated token is not in the Administrators role, so this is True only
        ' for an elevated process.
        General.LaunchAppAdmin = IsRunAsAdmin()

        ' The status-strip items are published to GlobalFunctions so code outside this form,
        ' MsgEvent included, can write into them.
        GlobalFunctions.StInfos = Me.SSt_Infos
        GlobalFunctions.StOperations = Me.Sst_Operation
        GlobalFunctions.StAlert = Me.SST_Alert
        GlobalFunctions.StProgress = Me.Sst_Progress

        Form.CheckForIllegalCrossThreadCalls = False
        SequoiaForm = Me
        ' Events raised by General are routed here so library code can show messages, send mail
        ' and refresh a polymorphe through this form.
        AddHandler General.MsgEvent, AddressOf MsgEvent
        AddHandler General.SendMailEvent, AddressOf SendMail
        AddHandler General.RefreshPolymorpheEvent, AddressOf RefreshPolymorphe

        Task.Run(Sub() TestVersion())

        ' Cancelling the connection dialog ends the program. Application.Exit only asks the
        ' message loops to close, so the process is also killed to stop the background task
        ' already started.
        If New PolyConnect().ShowDialog() = DialogResult.Cancel Then
            Application.Exit()
            Process.GetCurrentProcess().Kill()
            Exit Sub
        End If

        ' General.Pold is read only after the connection dialog returned without Cancel.
        Pold = General.Pold
        App.InitDefaultValues()
        Task.Run(Sub() General.LoadTraduction("", ""))


        App.Update_DataBase()
        ' Runs off the UI thread in parallel with the rest of Load, so reading the API address,
        ' creating the temp data and running the AutoStart procedure do not hold up the window.
        Task.Run(Sub()
                     General.ApiUrl = General.Pold.GetParameter("API Adresse", "")
                     General.CreateTemp()
                     General.Pold.ExecuteQuery("EXEC AutoStart")
                 End Sub)
        ' P, whose grid events this form handles below, becomes the shared Pols and is registered
        ' in LPols, the list that NewDeskTop also extends.
        Pols = P

        GlobalPolymorphe.LPols.Add(GlobalFunctions.Pols)
        ' The parameter text is converted with CBool, so "true" and "false" map to the flag; the
        ' default "false" leaves it off.
        LoiAntiFraudeDesactive = CBool(General.Pold.GetParameter("Anti-Fraude TVA-Gestion des règlements désactivée", "false"))

        ' UploadXmlDataForSequoia writes its XML file into this Temp folder under the startup
        ' path.
        If Not (Directory.Exists(Application.StartupPath & "\Temp")) Then
            IO.Directory.CreateDirectory(Application.StartupPath & "\Temp")
        End If
        ' Loads the customer assembly in the background. TPerso stays Nothing until this finishes,
        ' and ExecutePersoDLL skips every call in the meantime.
        Task.Run(Sub() GetPerso())

        P.Init()
        ' SamarkandDim is the "X,Y,W,H,M" string written by Samarkand_Closed; a fifth field "M"
        ' marks a window closed maximized or minimized. For example, "100,50,1280,800," gives m
        ' False, so FormSetBounds gets 100,50,1280,800,False and the state is set to Normal.
        Dim Dimension As String = App.GetConfigElement("SamarkandDim", "")
        If Dimension <> "" Then
            Dim Dims() As String = Dimension.Split(",")
            Dim m As Boolean = False
            If Dims.Length = 5 Then m = Dims(4) = "M"
            ' A first field "Maximize" ignores the other fields and calls FormSetBounds with
            ' 0,0,100,100 and True.
            If Dims(0) = "Maximize" Then
                FormSetBounds(Me, 0, 0, 100, 100, True)
            Else
                ' When TopLeftIsInAllScreens rejects the saved top-left corner, the position falls
                ' back to 0,0 and the saved size is kept.
                If Not TopLeftIsInAllScreens(CInt(Dims(0)), CInt(Dims(1))) Then

                    Dims(0) = "0"
                    Dims(1) = "0"
                End If
                FormSetBounds(Me, CInt(Dims(0)), CInt(Dims(1)), CInt(Dims(2)), CInt(Dims(3)), m)
                If Not (m) Then Me.WindowState = FormWindowState.Normal

            End If
        End If
        ' Final title: the database name without its "SQPX_" prefix, then the server, user and
        ' version.
        Me.Text = "Séquoia PX.NET " & General.Pold.Database.Replace("SQPX_", "") & ", serveur : " & General.Pold.Server & ", utilisateur : " & General.Pold.Username & " - Version " & General.Version
        ' The parameter is compared in lower case, so "True" and "TRUE" both switch on the
        ' 2-second polling of the exchange file.
        If General.Pold.GetParameter("Infocob:Liaison Infocob Sequoia Active", False.ToString()).ToString().ToLower() = "true" Then
            ' The timer field is declared WithEvents (its Tick is handled below), so assigning a
            ' new Timer attaches the tick handler to it.
            Tps_Infocob = New Timer With {.Interval = 2000}
            Tps_Infocob.Start()
        End If
        GlobalFunctions.Pols.Visible = True
        Task.Run(Sub() Appli.App.DownloadXmlDataForSequoia())
        ' ViewNews adds its panel into Pols, so it runs only after Pols is set and visible.
        Call ViewNews()

        ' Runs the user-action check once at once. Assigning the new Timer to the WithEvents Tps
        ' hooks Tps_Tick, which then repeats the check every 10 seconds.
        Tps_Tick(Nothing, Nothing)

        Tps = New Timer
        Tps.Interval = 10000
        Tps.Start()

        ' The auto-start actions from the menu XML run last, when the window, timers and data are
        ' ready.
        Call GlobalFunctions.Pols.PMnu.AutoStartAction(Pols.PMnu._Xml)


    End Sub
    ''' <summary>
    ''' Refreshes only when the id sent with the event is that of the current polymorphe; any other
    ''' id is ignored.
    ''' </summary>
    Private Sub RefreshPolymorphe(sender As Object, e As String)


        If GlobalFunctions.Pols.CurrentPol.Id = e Then
            GlobalFunctions.Pols.CurrentPol.RefreshDatas()
        End If
    End Sub
    ''' <summary>
    ''' Information and InformationTips messages go to the status text; every other type opens a
    ''' dialog. Answers from question dialogs and the input box are written into e.Response or
    ''' e.Result, for the raising code to read after the event returns; error and warning dialogs
    ''' discard the answer. A negative Progress leaves the bar unchanged, and any exception is
    ''' swallowed so a failed display never reaches the raiser.
    ''' </summary>
    Private Sub MsgEvent(sender As Object, e As MsgResult)
        Try
            If e.Progress >= 0 Then GlobalFunctions.StProgress.Value = e.Progress
            Select Case e.TypeMessage
                Case General.TypeMessage.Information
                    GlobalFunctions.StInfos.Text = e.Message
                Case General.TypeMessage.Message
                    e.Response = GlobalFunctions.PolyMessage(e.Message, e.Title)
                Case General.TypeMessage.InformationTips
                    GlobalFunctions.StAlert.Text = e.Message
                Case General.TypeMessage.Err_Message
                    GlobalFunctions.PolyMessage(e.Message, e.Title, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Case General.TypeMessage.Warning, General.TypeMessage.Avertissement
                    GlobalFunctions.PolyMessage(e.Message, e.Title)
                Case General.TypeMessage.Message_YesNo
                    e.Response = GlobalFunctions.PolyMessage(e.Message, e.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Case General.TypeMessage.Message_OK
                    e.Response = GlobalFunctions.PolyMessage(e.Message, e.Title, MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Case General.TypeMessage.Message_YesNoCancel
                    e.Response = GlobalFunctions.PolyMessage(e.Message, e.Title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Case General.TypeMessage.Polymorphe_InputBox
                    e.Result = GlobalFunctions.PolyInputBox(e.Message, e.Title, General.Isnull(e.DefaultValue, ""), e.Keyboard, e.Password)
            End Select
            ' Lets the status strip repaint while the raising code keeps the UI thread busy.
            Application.DoEvents()
        Catch

        End Try


    End Sub
    ''' <summary>
    ''' Forwards General.SendMailEvent to GlobalFunctions.SendMail for the current polymorphe,
    ''' filling the extra arguments with Nothing, "Default" and False.
    ''' </summary>
    Private Sub SendMail(mailto As String, subject As String, body As String, attachments As String(), cc As String, cci As String, originatorDeliveryReportRequested As Boolean, readReceiptRequested As Boolean, importance As String, directSend As Boolean)
        GlobalFunctions.SendMail(Pols.CurrentPol, mailto, subject, body, attachments, Nothing, directSend, cc, cci, "Default", False, originatorDeliveryReportRequested, readReceiptRequested, importance)
    End Sub
    ''' <summary>
    ''' Shared, so it can be called without a form instance; any failure to read the identity gives
    ''' False.
    ''' </summary>
    Public Shared Function IsRunAsAdmin() As Boolean
        Try
            Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
            Dim principal As WindowsPrincipal = New WindowsPrincipal(identity)

            ' Vérifie si l'utilisateur est membre du groupe Administrators
            Return principal.IsInRole(WindowsBuiltInRole.Administrator)
        Catch ex As Exception
            Console.WriteLine($"Erreur lors de la vérification des privilèges administratifs : {ex.Message}")
            Return False
        End Try
    End Function

    Private Sub TestVersion()

    End Sub
    ''' <summary>
    ''' Public entry point so other controls can push a key through this form's ProcessCmdKey
    ''' handling.
    ''' </summary>
    Public Function RedirCmd(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Return ProcessCmdKey(msg, keyData)

    End Function
    ''' <summary>
    ''' A bare press of Ctrl, Alt, Shift or Ctrl+Alt returns True, which stops further processing.
    ''' Escape is consumed only when HideSubMenu reports that it closed one. When the first control
    ''' of the Spc_Double left panel is a PolyReportDesign, that control gets the key, but False is
    ''' returned so normal processing goes on. All other keys go to Pols.CmdKey, and any error gives
    ''' False.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Try
            If keyData = Keys.Control + Keys.ControlKey Then
                Return True
            ElseIf keyData = (Keys.Alt + Keys.Menu) Then
                Return True
            ElseIf keyData = Keys.Shift + Keys.ShiftKey Then
                Return True
            ElseIf keyData = (Keys.Control + Keys.Alt + Keys.Menu) Or keyData = (Keys.Control + Keys.Alt + Keys.ControlKey) Then
                Return True
            End If
            If GlobalFunctions.Pols Is Nothing Then Return False
            If keyData = Keys.Escape AndAlso GlobalFunctions.Pols.HideSubMenu() Then
                Return True
            End If
            If GlobalFunctions.Pols.Spc_Double.Panel1.Controls.Count = 0 Then Return GlobalFunctions.Pols.CmdKey(msg, keyData)

            Dim FirstControl As Object = GlobalFunctions.Pols.Spc_Double.Panel1.Controls(0)
            If FirstControl Is Nothing Then Return GlobalFunctions.Pols.CmdKey(msg, keyData)
            If FirstControl.GetType Is GetType(PolyReportDesign) Then
                FirstControl.Cmdkey(msg, keyData)
                Return False
            End If
            Return GlobalFunctions.Pols.CmdKey(msg, keyData)
        Catch

        End Try
        Return False
    End Function
    Private Sub Samarkand_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' Only on the two listed computer names does Ctrl+Alt+Shift+Q export reference tables and
        ' upload them; the key test reads the live modifier states rather than e.Modifiers.
        If {"WORKSTATION01", "DBSERVER01"}.Contains(My.Computer.Name.ToUpper) _
            AndAlso (e.KeyCode = Keys.Q And My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.AltKeyDown And My.Computer.Keyboard.ShiftKeyDown) Then
            UploadXmlDataForSequoia()
            Exit Sub
        End If
        If GlobalFunctions.Pols IsNot Nothing Then
            Dim V = GlobalFunctions.Pols.LastLoadObject
        End If
    End Sub
    ' On closing, Mono validates every child, the hidden design fields too, whose handlers need a current
    ' polymorphe and then stop the close before Closed saves the config; .NET validates the active control.
    Public Overrides Function ValidateChildren() As Boolean
        Return Validate()
    End Function
    Private Sub Samarkand_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' "M" is stored for a maximized or minimized window, and its X and Y are then saved 8
        ' higher; a maximized window at -8,-8 is stored as "0,0,W,H,M". Load reads these values
        ' back with the maximize flag.
        Dim m As String = If(Me.WindowState = FormWindowState.Maximized Or Me.WindowState = FormWindowState.Minimized, "M", "")
        App.SetConfigElement("SamarkandDim", (Me.DesktopBounds.X + If(m = "M", 8, 0)).ToString & "," &
                             (Me.DesktopBounds.Y + If(m = "M", 8, 0)).ToString & "," &
                             Me.DesktopBounds.Width.ToString & "," &
                             Me.DesktopBounds.Height.ToString & "," &
                             m)
        ' The config is saved before the temp folder is cleared and open work is closed, so a
        ' failure further down does not lose the window bounds.
        App.SaveConfig()
        General.ClearDirectory("temp", True)
        ' If the left panel shows a Polymorphe in creation, its close-button handler runs. If it
        ' shows a PolyReportDesign whose prb is in creation, CloseApplication is set and then
        ' TSClosedAll_Click runs.
        If GlobalFunctions.Pols.Spc_Double.Panel1.Controls.Count > 0 Then
            Dim pl As Object = GlobalFunctions.Pols.Spc_Double.Panel1.Controls(0)
            If pl.GetType Is GetType(Polymorphe) Then
                If pl.Create Then GlobalFunctions.Pols.Btn_Close_Click(Nothing, Nothing)
            ElseIf pl.GetType Is GetType(PolyReportDesign) Then
                If pl.prb IsNot Nothing AndAlso pl.prb.Create Then
                    pl.CloseApplication = True
                    pl.TSClosedAll_Click(Nothing, Nothing)
                End If
            End If
        End If

        ' Because News.rtf is deleted here after being shown, ViewNews shows it again only once
        ' the file is written anew.
        Dim stPath As String = My.Application.Info.DirectoryPath & "\News.rtf"
        If File.Exists(stPath) Then File.Delete(stPath)
    End Sub
    ''' <summary>
    ''' Shows News.rtf in a PolyHelp panel inside Pols, reusing a single PHelp instance; without the
    ''' file it does nothing.
    ''' </summary>
    Private Sub ViewNews()

        Dim stPath As String = My.Application.Info.DirectoryPath & "\News.rtf"
        If Not File.Exists(stPath) Then Exit Sub
        If PHelp Is Nothing Then PHelp = New PolyHelp
        PHelp.LoadDataNews()
        PHelp.Sp.Panel1Collapsed = True

        GlobalFunctions.Pols.AddInSPPanel(PHelp, False, "News", GlobalFunctions.DefaultBackColorAction)
    End Sub
    ''' <summary>
    ''' Fired every 10 seconds by Tps, and once directly from Load.
    ''' </summary>
    Private Sub Tps_Tick(sender As Object, e As EventArgs) Handles Tps.Tick
        GlobalFunctions.Pols.TestActionForUser()
    End Sub

    ''' <summary>
    ''' Before a NOMENCLATURE grid that has the __ArboView column loads, Arbo_Chargement runs for
    ''' the parent's article, so the procedure runs before the rows are read. The article is the
    ''' parent row's value of the first field of Link, split on "¶". Single quotes are doubled so
    ''' the value stays inside the SQL literal.
    ''' </summary>
    Private Sub P_PolymorpheBeforeLoadData(P As Polymorphe) Handles P.PolymorpheBeforeLoadData
        If P Is Nothing OrElse P.CurrentDt Is Nothing Then Exit Sub
        If General.Isnull(P.TableMain, "") <> "" _
            AndAlso (P.TableMain.ToUpper = "NOMENCLATURE" _
                 And P.CurrentDt.Columns.Contains("__ArboView") _
                 And P.ParentPolymorphe IsNot Nothing) AndAlso P.ParentPolymorphe.CurrentDr IsNot Nothing Then
            Dim Article As String = P.ParentPolymorphe.CurrentDr(P.Link.Split("¶"c)(0))
            General.Pold.ExecuteQuery("EXEC Arbo_Chargement '" & Article.Replace("'", "''") & "'")
        End If

    End Sub
    ''' <summary>
    ''' Runs before a grid cell value is accepted. The customer hook "&lt;TABLE&gt;_&lt;FIELD&gt;"
    ''' runs first with "BeforeFieldValidating" and may replace NewValue, because ExecutePersoDLL
    ''' takes it ByRef. If DontSaveNewValue is set, the built-in rules below are skipped.
    ''' </summary>
    Private Sub P_PolymorpheBeforeValueValidate(P As PolyGrid, ByRef NewValue As Object) Handles P.PolymorpheBeforeValueValidate
        If P.Pol Is Nothing Then Exit Sub
        ExecutePersoDLL(P.CurrentDt.TableName.ToString.ToUpper + "_" + P.CurrentCell.FieldNameWithoutAccodance.ToString.ToUpper, NewValue, "BeforeFieldValidating", P.CurrentDr)
        If P.Pol.DontSaveNewValue Then Exit Sub
        ' In the NOMENCLATURE tree a new COMPOSANT is saved here directly. ARTICLE comes from the
        ' parent link when empty, a detached row is added, and a missing SOUS_ORDRE becomes the
        ' article's MAX plus one (4 gives 5). The tree is then rebuilt, the current cell is
        ' restored after RefreshDatas, and DontSaveNewValue is set so the grid does not save the
        ' value a second time.
        If P.CurrentDt.TableName.ToUpper = "NOMENCLATURE" AndAlso P.CurrentCell.FieldNameWithoutAccodance.ToString.ToUpper = "COMPOSANT" _
            AndAlso P.CurrentDr.Table.Columns.Contains("__ArboView") Then
            ' Window painting is frozen during the rebuild; the Finally block unfreezes it with
            ' IntPtr.Zero even when a step throws.
            LockWindowUpdate(P.Handle)
            Try
            P.CurrentDr("COMPOSANT") = NewValue
            If General.Isnull(P.CurrentDr("ARTICLE"), "") = "" Then P.CurrentDr("ARTICLE") = P.Pol.ParentPolymorphe.CurrentDr(P.Pol.Link.Split("¶"c)(0))
            If P.CurrentDr.RowState = DataRowState.Detached Then P.CurrentDt.Rows.Add(P.CurrentDr)
            If IsDBNull(P.CurrentDr.Item("SOUS_ORDRE")) Then
                P.CurrentDr.Item("SOUS_ORDRE") = General.Isnull(General.Pold.GetDataScalar("SELECT MAX(SOUS_ORDRE) FROM NOMENCLATURE WHERE ARTICLE = '" & P.CurrentDr.Item("ARTICLE").ToString.Replace("'", "''") & "'"), 0) + 1
            End If
            General.Pold.SaveDataRow(P.CurrentDr)
            P.ValidateDrUnder()
            General.Pold.ExecuteQuery("EXEC Arbo_Chargement '" & P.CurrentDr("ARTICLE").ToString.Replace("'", "''") & "'")
            Dim SavedCell = P.CurrentCell
            P.Pol.RefreshDatas()
            P.CurrentCell = SavedCell
            P.Pol.DontSaveNewValue = True
            Finally
            LockWindowUpdate(IntPtr.Zero)
            End Try
        End If
        ' Only the dbo database user may toggle this flag. Anyone else gets a warning, and
        ' NewValue is reset to the stored value, so the cell does not change.
        If P.CurrentDt.TableName.ToUpper = "TIERS" AndAlso P.CurrentCell.FieldNameWithoutAccodance = "UTILISATEUR_SEQUOIA" Then
            If General.Pold.Username.ToLower <> "dbo" Then
                PolyMessage("Pour cocher ou décocher cette case, vous devez passer en mode Administrateur", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                NewValue = P.CurrentDr("UTILISATEUR_SEQUOIA")
                Exit Sub
            End If
            ' Checking the box stores whatever SQ_CreateUser returns as the new value.
            If CBool(NewValue) Then
                Dim sf As New StandardFunctions
                NewValue = sf.SQ_CreateUser()
            Else

                ' Unchecking, once confirmed, first hands any schema owned by the database user
                ' named in DESIGNATION to dbo, because SQL Server refuses to drop a user who owns
                ' a schema. The user is then dropped, and AuthorizationForUser runs again for
                ' every other flagged Personnel tier. Declining sets NewValue back to True.
                If PolyMessage("Etes-vous certain de vouloir décocher Utilisateur Séquoia et supprimer l'utilisateur de la base de données ?", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    Dim Name As String = General.Pold.GetDataScalar("SELECT name FROM  sys.schemas WHERE principal_id = USER_ID('" & P.CurrentDr("DESIGNATION").Replace("'", "''") & "')")
                    ' Closing brackets are doubled so the name stays inside the bracketed
                    ' identifier.
                    If Name <> "" Then General.Pold.ExecuteQuery("ALTER AUTHORIZATION ON SCHEMA::[" & Name.Replace("]", "]]") & "] TO [dbo]")
                    General.Pold.ExecuteQuery("DROP USER [" & P.CurrentDr("DESIGNATION").ToString.Replace("]", "]]") & "]", True)

                    Dim dt = General.Pold.GetDataQuery("SELECT DESIGNATION FROM TIERS WHERE TYPE = 'Personnel' AND UTILISATEUR_SEQUOIA = 1 AND DESIGNATION <> '" & P.CurrentDr("DESIGNATION").Replace("'", "''") & "'")
                    For Each Dr As DataRow In dt.Rows
                        General.Pold.AuthorizationForUser(Dr(0))
                    Next
                Else
                    NewValue = True
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs after a value is accepted and calls the hook "&lt;TABLE&gt;_&lt;FIELD&gt;" with
    ''' "FieldValidating"; NewValue is ByVal here, so a change made by the hook is not kept.
    ''' </summary>
    Private Sub P_PolymorpheValueValidate(P As PolyGrid, NewValue As Object) Handles P.PolymorpheValueValidate
        If P.Pol Is Nothing Then Exit Sub
        ExecutePersoDLL(P.CurrentDt.TableName.ToString.ToUpper + "_" + P.CurrentCell.FieldNameWithoutAccodance.ToString.ToUpper, NewValue, "FieldValidating", P.CurrentDr)

    End Sub


    Private Sub P_PolymorpheBeforeDeletedDataRow(P As PolyGrid) Handles P.PolymorpheBeforeDeletedDataRow
        If P.Pol Is Nothing Then Exit Sub
        If P.Pol.TableMain = "NOMENCLATURE" Then
        End If
    End Sub

    ''' <summary>
    ''' After a row is deleted from a BESOIN grid, the data is reloaded with the current Where
    ''' filter.
    ''' </summary>
    Private Sub P_PolymorpheDeleteDatarow(P As PolyGrid, Dr As DataRow) Handles P.PolymorpheDeleteDatarow
        If P.Pol Is Nothing Then Exit Sub
        If P.CurrentDt.TableName = "BESOIN" Then
            P.Pol.LoadData(P.Pol.Where)
        End If
    End Sub

    Private Sub P_DragDropRow(P As PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean) Handles P.DragDropRow
        Dim NomenSel As Guid, IdBeSel As Object
        Dim NewReby As Boolean = If(General.Pold.GetDataScalar("SELECT r.name FROM sys.procedures P INNER JOIN sys.parameters r ON p.object_id = r.object_id WHERE p.name = 'DragDrop_" & P.Pol.TableMain.Replace("'", "''") & "' AND r.name = '@ID_POLYMORPHE'") = "@ID_POLYMORPHE", True, False)
        Select Case P.Pol.TableMain
            Case "NOMENCLATURE"
                If General.Pold.GetDataScalar("SELECT NAME FROM dbo.sysobjects WHERE NAME = 'DragDrop_Nomenclature'")?.ToString.ToLower = "dragdrop_nomenclature" Then
                    ' For TargetDestination 1 or 2 the rows are sent first to last, otherwise last
                    ' to first; with three rows, destination 1 sends indexes 0,1,2 and destination
                    ' 3 sends 2,1,0.
                    Dim DebutBoucle As Integer = If(TargetDestination <= 2, 0, MoveDatarows.Count - 1)
                    Dim FinBoucle As Integer = If(TargetDestination <= 2, MoveDatarows.Count - 1, 0)
                    Dim Increment As Integer = If(TargetDestination <= 2, 1, -1)
                    For i As Integer = DebutBoucle To FinBoucle Step Increment
                        General.Pold.ExecuteQuery("EXEC DragDrop_Nomenclature '" & MoveDatarows(i).Item("NOMENCLATURE").ToString.Replace("'", "''") & "','" & TargetDatarow("NOMENCLATURE").ToString.Replace("'", "''") & "'," & TargetDestination.ToString & If(NewReby, ",'" & P.Id.Replace("'", "''") & "'", ""))
                        ' Keeps the key of the last row sent, so it can be reselected after the
                        ' refresh.
                        NomenSel = MoveDatarows(i).Item("NOMENCLATURE")
                    Next
                    ' The tree is rebuilt for the parent's article before RefreshDatas reads it
                    ' again.
                    General.Pold.ExecuteQuery("EXEC Arbo_Chargement '" & P.Pol.ReplaceAccodance(P.CurrentDr, P.Pol.ParentPolymorphe.CurrentDr(P.Pol.Link.Split("¶"c)(0))).Replace("'", "''") & "'", , 0)
                    P.Pol.RefreshDatas()
                    Dim IndexSel As Integer
                    ' If no row matches, the For loop ends with IndexSel at Rows.Count, one past
                    ' the last row.
                    For IndexSel = 0 To P.CurrentDt.Rows.Count - 1
                        If P.CurrentDt.Rows(IndexSel)("NOMENCLATURE").ToString = NomenSel.ToString Then Exit For
                    Next
                    P.SelectedZones.Clear()
                    ' The selection is rebuilt around the reselected row, and
                    ' DontRefreshCurrentcell tells the caller not to move the current cell again.
                    P.CurrentCell = GetCellByRowColum(P, IndexSel, P.CurrentCell.Column)
                    BuildSelectedZoneByCurrentCell(P)
                    DontRefreshCurrentcell = True
                Else
                    ' When the stored procedure does not exist, SOUS_ORDRE is renumbered in code
                    ' instead.
                    ObsoleteDragDropNomenclature(P, MoveDatarows, TargetDatarow, TargetDestination)
                End If
            Case "LG_GLOBALE"
                If General.Pold.GetDataScalar("SELECT NAME FROM dbo.sysobjects WHERE NAME = 'DragDrop_LG_GLOBALE'")?.ToString.ToLower = "dragdrop_lg_globale" Then
                    Dim DebutBoucle As Integer = If(TargetDestination <= 2, 0, MoveDatarows.Count - 1)
                    Dim FinBoucle As Integer = If(TargetDestination <= 2, MoveDatarows.Count - 1, 0)
                    Dim Increment As Integer = If(TargetDestination <= 2, 1, -1)
                    For i As Integer = DebutBoucle To FinBoucle Step Increment
                        General.Pold.ExecuteQuery("EXEC DragDrop_LG_GLOBALE '" & MoveDatarows(i).Item("ID").ToString.Replace("'", "''") & "','" & TargetDatarow("ID").ToString.Replace("'", "''") & "'," & TargetDestination.ToString & If(NewReby, ",'" & P.Id.Replace("'", "''") & "'", ""))
                    Next
                    P.Pol.RefreshDatas()
                Else
                    ObsoleteDragDropLG_GLOBALE(P, MoveDatarows, TargetDatarow, TargetDestination)
                End If
            Case "BESOIN"
                Dim DebutBoucle As Integer = If(TargetDestination <= 2, 0, MoveDatarows.Count - 1)
                Dim FinBoucle As Integer = If(TargetDestination <= 2, MoveDatarows.Count - 1, 0)
                Dim Increment As Integer = If(TargetDestination <= 2, 1, -1)
                For i As Integer = DebutBoucle To FinBoucle Step Increment
                    General.Pold.ExecuteQuery("EXEC DragDrop_Besoin '" & MoveDatarows(i).Item("ID").ToString.Replace("'", "''") & "','" & TargetDatarow("ID").ToString.Replace("'", "''") & "'," & TargetDestination.ToString & If(NewReby, ",'" & P.Id.Replace("'", "''") & "'", ""))
                    IdBeSel = MoveDatarows(i).Item("ID")
                Next
                ' BESOIN has no existence check, so DragDrop_Besoin is always called, and the
                ' parent's current data is refreshed before the grid itself.
                If P.Pol.ParentPolymorphe IsNot Nothing Then P.Pol.ParentPolymorphe.RefreshCurrentData(P.Pol)
                P.Pol.RefreshDatas()
                Dim IndexSel As Integer
                For IndexSel = 0 To P.CurrentDt.Rows.Count - 1
                    If P.CurrentDt.Rows(IndexSel)("ID").ToString = IdBeSel.ToString Then Exit For
                Next
                P.SelectedZones.Clear()
                P.CurrentCell = GetCellByRowColum(P, IndexSel, P.CurrentCell.Column)
                BuildSelectedZoneByCurrentCell(P)
                DontRefreshCurrentcell = True
            Case Else
                Try
                    ' Any other table is handled only when its DragDrop_<table> procedure exists,
                    ' keyed on the first primary key column. Any error here, such as a table with
                    ' no primary key, is swallowed and skips RefreshDatas.
                    If General.Pold.GetDataScalar("SELECT NAME FROM dbo.sysobjects WHERE NAME = 'DragDrop_" & P.Pol.TableMain.Replace("'", "''") & "'")?.ToString.ToLower = "dragdrop_" & P.Pol.TableMain.ToLower Then
                        Dim Zcp As String = P.Pol.CurrentDt.PrimaryKey(0).ColumnName
                        Dim DebutBoucle As Integer = If(TargetDestination <= 2, 0, MoveDatarows.Count - 1)
                        Dim FinBoucle As Integer = If(TargetDestination <= 2, MoveDatarows.Count - 1, 0)
                        Dim Increment As Integer = If(TargetDestination <= 2, 1, -1)
                        For i As Integer = DebutBoucle To FinBoucle Step Increment
                            General.Pold.ExecuteQuery("EXEC [DragDrop_" & P.Pol.TableMain.Replace("]", "]]") & "] '" & MoveDatarows(i).Item(Zcp).ToString.Replace("'", "''") & "','" & TargetDatarow(Zcp).ToString.Replace("'", "''") & "'," & TargetDestination.ToString & If(NewReby, ",'" & P.Id.Replace("'", "''") & "'", ""))
                        Next
                        P.Pol.RefreshDatas()
                    End If
                Catch
                End Try

        End Select

    End Sub
    ''' <summary>
    ''' SERA BIENTOT OBSOLETE
    ''' </summary>
    Private Sub ObsoleteDragDropNomenclature(P As PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short)
        ' The slot after which the moved rows go depends on TargetDestination. With 1 it is the
        ' target's SOUS_ORDRE minus one under the target's ARTICLE, and with 2 it is -1 under the
        ' target's COMPOSANT. With 3 it is the target's SOUS_ORDRE. With 4 it is the first row, by
        ' SOUS_ORDRE, whose COMPOSANT is the target's ARTICLE. Any other value leaves the article
        ' empty and the slot at 0.
        Dim Article As String = ""
        Dim SousOrdre As Integer
        Dim IndexCursor As Short
        Select Case TargetDestination
            Case 1 'ON IMPOSE AU DESSUS
                Article = TargetDatarow("ARTICLE")
                SousOrdre = TargetDatarow("SOUS_ORDRE") - 1
            Case 2 'SOUS L'ARTICLE SUR LEQUEL ON LACHE
                Article = TargetDatarow("COMPOSANT")
                SousOrdre = -1
            Case 3 'DANS LA GRILLE A LA PALCE DE LA LIGNE SUR LAQUELLE ON LACHE
                Article = TargetDatarow("ARTICLE") 'ON PREND L'ARTICLE DEL A LIGNE SUR LAQUELLE ON LACHE
                SousOrdre = TargetDatarow("SOUS_ORDRE")
            Case 4
                Article = General.Pold.GetDataScalar("SELECT ARTICLE FROM NOMENCLATURE WHERE COMPOSANT = '" & TargetDatarow("ARTICLE").ToString.Replace("'", "''") & "' ORDER BY SOUS_ORDRE")
                SousOrdre = General.Pold.GetDataScalar("SELECT SOUS_ORDRE FROM NOMENCLATURE WHERE COMPOSANT = '" & TargetDatarow("ARTICLE").ToString.Replace("'", "''") & "' ORDER BY SOUS_ORDRE")
        End Select
        IndexCursor = SousOrdre

        ' Rows of the same article after the slot move down by the number of moved rows, and the
        ' moved rows take the freed numbers. With a target SOUS_ORDRE of 5, destination 1 and two
        ' rows, the slot is 4, rows from 5 upward shift by 2, and the moved rows get 5 and 6.
        General.Pold.ExecuteQuery("UPDATE NOMENCLATURE SET SOUS_ORDRE += " & MoveDatarows.Count.ToString & " WHERE ARTICLE = '" & Article.Replace("'", "''") & "' AND SOUS_ORDRE > " & SousOrdre.ToString)
        For Each Dr As DataRow In MoveDatarows
            SousOrdre += 1
            Dr("ARTICLE") = Article
            Dr("SOUS_ORDRE") = SousOrdre
            General.Pold.SaveDataRow(Dr)
        Next
        Article = P.Pol.ReplaceAccodance(P.CurrentDr, "{ARTICLE.ARTICLE}")
        General.Pold.ExecuteQuery("EXEC Arbo_Chargement '" & Article.Replace("'", "''") & "'", , 0)

        ' IndexCursor, the slot taken before numbering, is used as the row index of the new
        ' current cell.
        P.CurrentCell = GetCellByRowColum(P, IndexCursor, P.CurrentCell.Column)
        P.Pol.RefreshDatas()
        P.Pol.DontSaveNewValue = True
    End Sub
    ''' <summary>
    ''' SERA BIENTOT OBSOLETE
    ''' </summary>
    Private Sub ObsoleteDragDropLG_GLOBALE(P As PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short)
        Dim Ligne As Integer = TargetDatarow("LIGNE") + IIf(TargetDestination = 1, -1, 0)
        General.Pold.ExecuteQuery("UPDATE LG_GLOBALE SET LIGNE += " & MoveDatarows.Count.ToString & " WHERE ID_ET = '" & TargetDatarow("ID_ET").ToString.Replace("'", "''") & "' AND LIGNE > " & Ligne.ToString)
        For Each Dr As DataRow In MoveDatarows
            Ligne += 1
            Dr("LIGNE") = Ligne
            General.Pold.SaveDataRow(Dr)
        Next
        P.CurrentCell = GetCellByRowColum(P, Ligne, P.CurrentCell.Column)
        P.Pol.RefreshDatas()
    End Sub
    ''' <summary>
    ''' A named action from the grid calls the customer method of that name with Kind "Action", the
    ''' current row and no value; an empty name does nothing.
    ''' </summary>
    Private Sub P_ExecPersoFunction(Name As String) Handles P.ExecPersoFunction
        If Name <> "" Then
            ExecutePersoDLL(Name, Nothing, "Action", P.CurrentDatarow)
        End If

    End Sub


    ''' <summary>
    ''' Copies "Fonction perso.dll" from the folder set in the parameter into the startup folder
    ''' when the copy there is missing or older, then loads the copy and keeps its first type named
    ''' PERSO, in any case, as TPerso. Load errors are swallowed and leave TPerso Nothing. Without
    ''' the source file, App.VerifPersoFunctions runs instead and this method loads nothing.
    ''' </summary>
    Private Sub GetPerso()
        Dim dll As String = System.Windows.Forms.Application.StartupPath & "\Fonction Perso.DLL"
        Dim Exe As String = General.Pold.GetParameter("Répertoire Fonction Perso .NET9", "") & "\Fonction perso.dll"
        If File.Exists(Exe) Then
            If File.Exists((dll)) Then
                If File.GetLastWriteTime(Exe) > File.GetLastWriteTime(dll) Then
                    File.Copy(Exe, dll, True)
                End If
            Else
                File.Copy(Exe, dll)
            End If
            Exe = dll
            If File.Exists((Exe)) Then
                Try
                    ' Only the types of the assembly's first module are searched.
                    Dim t() As Type = System.Reflection.Assembly.LoadFrom(Exe).GetModules()(0).GetTypes
                    Dim ty As Type = Nothing
                    For Each t1 As Type In t
                        If t1.Name.ToUpper() = "PERSO" Then
                            ty = t1 : Exit For
                        End If
                    Next
                    If ty Is Nothing Then Return
                    TPerso = ty
                Catch
                End Try
            End If
        Else
            App.VerifPersoFunctions()
        End If
    End Sub
    ''' <summary>
    ''' Set by GetPerso on a background task; it stays Nothing until then, or when no PERSO type is
    ''' found.
    ''' </summary>
    Private TPerso As Type
    ''' <summary>
    ''' Runs the public method Name of the customer type PERSO when it has one, with as many of
    ''' (Value, Kind, Dr) as it takes; a ByRef first parameter sends Value back changed. Without
    ''' PERSO or without that method nothing happens.
    ''' </summary>
    Private Sub ExecutePersoDLL(Name As String, ByRef Value As Object, Kind As String, Dr As DataRow)
        If TPerso Is Nothing Then Exit Sub
        Try
            ' The lookup ignores case and accepts public static and instance methods; an instance
            ' method gets a fresh PERSO object on every call. A method with more than three
            ' parameters is skipped.
            Dim M As Reflection.MethodInfo = TPerso.GetMethod(Name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.IgnoreCase)
            If M Is Nothing OrElse M.GetParameters.Length > 3 Then Exit Sub
            ' The argument list is cut to the parameter count: a method with two parameters
            ' receives Value and Kind, and one with none receives nothing.
            Dim Args() As Object = New Object() {Value, Kind, Dr}.Take(M.GetParameters.Length).ToArray
            M.Invoke(If(M.IsStatic, Nothing, Activator.CreateInstance(TPerso)), Args)
            ' MethodInfo.Invoke writes ByRef results back into the array, so Args(0) carries the
            ' hook's change of Value back to the caller.
            If Args.Length > 0 Then Value = Args(0)
        Catch ex As Exception
            ' Exceptions thrown inside the hook arrive wrapped by Invoke, so the inner message is
            ' shown when there is one.
            PolyMessage("Erreur dans la fonction personnalisée " & Name & " : " & If(ex.InnerException, ex).Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only when connected to one given database on one of two server names. The export text
    ''' holds "TABLE#query" blocks, each ended by CRLF GO CRLF. Each query fills a DataTable named
    ''' after the part before "#". The whole DataSet is written with its schema to Temp and uploaded
    ''' by FTP, under a name that carries the version with its dots turned into underscores.
    ''' </summary>
    Private Sub UploadXmlDataForSequoia()
        If Not (General.Pold.Database = "SQPX_BASE" And (General.Pold.Server = "DBSERVER01\SQL2022" Or General.Pold.Server = "192.168.10.50\SQL2022")) Then
            PolyMessage("Vous devez être sur dbserver01 SQPX_BASE", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Dim ds As New DataSet()
        Dim dt As DataTable
        Dim query As String
        Dim dstxt As String = "SYS_LISTE_ET#SELECT * FROM SYS_LISTE_ET WHERE SYS_LISTE_ET LIKE 'PolyQueryEditor%' OR SYS_LISTE_ET LIKE 'Flash%'" & vbCrLf & "GO" & vbCrLf &
            "SYS_LISTE#SELECT * FROM SYS_LISTE WHERE SYS_LISTE LIKE 'PolyQueryEditor%' OR SYS_LISTE LIKE 'Flash%'" & vbCrLf & "GO" & vbCrLf &
            "SYS_COULEUR#SELECT * FROM SYS_COULEUR " & " WHERE UTILISATEUR LIKE '__MODELE__%'" & vbCrLf & "GO" & vbCrLf

        ' Each pass takes the text before the first separator, then drops that text plus 4
        ' characters (CRLF and "GO"); the leftover CRLF is removed by Trim on the next pass. The
        ' loop ends when only the final CRLF remains and IndexOf returns -1.
        While dstxt.IndexOf(vbCrLf & "GO" & vbCrLf) > 0
            query = dstxt.Substring(0, dstxt.IndexOf(vbCrLf & "GO" & vbCrLf)).Trim
            If query <> "" Then
                dt = General.Pold.GetDataQuery(query.Split("#"c)(1))
                dt.TableName = query.Split("#"c)(0)
                ds.Tables.Add(dt)
            End If
            dstxt = dstxt.Substring(dstxt.IndexOf(vbCrLf & "GO" & vbCrLf) + 4)
        End While
        ds.WriteXml(Application.StartupPath & "\Temp\" & "UpdateDataForSequoia.xml", XmlWriteMode.WriteSchema)
        My.Computer.Network.UploadFile(Application.StartupPath & "\Temp\" & "UpdateDataForSequoia.xml",
                                                        "ftp://ftp.files.example/Sequoia_Datas/" &
                                                        "UpdateDataForSequoia_" & General.Version.Replace(".", "_") & ".xml", "<FTP_USER>", "<FTP_PASSWORD>")
        MsgBox("Fichier Transféré sur le site")
    End Sub
    Friend WithEvents Bg_Infocob As System.ComponentModel.BackgroundWorker

    Friend WithEvents Tps_Infocob As Timer
    Private Const Par1 As String = "Infocob: Fichier Echange Infocob Sequoia"
    ''' <summary>
    ''' Resolved on the first tick, then reused for the rest of the session.
    ''' </summary>
    Private _Filename_Infocob As String
    Private Sub Tps_Infocob_Tick(sender As Object, e As EventArgs) Handles Tps_Infocob.Tick
        Tps_Infocob.Stop()
        If _Filename_Infocob = "" Then
            _Filename_Infocob = General.Pold.GetParameter(Par1, "Mes Documents\Transfert Infocob Sequoia.txt")
            ' The whole path is lowercased, and any "mes documents" or "my documents" part is
            ' replaced by the user's Documents folder.
            _Filename_Infocob = _Filename_Infocob.ToLower.Replace("mes documents", My.Computer.FileSystem.SpecialDirectories.MyDocuments).Replace("my documents", My.Computer.FileSystem.SpecialDirectories.MyDocuments)
        End If
        If Not (File.Exists((_Filename_Infocob))) Then
            Tps_Infocob.Start()
            Exit Sub
        End If
        Try
            Me.WindowState = FormWindowState.Maximized
            Me.Activate()
            ' Lines are split on CRLF and any stray CR or LF is then removed, so a file that uses
            ' LF alone yields a single line.
            Dim t() As String = File.ReadAllText(_Filename_Infocob, Encoding.GetEncoding(28591)).Split({vbCrLf}, StringSplitOptions.None)
            For i As Integer = 0 To t.Length - 1
                t(i) = t(i).Replace(vbLf, "").Replace(vbCr, "").Replace(vbCrLf, "").Trim
            Next
            For i As Integer = 3 To t.Length - 1
                If t(i) <> "" AndAlso File.Exists((t(i))) Then
                    Dim Json As String = File.ReadAllText(t(i), Encoding.GetEncoding(28591))
                    General.Pold.ExecuteQuery("EXEC Infocob_Fichier_Entree '" & Json.Replace("'", "''") & "'")
                End If
            Next
            ' An unknown id only raises a status alert. When the id exists but the file has a
            ' single line, reading t(1) throws and the Catch path applies.
            If General.Pold.GetDataScalar("SELECT COUNT(*) FROM POLYMORPHE3 WHERE ID = '" & t(0).Replace("'", "''") & "'") = 0 Then
                PolyStatusAlert("Attention le polymorphe demandé par Infocob " & t(0) & ", n'existe pas")
            Else
                Pols.LoadPolymorphe(t(0), t(1), , If(t.Length > 2, t(2), Nothing))
            End If
            ' Deleted after success. On an exception the error is shown and the file is deleted
            ' too, so it is not read again on the next tick.
            File.Delete((_Filename_Infocob))
        Catch ex As Exception
            PolyStatusAlert("Erreur lors du traitement du fichier Infocob : " & ex.Message)
            Try : File.Delete((_Filename_Infocob)) : Catch : End Try
        End Try
        Tps_Infocob.Start()
    End Sub
    Private Sub Bg_Infocob_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles Bg_Infocob.DoWork
        If Not File.Exists(_Filename_Infocob) Then Exit Sub
        e.Result = "OK"
    End Sub
    ''' <summary>
    ''' When DoWork found no file, Result is not "OK" and only the timer restarts. Otherwise the
    ''' file is handled as in the tick handler, but read with the default encoding, and on an error
    ''' it is left in place.
    ''' </summary>
    Private Sub Bg_Infocob_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Bg_Infocob.RunWorkerCompleted
        If e.Result <> "OK" Then
            Tps_Infocob.Start()
            Exit Sub
        End If
        Try
            Me.WindowState = FormWindowState.Maximized
            Me.Activate()
            Dim t() As String = My.Computer.FileSystem.ReadAllText(_Filename_Infocob).Split({vbCrLf}, StringSplitOptions.None)
            For i As Integer = 0 To t.Length - 1
                t(i) = t(i).Replace(vbLf, "").Replace(vbCr, "").Replace(vbCrLf, "").Trim
            Next
            For i As Integer = 3 To t.Length - 1
                If t(i) <> "" AndAlso File.Exists((t(i))) Then
                    Dim Json As String = My.Computer.FileSystem.ReadAllText(t(i), System.Text.Encoding.Default)
                    General.Pold.ExecuteQuery("EXEC Infocob_Fichier_Entree '" & Json.Replace("'", "''") & "'")
                End If
            Next
            If General.Pold.GetDataScalar("SELECT COUNT(*) FROM POLYMORPHE3 WHERE ID = '" & t(0).Replace("'", "''") & "'") = 0 Then
                PolyStatusAlert("Attention le polymorphe demandé par Infocob " & t(0) & ", n'existe pas")
            Else
                Pols.LoadPolymorphe(t(0), t(1), , If(t.Length > 2, t(2), Nothing))
            End If
            File.Delete((_Filename_Infocob))
        Catch ex As Exception
        End Try
        Tps_Infocob.Start()
    End Sub
    ''' <summary>
    ''' When an extra desktop is activated, its first control, the Polymorphes added by NewDeskTop,
    ''' becomes the shared Pols, so global actions target the active window.
    ''' </summary>
    Private Sub DeskTopActivaded(sender As Object, e As EventArgs) Handles Me.Activated
        If sender.Controls(0) Is Nothing Then Exit Sub
        GlobalFunctions.Pols = sender.controls(0)
    End Sub
    ''' <summary>
    ''' Opens another window that hosts its own Polymorphes. With more than one screen, it is moved
    ''' past the first screen's width before being maximized, so it maximizes on the screen holding
    ''' that position. Its Activated handler and its LPols entry make it a target like the main
    ''' window.
    ''' </summary>
    Private Sub NewDeskTop()
        Dim UnNewDeskTop As New Form With {.Text = "Séquoia, Polymomrphic'Xpérience"}
        Dim P6 As New Polymorphes
        P6.Init()
        P6.Dock = DockStyle.Fill
        UnNewDeskTop.Controls.Add(P6)
        UnNewDeskTop.Show()
        If Screen.AllScreens.Length > 1 Then UnNewDeskTop.Left = Screen.AllScreens(0).Bounds.Width + 10
        UnNewDeskTop.WindowState = FormWindowState.Maximized
        AddHandler UnNewDeskTop.Activated, AddressOf DeskTopActivaded
        LPols.Add(P6)
    End Sub

    Private Sub SSt_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles SSt.MouseDoubleClick
        If GlobalFunctions._GED Is Nothing Then Exit Sub
        GlobalFunctions._GED.AcceptButton.ToString()
    End Sub

End Class
