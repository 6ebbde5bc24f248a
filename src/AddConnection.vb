' A dialog for choosing a SQL Server instance and a database. On load, a background task
' enumerates visible SQL Server instances into a ";"-separated list and remembers the first one.
' Meanwhile a timer polls the shared ListIsLoaded flag and fills the server combo once the search
' ends or the user starts typing. Entering the database grid builds a connection string and lists
' databases from master. When PrepareDisconnect is set, only servers that Disconnect.ServerIsLocal
' accepts, and only the master database, are offered.
Imports Microsoft.Data
Imports Microsoft.Data.Sql
Imports Microsoft.Data.SqlClient
Imports SQPZFunctions

Public Class AddConnection
    Friend _Pwd As String
    Dim List As String
    ''' <summary>
    ''' Holds the first server added to List; Tps_Tick selects it as the default.
    ''' </summary>
    Dim First As String = ""
    ''' <summary>
    ''' Written by the background task, by its Catch and by Tps_Tick; the timer keeps polling until
    ''' it is True.
    ''' </summary>
    Dim ListIsLoaded As Boolean = False
    Dim PgBaseTextChanged As Boolean = False
    Public PrepareDisconnect As Boolean = False
    ''' <summary>
    ''' Set while the installer dialog exists, so a search that finishes later can pass it the
    ''' server table too.
    ''' </summary>
    Dim Ads As InstallServer
    Dim DtServers As DataTable
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        Me.DontSavePosition = True
        Me.StartPosition = FormStartPosition.CenterScreen

        ' List is still Nothing here, so the null-conditional passes Nothing and the combo starts
        ' without a server list.
        GlobalPolymorphe.LoadComboList(Pg_Base, Nothing, List?.Substring(0, List.Length - 1), False, False, Pg_Base.Width, 400, "")
    End Sub
    Private Sub AddConnection_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.BtnOk.Enabled = False

        Task.Run(Sub()

                     Try
                     DtServers = SqlDataSourceEnumerator.Instance.GetDataSources()


                     Dim Result As String
                     ' If the user began typing before enumeration returned, Tps_Tick has already
                     ' set the flag, so the list is never built and BtnAddServer stays as it was.
                     If Not ListIsLoaded Then
                         ' Entries are separated by ";" and each one ends with one. Tps_Tick trims
                         ' the trailing ";", so "LIST:A;B;" becomes "LIST:A;B".
                         List = "LIST:"
                         For Each dr As DataRow In DtServers.Rows
                             ' For example, a row ("SRV", "SQLEXPRESS") gives "SRV\SQLEXPRESS",
                             ' while a row with a null or empty instance gives just "SRV".
                             Result = dr(0) + If(General.Isnull(dr(1), "") = "", "", "\" + dr(1))

                             If PrepareDisconnect And Disconnect.ServerIsLocal(Result) Then
                                 If First = "" Then
                                     First = Result
                                 End If
                                 List &= Result & ";"
                             ElseIf Not PrepareDisconnect Then
                                 If First = "" Then
                                     First = Result
                                 End If
                                 List &= Result & ";"

                             End If
                         Next
                         ' The installer's controls and BtnAddServer belong to the UI thread, so
                         ' this work is marshalled there from the task.
                         Me.Invoke(New MethodInvoker(Sub()
                         If Not Ads Is Nothing Then
                             Ads.LoadServerList(DtServers)
                             Ads.BtnRefresh.Enabled = True
                         End If
                         ListIsLoaded = True
                         Me.BtnAddServer.Enabled = True
                         End Sub))
                     End If
                     Catch
                         ' When the search fails, the timer stops waiting and loads what was found.
                         ListIsLoaded = True
                     End Try
                 End Sub)
        Tps.Start()

        Pg_Base.Focus()
    End Sub

    Private Sub Pg_Enter(sender As Object, e As EventArgs) Handles Pg.Enter

        ' Does nothing until a server is chosen and there is either a user name or Windows
        ' authentication.
        If General.Isnull(Pg_Base.SelectedValue, "") = "" Or (TxtUser.Text = "" And Not ChWinConnection.Checked) Then
            Exit Sub
        End If

        Dim PgBaseSel As String = Pg_Base.SelectedValue

        Dim st As String
        Try
            Dim Csb As New SqlConnectionStringBuilder()
            If ChWinConnection.Checked Then

                ' Windows authentication uses a trusted connection; the other branch sends the
                ' typed user name and password instead.
                Csb("Server") = PgBaseSel
                Csb("Database") = "master"
                Csb("Trusted_Connection") = True

            Else

                Csb("user id") = TxtUser.Text
                Csb("password") = TxtPwd.Text
                Csb("data source") = PgBaseSel
                Csb("initial catalog") = "master"
                Csb("persist security info") = True
                Csb("Encrypt") = False
                Csb("workstation id") = Environment.MachineName
                Csb("packet size") = 4096
            End If
            st = Csb.ConnectionString
            Recup(st)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Nothing, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
    Private Sub Recup(ConnectionString As String)

        Dim Cnx = New SqlConnection(ConnectionString)

        ' With PrepareDisconnect set, only master is returned. Otherwise the query returns names
        ' beginning with SQPX or SQPR, sorted.
        Dim Cmd As SqlCommand = New SqlCommand("SELECT name FROM sysdatabases WHERE name " & If(PrepareDisconnect, "='master'", " LIKE 'SQPX%' OR name LIKE 'SQPR%' ORDER BY 1"), Cnx)
        Cmd.CommandTimeout = 5
        Dim dat As New SqlDataAdapter(Cmd)
        Dim Table As New DataTable

        dat.Fill(Table)

        Dim ListDatabase As String = "LIST:"
        For Each dr As DataRow In Table.Rows
            ' Rows "SQPR2" and "SQPX1" build "LIST:SQPR2|SQPX1|", and the trailing "|" is cut
            ' below.
            ListDatabase += dr(0) + "|"
        Next

        If ListDatabase.EndsWith("|") Then

            ListDatabase = ListDatabase.Substring(0, ListDatabase.Length - 1)

        End If

        GlobalPolymorphe.LoadComboList(Pg, Nothing, ListDatabase, False, False, Pg.Width, 400, "")
        If Table.Rows.Count > 0 Then
            ' Puts the first database found into the grid's value, so OK can be pressed at once.
            Pg.CurrentDt.Rows(0)(0) = Table.Rows(0)(0)
            Me.BtnOk.Enabled = True
        End If

        Pg.Refresh()

    End Sub


    Private Sub Tps_Tick(sender As Object, e As EventArgs) Handles Tps.Tick
        ' Each tick stops the timer and restarts it only while still waiting; toggling Lbl_Wait
        ' makes it blink.
        Tps.Stop()
        If PgBaseTextChanged Then
            ' Setting the flag here also stops the background task from building the list if it
            ' has not started doing so.
            ListIsLoaded = True
            Lbl_Wait.Visible = True
            Lbl_Wait.Text = "Recherche interrompue pour saisie manuelle"
            Exit Sub
        End If
        Lbl_Wait.Visible = Not Lbl_Wait.Visible
        If ListIsLoaded Then
            Lbl_Wait.Visible = True
            Lbl_Wait.Text = "Recherche terminée." & vbCrLf & "Sélectionnez un serveur dans la liste ci-dessous."

            GlobalPolymorphe.LoadComboList(Pg_Base, Nothing, List?.TrimEnd(";"c), False, False, Pg_Base.Width, 400, "")
            Pg_Base.SelectedValue = First
            Pg_Base.Refresh()
            Exit Sub
        End If
        Tps.Start()
    End Sub

    Private Sub ChWinConnection_CheckedChanged(sender As Object, e As EventArgs) Handles ChWinConnection.CheckedChanged
        TxtUser.Enabled = Not ChWinConnection.Checked
        TxtPwd.Enabled = Not ChWinConnection.Checked
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        GlobalFunctions.ShowTV()

    End Sub

    Private Sub Pg_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg.ValueValidate
        BtnOk.Enabled = True
    End Sub

    Private Sub BtnAddServer_Click(sender As Object, e As EventArgs) Handles BtnAddServer.Click
        Ads = New InstallServer

        If Not DtServers Is Nothing Then
            Ads.LoadServerList(DtServers)
        End If
        ' Gives the installer a reference back to this form.
        Ads.Adc = Me
        ' Refresh is usable only once the server search has ended.
        Ads.BtnRefresh.Enabled = ListIsLoaded
        ' A cancelled installer leaves the connection fields as they were.
        If Ads.ShowDialog() <> DialogResult.OK Then
            Ads.Dispose()
            Exit Sub
        End If
        Pg_Base.SelectedValue = Ads.Server
        TxtUser.Text = "sa"
        TxtPwd.Text = Ads.TxtPwd1.Text
        ' Reloads the database list with the installer's server and password before its database
        ' name is selected.
        Pg_Enter(Nothing, Nothing)
        Pg.SelectedValue = Ads.TxtDataBaseName.Text
        BtnOk.Enabled = True
        Pg_Base.Refresh()
        Pg.Refresh()
        Ads.Dispose()
    End Sub

    Private Sub Pg_Base_StartEditCell() Handles Pg_Base.StartEditCell
        ' Any edit of the server cell counts as manual entry and ends the wait on the next tick.
        PgBaseTextChanged = True
    End Sub
End Class
