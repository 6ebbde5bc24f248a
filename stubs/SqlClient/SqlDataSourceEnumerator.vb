' Stands in for SQL Server and its client: lists the servers that the stand-in holds (one data sub-folder per server), the local one under the machine's name.

Namespace Global.Microsoft.Data.Sql

    Public NotInheritable Class SqlDataSourceEnumerator

        Private Shared ReadOnly _Instance As New SqlDataSourceEnumerator()

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instance As SqlDataSourceEnumerator
            Get
                Return _Instance
            End Get
        End Property

        Public Function GetDataSources() As DataTable
            Dim Dt As New DataTable("SqlDataSources")
            Dt.Columns.Add("ServerName", GetType(String))
            Dt.Columns.Add("InstanceName", GetType(String))
            Dt.Columns.Add("IsClustered", GetType(String))
            Dt.Columns.Add("Version", GetType(String))
            For Each S In Global.Microsoft.Data.SqlClient.Storage.ServerNames()
                Dt.Rows.Add(If(S.Key = "LOCALHOST", Environment.MachineName, S.Key), If(S.Value = "", DBNull.Value, CObj(S.Value)), "No", "15.0.2000.5")
            Next
            Return Dt
        End Function
    End Class

End Namespace
