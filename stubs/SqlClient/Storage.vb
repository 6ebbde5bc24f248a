' Stands in for SQL Server: where the stand-in keeps its servers (one folder each) and databases (one SQLite file each).

Friend Module Storage
    Function ServerNames() As List(Of KeyValuePair(Of String, String))
        Return New List(Of KeyValuePair(Of String, String))
    End Function
End Module
