Imports System.Xml
Imports SQPZFunctions.Appli
Imports Sequoia_PX_NET

' The start path: connection dialog, schema, main menu bar.
<Collection("Database")>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly Db As New TestDatabase
    ''' <summary>
    ''' Field initializers run before the constructor body, so the user's value is saved before it
    ''' is redirected.
    ''' </summary>
    Private ReadOnly ConfigHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")

    ' The local configuration goes to the test folder, not to the user's.
    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Db.Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The tests in the Database collection share these globals, so each is cleared here to
        ' keep a connection, menu object or configuration from reaching the next test.
        GlobalFunctions.Pols = Nothing
        GlobalFunctions.Pold = Nothing
        App.Config = Nothing
        Db.Dispose()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", ConfigHome)
    End Sub

    <Fact>
    Public Sub Init_LoadsTheGeneralMenuIntoPMnu()
        ' The General menu is reduced to a single action, so Single() below fails if Init loads
        ' any other row or none.
        Db.Pd.ExecuteQuery("UPDATE POLYMENU3 SET XML = '<polymenus><actions title=""Tiers"" /></polymenus>' WHERE ID = 'General'")
        GlobalFunctions.Pold = Db.Pd
        Using P As New Polymorphes
            GlobalFunctions.Pols = P
            P.Init()
            Assert.Equal("General", P.PMnu.Id)
            Assert.Equal("Tiers", P.PMnu.DtMenu.Rows.Cast(Of DataRow).Single()("TITLE"))
            Assert.Equal("XD", GlobalFunctions.DtXD.Rows(0)("ID"))
        End Using
    End Sub

    <Fact>
    Public Sub Connect_RemembersTheConnectionFirst()
        Using Pc As New PolyConnect
            ' Connect returns True on a successful login and records the connection in the
            ' configuration.
            Assert.True(Pc.Connect("127.0.0.1", "SQPX_TEST", "sa", "Secret1"))
        End Using
        ' The login was "sa", yet the connection is expected to report "dbo".
        Assert.Equal("dbo", General.Pold.Username)
        ' With no configuration held in memory, the new dialog shows only what the first one
        ' stored.
        App.Config = Nothing
        Using Pc As New PolyConnect
            ' A remembered connection is four strings: server, database, user and a flag. The
            ' password is not among them, so its box comes back empty.
            Assert.Equal({"127.0.0.1", "SQPX_TEST", "sa", "False"}, Pc.Connections(0))
            Assert.Equal("sa", Pc.TxtUser.Text)
            Assert.Equal("", Pc.TxtPwd.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NewConnectionConnectsToTheServerNameTypedInItsCell()
        ' The new-connection dialog is answered once as the user would: a server name typed into its cell and Tab, the login,
        ' the database list, Ok; a message box it shows is closed.
        Dim Answered As Boolean
        ' Idle fires whenever the UI message loop empties, including inside modal dialogs, so this
        ' handler can answer them. It closes any open message box, then acts once, after the
        ' new-connection dialog's wait label reports that the search has finished.
        Dim Answer As EventHandler = Sub()
                                         Windows.Forms.Application.OpenForms.OfType(Of PolyMsg).FirstOrDefault?.BtnOk.PerformClick()
                                         Dim Adc As AddConnection = Windows.Forms.Application.OpenForms.OfType(Of AddConnection).FirstOrDefault
                                         ' Answered keeps later Idle events from typing into the
                                         ' dialog a second time.
                                         If Answered OrElse Adc Is Nothing OrElse Not Adc.Lbl_Wait.Text.StartsWith("Recherche terminée") Then Return
                                         Answered = True
                                         Adc.Pg_Base.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Adc.Pg_Base, 0, 0)
                                         GlobalPolymorphe.EditCell(Adc.Pg_Base, "localhost")
                                         ' Tab ends the cell edit the way the keyboard would, so
                                         ' the typed name is taken as the server.
                                         Adc.Pg_Base.CmdKey(Nothing, Windows.Forms.Keys.Tab)
                                         Adc.TxtUser.Text = "sa"
                                         Adc.TxtPwd.Text = "Secret1"
                                         Adc.Pg.Select()
                                         Adc.BtnOk.PerformClick()
                                         ' If Ok did not close the dialog, it is cancelled so the
                                         ' modal loop ends and the assertion reports the failure
                                         ' instead of the test hanging.
                                         If Adc.DialogResult = Windows.Forms.DialogResult.None Then Adc.DialogResult = Windows.Forms.DialogResult.Cancel
                                     End Sub
        AddHandler Windows.Forms.Application.Idle, Answer
        Try
            Using Pc As New PolyConnect
                Pc.Show()
                Pc.BtnAdd.PerformClick()
            End Using
            Assert.Equal({"localhost", "SQPX_TEST"}, {General.Pold.Server, General.Pold.Database})
        Finally
            ' Removed in Finally so the handler cannot act on dialogs opened by later tests.
            RemoveHandler Windows.Forms.Application.Idle, Answer
        End Try
    End Sub

    ' The installer of a new server, cancelled after a password was typed in it, leaves the connection's fields as they were.
    <Fact>
    Public Sub NewConnectionKeepsItsFieldsWhenTheInstallerIsCancelled()
        ' The action given types a password into the installer. The assertions then check that it
        ' reached neither the connection's password box nor the Ok button's state.
        Using Adc As New AddConnection, Closer = ActionTests.CloseWhenShown(Of InstallServer)(Sub(F) F.TxtPwd1.Text = "Secret1")
            Adc.Show()
            Adc.BtnAddServer.PerformClick()
            Assert.Equal("", Adc.TxtPwd.Text)
            Assert.False(Adc.BtnOk.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub OfflineCopyOnThisMachineIsSynchronisedAtConnection()
        Call New PolyData("SRVTEST", "master", "sa", "Secret1", False).ExecuteQuery("CREATE DATABASE SQPX_NOMADE", True)
        Dim PoldServer As New PolyData("SRVTEST", "SQPX_NOMADE", "sa", "Secret1", False)
        General.Pold = PoldServer
        ' Update_DataBase works on General.Pold, so Pold is pointed at the server copy first to
        ' give it the schema.
        App.Update_DataBase()
        ' The synchronisation steps run in ORDRE order. Step 1 substitutes the row's FILTRE into
        ' {FILTRE}, so 'faite' becomes "faite le soir". Step 2 substitutes the server into
        ' {SERVEUR} to copy TIERS.
        PoldServer.ExecuteQuery("INSERT SYNCHRO (ID, SENS, ORDRE, SQL, FILTRE) SELECT 'Paramètres', 'Serveur vers local', 1, 'INSERT SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) SELECT ''SYNCHRO'', ''{FILTRE} le soir''', 'faite'", True)
        PoldServer.ExecuteQuery("INSERT SYNCHRO (ID, SENS, ORDRE, SQL, FILTRE) SELECT 'Tiers', 'Serveur vers local', 2, 'INSERT INTO TIERS SELECT * FROM {SERVEUR}.DBO.TIERS', NULL", True)
        PoldServer.ExecuteQuery("INSERT TIERS (TIERS) SELECT 'S1'", True)
        Call New PolyData(Environment.MachineName, "master", "sa", "Secret1", False).ExecuteQuery("CREATE DATABASE SQPX_NOMADE", True)
        Dim PoldLocal As New PolyData(Environment.MachineName, "SQPX_NOMADE", "sa", "Secret1", False)
        GlobalFunctions.Pold = PoldServer
        Disconnect.UpdateDataBaseStructure(PoldServer, PoldLocal, "SRVTEST")
        ' A Disconnect parameter naming SRVTEST marks the local database as that server's offline
        ' copy, and this is what is expected to trigger the synchronisation at login.
        PoldLocal.ExecuteQuery("INSERT SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) SELECT 'Disconnect', 'SRVTEST'", True)
        Using Pc As New PolyConnect
            Assert.True(Pc.Connect(Environment.MachineName, "SQPX_NOMADE", "sa", "Secret1"))
            Pc.TxtPwd.Text = "Secret1"
            Pc.Show()
            Pc.BtnOk.PerformClick()
        End Using
        Assert.Equal("faite le soir", PoldLocal.GetDataScalar("SELECT VALEUR FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = 'SYNCHRO'"))
        Assert.Equal("S1", PoldLocal.GetDataScalar("SELECT TIERS FROM TIERS WHERE TIERS = 'S1'"))
        ' With the server's database gone, the next login opens the local copy as it is, the server's error shown once.
        IO.File.Move(IO.Path.Combine(Db.Folder, "SRVTEST", "SQPX_NOMADE.sqlite"), IO.Path.Combine(Db.Folder, "SQPX_NOMADE.sqlite"))
        Dim Errors As New List(Of String)
        ' Only error messages are collected, so informational messages do not affect the count.
        Dim H As General.MsgEventEventHandler = Sub(s, m) If m.TypeMessage = General.TypeMessage.Err_Message Then Errors.Add(m.Message)
        AddHandler General.MsgEvent, H
        Try
            Using Pc As New PolyConnect
                Pc.TxtPwd.Text = "Secret1"
                Pc.Show()
                Pc.BtnOk.PerformClick()
                ' The login still succeeds on the local copy despite the server error.
                Assert.Equal(Windows.Forms.DialogResult.OK, Pc.DialogResult)
            End Using
        Finally
            RemoveHandler General.MsgEvent, H
        End Try
        ' Single() also requires that the server error is raised exactly once.
        Assert.StartsWith("Cannot open database ""SQPX_NOMADE""", Errors.Single())
        Assert.Equal({Environment.MachineName, "S1"}, {General.Pold.Server, General.Pold.GetDataScalar("SELECT TIERS FROM TIERS WHERE TIERS = 'S1'")})
    End Sub

    <Fact>
    Public Sub LoadData_BuildsOneButtonPerEntryAndShortCutRunsIt()
        ' In the XML, "&amp;" decodes to "&", so the button text is "&Factures", with F as its
        ' access key. The second entry carries subactions but still counts as one entry.
        Db.Pd.ExecuteQuery("INSERT POLYMENU3(ID, XML) SELECT 'Ventes', '<polymenus><actions title=""&amp;Factures"" /><actions title=""Devis""><subactions /></actions></polymenus>'")
        Using M As New PolyMenu
            Dim Run As New List(Of String)
            AddHandler M.Action, Sub(X As XmlElement, Origin As String) Run.Add(X.GetAttribute("title"))
            M.LoadData("Ventes", Nothing, True, True)
            Assert.Equal(2, M.MenuCount)
            Assert.Equal({"&Factures", "Devis"}, M.Controls.OfType(Of Windows.Forms.Button).Select(Function(B) B.Text))
            ' ShortCut returns True and raises Action for the entry whose access key matches.
            Assert.True(M.ShortCut("F"))
            Assert.Equal({"&Factures"}, Run)
            ' No entry has X as its access key, so False is returned and Run stays at one item.
            Assert.False(M.ShortCut("X"))
        End Using
    End Sub

    <Fact>
    Public Sub StartFormatsNumbersWithAPointOnTheUiThread()
        ' The culture is saved before the start changes it. The assertions rely on this saved
        ' culture using a comma as its decimal separator.
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' The connection dialog of the start is answered as the user would.
        Dim Answer As EventHandler = Sub()
                                         Dim Pc As PolyConnect = Windows.Forms.Application.OpenForms.OfType(Of PolyConnect).FirstOrDefault
                                         If Pc IsNot Nothing AndAlso Pc.Connect("127.0.0.1", "SQPX_TEST", "sa", "Secret1") Then Pc.DialogResult = Windows.Forms.DialogResult.OK
                                     End Sub
        AddHandler Windows.Forms.Application.Idle, Answer
        Try
            Using S As New Samarkand
                S.Show()
                Assert.Equal("1,5", (1.5).ToString(Culture))
                ' The start has switched the UI thread to a culture that prints 1.5 with a point.
                Assert.Equal("1.5", (1.5).ToString)
                S.Tps.Dispose()
                ' The form's MsgEvent handler is detached by rebuilding a delegate on the same
                ' instance and method, which RemoveHandler matches. Otherwise the shared event
                ' would keep calling the disposed form.
                RemoveHandler General.MsgEvent, CType([Delegate].CreateDelegate(GetType(General.MsgEventEventHandler), S, "MsgEvent"), General.MsgEventEventHandler)
            End Using
        Finally
            RemoveHandler Windows.Forms.Application.Idle, Answer
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub

    <Fact>
    Public Sub WarningOfTheLibraryIsShownToTheUser()
        Dim Shown As New List(Of String)
        ' A Windows Forms timer ticks on the UI thread even while a message box runs its modal
        ' loop, so it can record and close each PolyMsg.
        Using S As New Samarkand, T As New Windows.Forms.Timer With {.Interval = 200}
            ' The main window's status bar and message handler, as its start joins them.
            GlobalFunctions.StProgress = S.Sst_Progress
            ' The form's handler is joined to the shared event the way the start would join it, so
            ' library messages reach the user.
            Dim H = CType([Delegate].CreateDelegate(GetType(General.MsgEventEventHandler), S, "MsgEvent"), General.MsgEventEventHandler)
            AddHandler General.MsgEvent, H
            AddHandler T.Tick, Sub()
                                   For Each M In Windows.Forms.Application.OpenForms.OfType(Of PolyMsg).ToList
                                       Shown.Add(M.TxtMessage.Text)
                                       M.DialogResult = Windows.Forms.DialogResult.OK
                                   Next
                               End Sub
            T.Start()
            Try
                ' The test database has no PA_Url parameter, so this warning is expected to be the
                ' only message shown.
                SQPZFunctions.PolyReport.EFacture.DownloadInvoices()
            Finally
                RemoveHandler General.MsgEvent, H
            End Try
        End Using
        Assert.Equal({"L'adresse de votre plateforme agréée n'est pas renseignée (paramètre PA_Url)."}, Shown)
    End Sub

End Class
