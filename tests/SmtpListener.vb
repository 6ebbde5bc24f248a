Imports System.Net
Imports System.Net.Sockets

' A one-mail SMTP server on 127.0.0.1 for the tests: it answers each command and keeps what it receives.
Public Class SmtpListener
    ''' <summary>
    ''' Port 0 lets the system pick a free loopback port; Port reads back the one actually bound, so
    ''' it works only after Start.
    ''' </summary>
    Private ReadOnly L As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly Server As Task
    ''' <summary>
    ''' Every line the client sends, commands and message body alike, is appended with a line feed;
    ''' the server task writes it and Mail reads it after waiting.
    ''' </summary>
    Private Received As String = ""

    Public Sub New()
        L.Start()
        Server = Task.Run(
            Sub()
                ' Exactly one client is served. AutoFlush sends each reply at once, and NewLine
                ' gives the CRLF endings SMTP expects.
                Using C = L.AcceptTcpClient, S = C.GetStream, R As New IO.StreamReader(S), Wr As New IO.StreamWriter(S) With {.AutoFlush = True, .NewLine = vbCrLf}
                    Wr.WriteLine("220 localhost")
                    Dim InData As Boolean = False
                    Do
                        Dim Line As String = R.ReadLine
                        ' ReadLine returns Nothing when the client closes the connection, which
                        ' ends the session without QUIT.
                        If Line Is Nothing Then Exit Do
                        Received &= Line & vbLf
                        If InData Then
                            ' Body lines are only recorded; a lone dot ends the message and is
                            ' acknowledged.
                            If Line = "." Then InData = False : Wr.WriteLine("250 OK")
                        ElseIf Line.StartsWith("DATA") Then
                            InData = True : Wr.WriteLine("354 go")
                        ElseIf Line.StartsWith("QUIT") Then
                            Wr.WriteLine("221 bye") : Exit Do
                        Else
                            ' Any other command gets 250 without being checked.
                            Wr.WriteLine("250 OK")
                        End If
                    Loop
                End Using
            End Sub)
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(L.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ''' <summary>Waits for the mail (10 s at most), stops listening and gives what was received.</summary>
    Public Function Mail() As String
        ' If the wait times out, Received holds only what had arrived by then.
        Server.Wait(10000)
        L.Stop()
        Return Received
    End Function
End Class
