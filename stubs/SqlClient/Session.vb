' Stands in for SQL Server: one open connection of the stand-in server to a database held in a SQLite file.

Friend Class Session
    Public DatabaseName As String = ""
    Public IsClosed As Boolean

    Sub New(Connection As SqlConnection)
        Throw New NotImplementedException()
    End Sub

    Function Execute(Text As String, Params As SqlParameterCollection, Command As SqlCommand, KeyInfo As Boolean) As ExecResult
        Throw New NotImplementedException()
    End Function

    Sub Close()
        IsClosed = True
    End Sub

    Sub Cancel()
    End Sub
End Class
