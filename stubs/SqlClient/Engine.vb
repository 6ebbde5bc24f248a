' Stands in for SQL Server: opens sessions of the SQLite-backed stand-in server.

Friend Class ExecResult
    Public Tables As New List(Of DataTable)
    Public RecordsAffected As Integer = -1
End Class

Friend Module Engine

    Function ParamKey(Name As String) As String
        Dim N = If(Name, "").Trim()
        If N.StartsWith("@") Then N = N.Substring(1)
        Return N.ToUpperInvariant()
    End Function

    Function Open(Connection As SqlConnection) As Session
        Return New Session(Connection)
    End Function
End Module
