' Stand-in for the AI chat service: command-line start of AiServer (see AiServer.vb).
Module Program
    Sub Main(Args As String())
        Dim Prefix As String = If(Args.Length > 0, Args(0), "http://127.0.0.1:8089/")
        Dim S As New AiServer(Prefix)
        S.Start()
        Console.WriteLine("AiService : " & Prefix & "v1/chat/completions (Entrée pour arrêter)")
        If Console.ReadLine() Is Nothing Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
        S.Stop()
    End Sub
End Module
