' Three modules wrap network calls. Http sends GET and POST requests through one shared
' HttpClient, blocking until each answer arrives; Ftp lists and deletes files with FtpWebRequest;
' Mail sends through SmtpClient with the settings an SmtpImapConnect holds and copies IMAP data
' through MailKit into MAIL_IMAP and MAIL_IMAP_DOSSIER via PolyData. Failures surface differently:
' GetStringFromAPI returns "", HttpPost returns text starting "Erreur : ", GetByteFromAPI throws,
' SendMail shows and rethrows, and the IMAP loaders show and stop.
Imports System.Net
Imports System.Net.Http
Imports System.Net.Mail
Imports MailKit
Imports MailKit.Net.Imap

Namespace Web

    Public Module Http

        ''' <summary>
        ''' One client serves every call of the module so connections are reused; the token goes on
        ''' each request rather than on DefaultRequestHeaders, so calls with different tokens never
        ''' share a header. A request lasting over 60 seconds is cancelled and throws.
        ''' </summary>
        Private ReadOnly Client As New HttpClient With {.Timeout = TimeSpan.FromSeconds(60)}

        ''' <summary>
        ''' GET of Url (Bearer Token when given): the answer's text, "" on failure (told through ShowMsg).
        ''' </summary>
        Public Function GetStringFromAPI(Url As String, Token As String) As String
            Try
                Using Req As New HttpRequestMessage(HttpMethod.Get, Url)
                    If Not String.IsNullOrEmpty(Token) Then Req.Headers.Authorization = New Headers.AuthenticationHeaderValue("Bearer", Token)
                    ' ConfigureAwait(False) plus GetResult blocks without resuming on the caller's
                    ' synchronization context, so a call from the UI thread does not deadlock, and
                    ' it rethrows the original exception rather than an AggregateException.
                    Using Resp = Client.SendAsync(Req).ConfigureAwait(False).GetAwaiter.GetResult
                        ' A non-2xx status throws HttpRequestException, so the server's error text
                        ' is discarded and the caller gets "".
                        Resp.EnsureSuccessStatusCode()
                        Return Resp.Content.ReadAsStringAsync.ConfigureAwait(False).GetAwaiter.GetResult
                    End Using
                End Using
            Catch ex As Exception
                General.ShowMsg("Erreur d'appel de " & Url & vbCrLf & ex.Message, General.TypeMessage.Err_Message, Nothing, "Séquoia Px-Pz", 0, "", False)
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' GET of Url as bytes; throws on failure (callers catch).
        ''' </summary>
        Public Function GetByteFromAPI(Url As String) As Byte()
            Using Resp = Client.GetAsync(Url).ConfigureAwait(False).GetAwaiter.GetResult
                Resp.EnsureSuccessStatusCode()
                Return Resp.Content.ReadAsByteArrayAsync.ConfigureAwait(False).GetAwaiter.GetResult
            End Using
        End Function

        ''' <summary>
        ''' POST of a JSON Body (Bearer AccessToken when given): the answer's text, or "Erreur : …".
        ''' </summary>
        Public Function HttpPost(Url As String, Body As String, AccessToken As String) As String
            Try
                Using Req As New HttpRequestMessage(HttpMethod.Post, Url)
                    If Not String.IsNullOrEmpty(AccessToken) Then Req.Headers.Authorization = New Headers.AuthenticationHeaderValue("Bearer", AccessToken)
                    Req.Content = New StringContent(If(Body, ""), Text.Encoding.UTF8, "application/json")
                    Using Resp = Client.SendAsync(Req).ConfigureAwait(False).GetAwaiter.GetResult
                        ' The body is read before the status check so the server's text is kept: a
                        ' 401 gives "Erreur : 401 Unauthorized", a line break, then that text.
                        ' Callers can tell failure only by the prefix.
                        Dim S As String = Resp.Content.ReadAsStringAsync.ConfigureAwait(False).GetAwaiter.GetResult
                        If Not Resp.IsSuccessStatusCode Then Return "Erreur : " & CInt(Resp.StatusCode) & " " & Resp.ReasonPhrase & vbCrLf & S
                        Return S
                    End Using
                End Using
            Catch ex As Exception
                Return "Erreur : " & ex.Message
            End Try
        End Function

    End Module

    Public Module Ftp

        ''' <summary>
        ''' "ftp://host/dir/*.pdf" → the CRLF-separated URLs of the matching files, "" if none.
        ''' </summary>
        Public Function GetFiles(UrlPattern As String, User As String, Pwd As String) As String
            Dim Dir As String = UrlPattern.Substring(0, UrlPattern.LastIndexOf("/") + 1)
            Dim Pattern As String = UrlPattern.Substring(UrlPattern.LastIndexOf("/") + 1).ToLower
            Dim Req As FtpWebRequest = CType(WebRequest.Create(Dir), FtpWebRequest)
            Req.Method = WebRequestMethods.Ftp.ListDirectory
            Req.Credentials = New NetworkCredential(User, Pwd)
            Dim Files As New List(Of String)
            Try
                Using Resp = Req.GetResponse, Sr As New IO.StreamReader(Resp.GetResponseStream)
                    Do While Not Sr.EndOfStream
                        Dim Name As String = Sr.ReadLine.Trim
                        ' Only the last path segment is kept, for servers whose listing includes
                        ' the directory, so Dir & Name forms a single URL.
                        Name = Name.Substring(Name.LastIndexOf("/") + 1)
                        ' VB Like on lower-cased strings, so matching ignores case: "Facture.PDF"
                        ' matches "*.pdf". Like also gives # and [ ] a special meaning.
                        If Name <> "" AndAlso (Pattern = "" OrElse Name.ToLower Like Pattern) Then Files.Add(Dir & Name)
                    Loop
                End Using
            Catch ex As WebException
                General.ShowMsg("Lecture du dossier " & Dir & vbCrLf & ex.Message, General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                Return ""
            End Try
            Return String.Join(vbCrLf, Files)
        End Function

        Public Sub DeleteFile(Url As String, User As String, Pwd As String)
            Dim Req As FtpWebRequest = CType(WebRequest.Create(Url), FtpWebRequest)
            Req.Method = WebRequestMethods.Ftp.DeleteFile
            Req.Credentials = New NetworkCredential(User, Pwd)
            Try
                Req.GetResponse.Close()
            Catch ex As WebException
                General.ShowMsg("Suppression de " & Url & vbCrLf & ex.Message, General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
            End Try
        End Sub

    End Module

    Public Module Mail

        ''' <summary>
        ''' Sends the mail through the account's SMTP server; a failure is told through ShowMsg and rethrown.
        ''' Addresses are separated by ";" or ",".
        ''' </summary>
        Public Sub SendMail(Smtp As SmtpImapConnect, MailTo As String, Subject As String, Body As String, AttachFiles As String(), CC As String, CCI As String,
                            DeliveryReport As Boolean, ReadReceipt As Boolean, Importance As String, IsHtml As Boolean, NoMessage As Boolean)
            Try
                ' Mono's MailMessage.Dispose leaves the attachment files open: the attachments are disposed with it.
                Using M As New MailMessage, Files As AttachmentCollection = M.Attachments
                    ' The sender falls back to User; an address MailAddress cannot parse throws
                    ' FormatException, which the Catch shows and rethrows.
                    M.From = New MailAddress(If(Smtp.From <> "", Smtp.From, Smtp.User))
                    AddAddresses(M.To, MailTo)
                    AddAddresses(M.CC, CC)
                    AddAddresses(M.Bcc, CCI)
                    M.Subject = If(Subject, "")
                    M.Body = If(Body, "")
                    ' HTML is also used when the body, leading spaces ignored, starts with "<": "
                    ' <p>Bonjour</p>" goes out as HTML even with IsHtml False.
                    M.IsBodyHtml = IsHtml OrElse M.Body.TrimStart.StartsWith("<")
                    M.BodyEncoding = Text.Encoding.UTF8
                    M.SubjectEncoding = Text.Encoding.UTF8
                    If DeliveryReport Then M.DeliveryNotificationOptions = DeliveryNotificationOptions.OnSuccess Or DeliveryNotificationOptions.OnFailure
                    If ReadReceipt Then M.Headers.Add("Disposition-Notification-To", M.From.Address)
                    ' French, English or digit forms are accepted; anything else, such as
                    ' "normale" or "1", keeps the Normal default.
                    Select Case If(Importance, "").ToLower
                        Case "haute", "high", "2" : M.Priority = MailPriority.High
                        Case "basse", "low", "0" : M.Priority = MailPriority.Low
                    End Select
                    If AttachFiles IsNot Nothing Then
                        For Each F In AttachFiles
                            ' Empty entries are skipped; a path that does not exist throws in the
                            ' Attachment constructor and nothing is sent.
                            If Not String.IsNullOrEmpty(F) Then M.Attachments.Add(New Attachment(F))
                        Next
                    End If
                    Using C As New SmtpClient(Smtp.Server, Smtp.Port)
                        C.EnableSsl = Smtp.EnableSsl
                        If Smtp.User <> "" Then C.Credentials = New NetworkCredential(Smtp.User, Smtp.Password)
                        C.Send(M)
                    End Using
                End Using
            Catch ex As Exception
                If Not NoMessage Then General.ShowMsg("Erreur d'envoi du mail à " & MailTo & vbCrLf & ex.Message, General.TypeMessage.Err_Message, Nothing, "Séquoia Px-Pz", 0, "", False)
                ' Throw keeps the original stack; NoMessage only suppresses the message, never the
                ' exception.
                Throw
            End Try
        End Sub

        Private Sub AddAddresses(List As MailAddressCollection, Addresses As String)
            If String.IsNullOrEmpty(Addresses) Then Exit Sub
            For Each A In Addresses.Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                If A.Trim <> "" Then List.Add(A.Trim)
            Next
        End Sub

        Private Function OpenImap(Imap As SmtpImapConnect) As ImapClient
            Dim C As New ImapClient
            ' SecureSocketOptions.Auto picks SSL on connect for port 993 and STARTTLS when offered
            ' on other ports. The caller owns the returned client and must dispose it.
            C.Connect(Imap.ImapServer, Imap.ImapPort, MailKit.Security.SecureSocketOptions.Auto)
            C.Authenticate(Imap.User, Imap.Password)
            Return C
        End Function

        ''' <summary>
        ''' Copies the new mails of the inbox (UID above the user's config "Imap_LastUid") into table MAIL_IMAP.
        ''' </summary>
        Public Sub LoadImapMails(Pold As PolyData, Imap As SmtpImapConnect)
            Try
                Using C = OpenImap(Imap)
                    Dim Inbox = C.Inbox
                    Inbox.Open(FolderAccess.ReadOnly)
                    Dim Last As UInteger
                    ' A missing or unparsable config gives 0, so the search starts at UID 1 and
                    ' takes the whole inbox; with 120 stored it starts at 121.
                    UInteger.TryParse(General.Isnull(Pold.GetConfig("Imap_LastUid"), "").ToString, Last)
                    ' The range is sent as n:*, and IMAP answers n:* with the highest message even
                    ' when its UID is below n, so the loop checks U.Id again.
                    Dim Uids = Inbox.Search(Search.SearchQuery.Uids(New UniqueIdRange(New UniqueId(Last + 1UI), UniqueId.MaxValue)))
                    Dim Dt As DataTable = Pold.GetDataQuery("SELECT * FROM MAIL_IMAP WHERE 1 = 0", "MAIL_IMAP", True)
                    For Each U In Uids
                        If U.Id <= Last Then Continue For
                        Dim Msg = Inbox.GetMessage(U)
                        Dim Dr As DataRow = Dt.NewRow
                        Dr("UID") = CLng(U.Id)
                        Dr("DOSSIER") = Inbox.FullName
                        Dr("DE") = Msg.From.ToString
                        Dr("A") = Msg.To.ToString
                        Dr("CC") = Msg.Cc.ToString
                        Dr("SUJET") = If(Msg.Subject, "")
                        Dr("DATE_RECEPTION") = Msg.Date.LocalDateTime
                        ' Plain text is preferred; the HTML body is used only when the message has
                        ' no text part.
                        Dr("CORPS") = If(Msg.TextBody, Msg.HtmlBody)
                        Dt.Rows.Add(Dr)
                        Pold.SaveDataRow(Dr, True)
                        ' Last only moves forward with saved messages and is stored after the
                        ' loop; if the loop throws, the stored mark stays and the next run starts
                        ' from it again.
                        Last = U.Id
                    Next
                    Pold.SetConfig("Imap_LastUid", Last.ToString)
                    C.Disconnect(True)
                End Using
            Catch ex As Exception
                General.ShowMsg("Lecture des mails IMAP" & vbCrLf & ex.Message, General.TypeMessage.Err_Message, Nothing, "Séquoia Px-Pz", 0, "", False)
            End Try
        End Sub

        ''' <summary>
        ''' Writes the folders of the account (name, messages, unread) into table MAIL_IMAP_DOSSIER for the user.
        ''' </summary>
        Public Sub LoadImapFoldersInfos(Pold As PolyData, Imap As SmtpImapConnect)
            Try
                Using C = OpenImap(Imap)
                    ' USER is the SQL Server function, so only the current database user's rows
                    ' are cleared, and only once the IMAP login has succeeded.
                    Pold.ExecuteQuery("DELETE FROM MAIL_IMAP_DOSSIER WHERE UTILISATEUR = USER")
                    Dim Dt As DataTable = Pold.GetDataQuery("SELECT * FROM MAIL_IMAP_DOSSIER WHERE 1 = 0", "MAIL_IMAP_DOSSIER", True)
                    For Each F In C.GetFolders(C.PersonalNamespaces(0))
                        ' Folders that do not exist or cannot be selected are skipped before
                        ' STATUS is asked of them.
                        If F.Attributes.HasFlag(FolderAttributes.NonExistent) OrElse F.Attributes.HasFlag(FolderAttributes.NoSelect) Then Continue For
                        ' STATUS fills Count and Unread without opening the folder.
                        F.Status(StatusItems.Count Or StatusItems.Unread)
                        Dim Dr As DataRow = Dt.NewRow
                        Dr("DOSSIER") = F.FullName
                        Dr("NB_MESSAGES") = F.Count
                        Dr("NB_NON_LUS") = F.Unread
                        Dt.Rows.Add(Dr)
                        Pold.SaveDataRow(Dr, True)
                    Next
                    C.Disconnect(True)
                End Using
            Catch ex As Exception
                General.ShowMsg("Lecture des dossiers IMAP" & vbCrLf & ex.Message, General.TypeMessage.Err_Message, Nothing, "Séquoia Px-Pz", 0, "", False)
            End Try
        End Sub

    End Module

End Namespace
