' Stands in for SQL Server and its client: a T-SQL command run by the SQLite-backed stand-in server.

Public NotInheritable Class SqlCommand
    Inherits DbCommand
    Implements ICloneable

    ''' <summary>
    ''' Stored procedures go to the server as EXEC text that names only the Input and InputOutput
    ''' parameters. SqlClient instead sends an RPC call that carries every parameter, output ones
    ''' included.
    ''' </summary>
    Private _Connection As SqlConnection
    Private _Transaction As SqlTransaction
    Private ReadOnly _Parameters As New SqlParameterCollection()
    Private _Running As Session

    Public Sub New()
    End Sub

    Public Sub New(cmdText As String)
        CommandText = cmdText
    End Sub

    Public Sub New(cmdText As String, connection As SqlConnection)
        CommandText = cmdText
        _Connection = connection
    End Sub

    Public Sub New(cmdText As String, connection As SqlConnection, transaction As SqlTransaction)
        Me.New(cmdText, connection)
        _Transaction = transaction
    End Sub

    Public Overrides Property CommandText As String = ""
    Public Overrides Property CommandTimeout As Integer = 30
    Public Overrides Property CommandType As CommandType = CommandType.Text
    Public Overrides Property DesignTimeVisible As Boolean
    Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.Both

    Public Shadows Property Connection As SqlConnection
        Get
            Return _Connection
        End Get
        Set(value As SqlConnection)
            _Connection = value
        End Set
    End Property

    Protected Overrides Property DbConnection As DbConnection
        Get
            Return _Connection
        End Get
        Set(value As DbConnection)
            _Connection = CType(value, SqlConnection)
        End Set
    End Property

    Public Shadows Property Transaction As SqlTransaction
        Get
            Return _Transaction
        End Get
        Set(value As SqlTransaction)
            _Transaction = value
        End Set
    End Property

    Protected Overrides Property DbTransaction As DbTransaction
        Get
            Return _Transaction
        End Get
        Set(value As DbTransaction)
            _Transaction = CType(value, SqlTransaction)
        End Set
    End Property

    Public Shadows ReadOnly Property Parameters As SqlParameterCollection
        Get
            Return _Parameters
        End Get
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return _Parameters
        End Get
    End Property

    Public Shadows Function CreateParameter() As SqlParameter
        Return New SqlParameter()
    End Function

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return CreateParameter()
    End Function

    ''' <summary>
    ''' Prepare does nothing in this stub. SqlClient's Prepare creates a prepared version of the
    ''' command on the server.
    ''' </summary>
    Public Overrides Sub Prepare()
    End Sub

    Public Overrides Sub Cancel()
        Dim S = _Running
        If S IsNot Nothing Then S.Cancel()
    End Sub

    Friend Function Run(KeyInfo As Boolean) As ExecResult
        If _Connection Is Nothing Then Throw New InvalidOperationException("ExecuteReader: Connection property has not been initialized.")
        Dim S = _Connection.CurrentSession()
        Dim Text As String = CommandText
        If CommandType = CommandType.StoredProcedure Then
            Dim Args As New List(Of String)
            For Each P As SqlParameter In _Parameters
                If P.Direction = ParameterDirection.Input OrElse P.Direction = ParameterDirection.InputOutput Then
                    Dim N = P.ParameterName
                    If Not N.StartsWith("@") Then N = "@" & N
                    Args.Add(N & " = " & N)
                End If
            Next
            Text = "EXEC " & Text & " " & String.Join(", ", Args)
        End If
        _Running = S
        Try
            Return S.Execute(Text, _Parameters, Me, KeyInfo)
        Finally
            _Running = Nothing
        End Try
    End Function

    Public Overrides Function ExecuteNonQuery() As Integer
        Return Run(False).RecordsAffected
    End Function

    Public Overrides Function ExecuteScalar() As Object
        Dim R = Run(False)
        For Each T In R.Tables
            If T.Columns.Count > 0 Then
                If T.Rows.Count = 0 Then Return Nothing
                Return T.Rows(0)(0)
            End If
        Next
        Return Nothing
    End Function

    Public Shadows Function ExecuteReader() As SqlDataReader
        Return ExecuteReader(CommandBehavior.Default)
    End Function

    Public Shadows Function ExecuteReader(behavior As CommandBehavior) As SqlDataReader
        ' A schema-only read runs nothing on SQL Server (FMTONLY): here it runs inside a savepoint rolled back.
        Dim S = If((behavior And CommandBehavior.SchemaOnly) <> 0, _Connection?.CurrentSession(), Nothing)
        If S IsNot Nothing Then S.NonQuery("SAVEPOINT __schemaonly")
        Dim R As ExecResult
        Try
            R = Run((behavior And CommandBehavior.KeyInfo) <> 0)
        Finally
            If S IsNot Nothing Then S.NonQuery("ROLLBACK TO __schemaonly") : S.NonQuery("RELEASE __schemaonly") : S.ModuleCache.Clear()
        End Try
        Dim Rd As New SqlDataReader(R, behavior)
        If (behavior And CommandBehavior.CloseConnection) <> 0 Then Rd.CloseConnection = _Connection
        Return Rd
    End Function

    Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
        Return ExecuteReader(behavior)
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim C As New SqlCommand(CommandText, _Connection, _Transaction) With {.CommandTimeout = CommandTimeout, .CommandType = CommandType}
        For Each P As SqlParameter In _Parameters
            C.Parameters.Add(CType(P.Clone(), SqlParameter))
        Next
        Return C
    End Function
End Class
