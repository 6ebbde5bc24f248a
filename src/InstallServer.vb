Imports Microsoft.Data.Sql
Imports Microsoft.Data.SqlClient

''' <summary>
''' Opened by AddConnection's "+": creates a database on the chosen SQL Server with its sa password.
''' After OK, Server, TxtPwd1 and TxtDataBaseName hold what AddConnection selects.
''' </summary>
Public Class InstallServer
    Inherits BaseForm

    Public Adc As AddConnection
    ''' <summary>
    ''' Set only after the database has been created; before that it stays "".
    ''' </summary>
    Public Server As String = ""

    Public Sub New()
        InitializeComponent()
        DontSavePosition = True
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' Fills the server list from a SqlDataSourceEnumerator table (column 0 server, column 1 instance).
    ''' </summary>
    Public Sub LoadServerList(Servers As DataTable)
        CbServer.Items.Clear()
        For Each Dr As DataRow In Servers.Rows
            ' A named instance gives "SERVER\INSTANCE" and a default instance gives the server
            ' alone; e.g. the row (PC1, SQLEXPRESS) gives PC1\SQLEXPRESS.
            CbServer.Items.Add(Dr(0).ToString & If(General.Isnull(Dr(1), "") = "", "", "\" & Dr(1).ToString))
        Next
        ' A server already typed in the box is kept.
        If CbServer.Text = "" AndAlso CbServer.Items.Count > 0 Then CbServer.SelectedIndex = 0
    End Sub

    Private Sub BtnRefresh_Click(sender As Object, e As EventArgs) Handles BtnRefresh.Click
        Cursor = Cursors.WaitCursor
        Try
            ' Enumeration waits for network replies and can take several seconds, hence the wait
            ' cursor; any error is shown rather than thrown.
            LoadServerList(SqlDataSourceEnumerator.Instance.GetDataSources())
        Catch ex As Exception
            PolyMessage(ex.Message, "Séquoia PX.NET")
        End Try
        Cursor = Cursors.Default
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        Dim Name As String = TxtDataBaseName.Text.Trim
        ' The password confirmation is checked only once all three fields are filled.
        If CbServer.Text.Trim = "" OrElse Name = "" OrElse TxtPwd1.Text = "" Then
            PolyMessage("Renseignez le serveur, le mot de passe sa et le nom de la base de données.", "Séquoia PX.NET")
            Exit Sub
        End If
        If TxtPwd1.Text <> TxtPwd2.Text Then
            PolyMessage("La confirmation du mot de passe ne correspond pas.", "Séquoia PX.NET")
            Exit Sub
        End If
        ' AddConnection lists only the databases named SQPX… or SQPR….
        If Not Name.ToUpper.StartsWith("SQPX") AndAlso Not Name.ToUpper.StartsWith("SQPR") Then Name = "SQPX_" & Name
        ' CREATE DATABASE runs from master, with the sa login and the password typed.
        Dim Csb As New SqlConnectionStringBuilder With {.DataSource = CbServer.Text.Trim, .InitialCatalog = "master", .UserID = "sa", .Password = TxtPwd1.Text}
        Cursor = Cursors.WaitCursor
        Try
            Using Cnx As New SqlConnection(Csb.ConnectionString)
                Cnx.Open()
                ' The name is bracket-quoted with every "]" doubled, so "a]b" becomes [SQPX_a]]b]
                ' and cannot end the identifier early.
                Using Cmd As New SqlCommand("CREATE DATABASE [" & Name.Replace("]", "]]") & "]", Cnx)
                    Cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            ' On failure the dialog stays open for another try.
            Cursor = Cursors.Default
            PolyMessage("Création de la base de données impossible : " & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Cursor = Cursors.Default
        Server = CbServer.Text.Trim
        ' The caller reads the prefixed name back, e.g. "SQPX_Compta" when "Compta" was typed.
        TxtDataBaseName.Text = Name
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

End Class
