' Stand-in for the AI chat service (Mistral's chat/completions API), which can't be reached here.
' It listens on this machine (HttpListener), checks the Bearer key, reads the chat request and answers
' from it: the last user message, its word count and its words sorted, in the service's reply shape.
' Start: mono AiService.exe http://127.0.0.1:PORT/   then set MISTRAL_API_URL=http://127.0.0.1:PORT/v1/chat/completions
Imports System.Net
Imports Newtonsoft.Json.Linq

Public Class AiServer
    Private ReadOnly Listener As New HttpListener

    Public Sub New(Prefix As String)
        Listener.Prefixes.Add(Prefix)
    End Sub

    Public Sub Start()
        Listener.Start()
        Threading.Tasks.Task.Run(AddressOf Serve)
    End Sub

    Public Sub [Stop]()
        Listener.Close()
    End Sub

    Private Sub Serve()
        Do While Listener.IsListening
            Dim Ctx As HttpListenerContext
            Try
                Ctx = Listener.GetContext
            Catch
                Exit Do
            End Try
            Try
                Answer(Ctx)
            Catch ex As Exception
                Reply(Ctx, 500, New JObject From {{"error", ex.Message}})
            End Try
        Loop
    End Sub

    Private Sub Answer(Ctx As HttpListenerContext)
        If Ctx.Request.HttpMethod <> "POST" OrElse Not Ctx.Request.Url.AbsolutePath.EndsWith("/chat/completions") Then
            Reply(Ctx, 404, New JObject From {{"error", "not found"}})
            Return
        End If
        Dim Auth As String = If(Ctx.Request.Headers("Authorization"), "")
        ' Any non-empty key after "Bearer " passes here, whereas the real service checks the key
        ' and answers 401 to one it does not know.
        If Not Auth.StartsWith("Bearer ") OrElse Auth.Length <= 7 Then
            Reply(Ctx, 401, New JObject From {{"message", "Unauthorized"}})
            Return
        End If
        Dim Body As JObject
        Using R As New IO.StreamReader(Ctx.Request.InputStream, Text.Encoding.UTF8)
            Body = JObject.Parse(R.ReadToEnd)
        End Using
        Dim Prompt As String = Body("messages").Where(Function(m) CStr(m("role")) = "user").Select(Function(m) CStr(m("content"))).LastOrDefault
        If Prompt Is Nothing Then
            Reply(Ctx, 422, New JObject From {{"message", "no user message"}})
            Return
        End If
        Dim Words = Prompt.Split({" "c, vbTab, vbCr, vbLf, "?"c, "!"c, "."c, ","c, ";"c, ":"c}, StringSplitOptions.RemoveEmptyEntries)
        ' The reply is built from the prompt rather than generated, and usage counts words instead
        ' of the service's tokens.
        Dim Content As String = "Question : " & Prompt & vbLf & Words.Length & " mots : " & String.Join(", ", Words.OrderBy(Function(w) w, StringComparer.OrdinalIgnoreCase))
        Reply(Ctx, 200, New JObject From {
            {"id", Guid.NewGuid.ToString("N")}, {"object", "chat.completion"}, {"model", CStr(Body("model"))},
            {"choices", New JArray(New JObject From {{"index", 0}, {"finish_reason", "stop"}, {"message", New JObject From {{"role", "assistant"}, {"content", Content}}}})},
            {"usage", New JObject From {{"prompt_tokens", Words.Length}, {"completion_tokens", Content.Split(" "c).Length}}}})
    End Sub

    Private Sub Reply(Ctx As HttpListenerContext, Status As Integer, Json As JObject)
        Dim B As Byte() = Text.Encoding.UTF8.GetBytes(Json.ToString)
        Ctx.Response.StatusCode = Status
        Ctx.Response.ContentType = "application/json"
        Ctx.Response.ContentLength64 = B.Length
        Ctx.Response.OutputStream.Write(B, 0, B.Length)
        Ctx.Response.Close()
    End Sub
End Class
