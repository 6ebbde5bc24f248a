''' <summary>
''' The mail account of the program: the current user's TIERS row (SMTP_USER, SMTP_PWD, E_MAIL), else
''' the SMTP table (UTILISATEUR, MOT_PASSE, SERVEUR, PORT, EXPEDITEUR); server, ports and signature
''' from SYS_PARAMETRE ("Serveur SMTP", "Port SMTP", "SMTP SSL", "Serveur IMAP", "Port IMAP") and the
''' user's config "Signature_Smtp".
''' </summary>
Public Class SmtpImapConnect
    Public Property Server As String = ""
    Public Property Port As Integer = 25
    Public Property EnableSsl As Boolean
    Public Property User As String = ""
    Public Property Password As String = ""
    Public Property From As String = ""
    Public Property ImapServer As String = ""
    Public Property ImapPort As Integer = 993
    Public Property SmtpSignature As String = ""

    ''' <summary>
    ''' Fills the properties in a fixed precedence: the user's TIERS row, then the first SMTP row
    ''' for what is still empty, then parameters; with Pold Nothing the property defaults stay, port
    ''' 25 and IMAP port 993.
    ''' </summary>
    Public Sub New(Pold As PolyData, ForCurrentUser As Boolean)
        If Pold Is Nothing Then Exit Sub
        Dim Dt As DataTable = Nothing
        ' USER is unquoted, so it is the SQL Server function: the row wanted is the one whose
        ' DESIGNATION equals the database user name.
        If ForCurrentUser Then Dt = Pold.GetDataQuery("SELECT SMTP_USER, SMTP_PWD, E_MAIL FROM TIERS WHERE UTILISATEUR_SEQUOIA = 1 AND DESIGNATION = USER AND TYPE = 'Personnel' AND SMTP_USER IS NOT NULL", "", False, False, True, Nothing, 30000, False, False)
        If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
            User = General.Isnull(Dt.Rows(0)("SMTP_USER"), "")
            Password = General.Isnull(Dt.Rows(0)("SMTP_PWD"), "")
            From = General.Isnull(Dt.Rows(0)("E_MAIL"), "")
        End If
        Dim DtSmtp As DataTable = Pold.GetDataQuery("SELECT UTILISATEUR, MOT_PASSE, SERVEUR, PORT, EXPEDITEUR FROM SMTP", "", False, False, True, Nothing, 30000, False, False)
        If DtSmtp IsNot Nothing AndAlso DtSmtp.Rows.Count > 0 Then
            Dim R As DataRow = DtSmtp.Rows(0)
            ' User and Password are replaced together, so the pair always comes from one source.
            If User = "" Then
                User = General.Isnull(R("UTILISATEUR"), "")
                Password = General.Isnull(R("MOT_PASSE"), "")
            End If
            Server = General.Isnull(R("SERVEUR"), "")
            ' TryParse writes 0 when PORT is empty or not a number; the next check turns that 0
            ' back into 25.
            Integer.TryParse(General.Isnull(R("PORT"), "").ToString, Port)
            If From = "" Then From = General.Isnull(R("EXPEDITEUR"), "")
        End If
        If Server = "" Then Server = Pold.GetParameter("Serveur SMTP", "")
        If Port = 0 Then Port = 25
        Dim P As Integer
        If Integer.TryParse(Pold.GetParameter("Port SMTP", ""), P) Then Port = P
        ' The value passed with "SMTP SSL" is "true" only for port 465 or 587, and any result
        ' other than "true", case ignored, leaves SSL off.
        EnableSsl = Pold.GetParameter("SMTP SSL", If(Port = 465 OrElse Port = 587, "true", "false")).ToLower = "true"
        ImapServer = Pold.GetParameter("Serveur IMAP", Server)
        If Integer.TryParse(Pold.GetParameter("Port IMAP", ""), P) Then ImapPort = P
        If From = "" Then From = User
        If ForCurrentUser Then SmtpSignature = General.Isnull(Pold.GetConfig("Signature_Smtp"), "")
    End Sub
End Class
