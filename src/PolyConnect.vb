Imports SQPZFunctions
Imports SQPZFunctions.Appli

''' <summary>
''' First dialog of the program: lists the connections remembered in the local configuration
''' (server, database, user), adds one through AddConnection, and on OK leaves General.Pold
''' connected with the typed user and password. Offline work: "Mode déconnecté" copies the
''' structure of the selected database to a local server (Disconnect.UpdateDataBaseStructure),
''' and connecting to such a local copy synchronises it with its server (Disconnect.Synchro).
''' </summary>
Public Class PolyConnect
    Inherits BaseForm

    Private Const ConfigKey As String = "PolyConnect/Connexions"
    ''' <summary>
    ''' One entry per connection: server, database, user, Windows authentication. Stored in the
    ''' configuration as fields joined by "¶" and entries joined by "¦", last used first.
    ''' </summary>
    Friend Connections As New List(Of String())

    Public Sub New()
        InitializeComponent()
        DontSavePosition = True
        StartPosition = FormStartPosition.CenterScreen
        For Each S As String In CStr(App.GetConfigElement(ConfigKey, "")).Split("¦"c)
            Dim C() As String = S.Split("¶"c)
            If C.Length = 4 Then Connections.Add(C)
        Next
        LoadList()
    End Sub

    Private Sub LoadList()
        LstConnections.Items.Clear()
        For Each C As String() In Connections
            LstConnections.Items.Add(C(1).Replace("SQPX_", "") & " - serveur : " & C(0) & If(CBool(C(3)), " (connexion approuvée)", ""))
        Next
        If LstConnections.Items.Count > 0 Then LstConnections.SelectedIndex = 0
    End Sub

    Private Sub LstConnections_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstConnections.SelectedIndexChanged
        If LstConnections.SelectedIndex < 0 Then Exit Sub
        Dim C As String() = Connections(LstConnections.SelectedIndex)
        TxtUser.Text = C(2)
        TxtPwd.Text = ""
        TxtUser.Enabled = Not CBool(C(3))
        TxtPwd.Enabled = TxtUser.Enabled
    End Sub

    Private Sub PolyConnect_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If TxtUser.Text = "" Then TxtUser.Focus() Else TxtPwd.Focus()
    End Sub

    ''' <summary>
    ''' Logs in; on success General.Pold is the new connection and it is remembered first in the
    ''' list. A refused login leaves General.Pold as it was and says so.
    ''' </summary>
    Public Function Connect(Server As String, Database As String, User As String, Password As String, Optional Windows As Boolean = False) As Boolean
        Dim P As PolyData = Nothing, Reason As String = ""
        Try
            P = New PolyData(Server, Database, If(Windows, "", User), If(Windows, "", Password), False)
            Reason = General.Isnull(P.LastError, "")
        Catch ex As Exception
            Reason = ex.Message
        End Try
        If P Is Nothing OrElse General.Isnull(P.Username, "") = "" Then
            PolyMessage("Connexion refusée à la base " & Database & " du serveur " & Server & "." & vbCrLf &
                        "Vérifiez l'utilisateur et le mot de passe." & If(Reason <> "", vbCrLf & Reason, ""),
                        "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return False
        End If
        General.Pold = P
        Remember({Server, Database, User, Windows.ToString})
        Return True
    End Function

    Private Sub Remember(C As String())
        Connections.RemoveAll(Function(x) String.Compare(x(0), C(0), True) = 0 AndAlso String.Compare(x(1), C(1), True) = 0)
        Connections.Insert(0, C)
        App.SetConfigElement(ConfigKey, String.Join("¦", Connections.Select(Function(x) String.Join("¶", x))))
        App.SaveConfig()
        LoadList()
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        If LstConnections.SelectedIndex < 0 Then
            PolyMessage("Sélectionnez une connexion ou créez-en une nouvelle.", "Séquoia PX.NET")
            Exit Sub
        End If
        Dim C As String() = Connections(LstConnections.SelectedIndex)
        If Not Connect(C(0), C(1), TxtUser.Text, TxtPwd.Text, CBool(C(3))) Then
            TxtPwd.SelectAll()
            TxtPwd.Focus()
            Exit Sub
        End If
        Synchronize()
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        Dim Adc As New AddConnection
        If Adc.ShowDialog() = DialogResult.OK AndAlso General.Isnull(Adc.Pg.SelectedValue, "") <> "" _
            AndAlso Connect(Adc.Pg_Base.SelectedValue, Adc.Pg.SelectedValue, Adc.TxtUser.Text, Adc.TxtPwd.Text, Adc.ChWinConnection.Checked) Then
            Adc.Dispose()
            Synchronize()
            Exit Sub
        End If
        Adc.Dispose()
    End Sub

    ''' <summary>
    ''' A local copy (local server, 'Disconnect' parameter naming its server) is brought up to date
    ''' before the window opens; for any other connection Synchro does nothing.
    ''' </summary>
    Private Sub Synchronize()
        GlobalFunctions.Pold = General.Pold
        Disconnect.Synchro()
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Prepares offline work on the selected connection: creates its database on a local server
    ''' chosen in AddConnection, copies the structure there, records the server in the copy's
    ''' 'Disconnect' parameter and remembers the local connection.
    ''' </summary>
    Private Sub BtnDisconnect_Click(sender As Object, e As EventArgs) Handles BtnDisconnect.Click
        If LstConnections.SelectedIndex < 0 Then
            PolyMessage("Sélectionnez la connexion au serveur à copier sur ce poste.", "Séquoia PX.NET")
            Exit Sub
        End If
        Dim C As String() = Connections(LstConnections.SelectedIndex)
        Dim PoldServer As New PolyData(C(0), C(1), If(CBool(C(3)), "", TxtUser.Text), If(CBool(C(3)), "", TxtPwd.Text), False)
        If General.Isnull(PoldServer.Username, "") = "" Then
            PolyMessage("Connexion refusée au serveur " & C(0) & ", vérifiez l'utilisateur et le mot de passe.", "Séquoia PX.NET")
            Exit Sub
        End If
        Dim Adc As New AddConnection With {.PrepareDisconnect = True}
        If Adc.ShowDialog() <> DialogResult.OK OrElse General.Isnull(Adc.Pg_Base.SelectedValue, "") = "" Then
            Adc.Dispose()
            Exit Sub
        End If
        Dim LocalServer As String = Adc.Pg_Base.SelectedValue
        Dim Windows As Boolean = Adc.ChWinConnection.Checked
        Dim User As String = If(Windows, "", Adc.TxtUser.Text)
        Dim Pwd As String = If(Windows, "", Adc.TxtPwd.Text)
        Adc.Dispose()
        Dim PoldMaster As New PolyData(LocalServer, "master", User, Pwd, False)
        If General.Isnull(PoldMaster.Username, "") = "" Then
            PolyMessage("Connexion refusée au serveur local " & LocalServer & ".", "Séquoia PX.NET")
            Exit Sub
        End If
        ' Fails harmlessly when the copy already exists: its structure is then completed.
        PoldMaster.ExecuteQuery("CREATE DATABASE [" & C(1).Replace("]", "]]") & "]", False, 0)
        Dim PoldLocal As New PolyData(LocalServer, C(1), User, Pwd, False)
        If General.Isnull(PoldLocal.Username, "") = "" Then
            PolyMessage("La base " & C(1) & " n'a pas pu être créée sur " & LocalServer & "." & vbCrLf & PoldMaster.LastError, "Séquoia PX.NET")
            Exit Sub
        End If
        ' Disconnect.CreateTable reads the server's structure through Pold.
        GlobalFunctions.Pold = PoldServer
        Disconnect.UpdateDataBaseStructure(PoldServer, PoldLocal, C(0))
        Dim Dt As DataTable = PoldLocal.GetDataQuery("SELECT SYS_PARAMETRE, VALEUR FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = 'Disconnect'", "SYS_PARAMETRE", False, False, False, Nothing, 30000, False, False)
        If Dt IsNot Nothing Then
            If Dt.Rows.Count = 0 Then Dt.Rows.Add({"Disconnect"})
            Dt.Rows(0)("VALEUR") = C(0)
            PoldLocal.SaveDataRow(Dt.Rows(0), True, "")
        End If
        General.Pold = PoldLocal
        Remember({LocalServer, C(1), User, Windows.ToString})
        PolyMessage("La copie locale de " & C(1) & " est prête sur " & LocalServer & "." & vbCrLf &
                    "Connectez-vous y pour travailler en mode déconnecté : elle sera synchronisée avec " & C(0) & " à chaque connexion.", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

End Class
