' Stands in for SQL Server and its client: fills DataTables from the stand-in server and writes rows back.

Public NotInheritable Class SqlDataAdapter
    Inherits DbDataAdapter
    Implements ICloneable

    Public Sub New()
    End Sub

    Public Sub New(selectCommand As SqlCommand)
        Me.SelectCommand = selectCommand
    End Sub

    Public Sub New(selectCommandText As String, selectConnection As SqlConnection)
        Me.SelectCommand = New SqlCommand(selectCommandText, selectConnection)
    End Sub

    Public Sub New(selectCommandText As String, selectConnectionString As String)
        Me.SelectCommand = New SqlCommand(selectCommandText, New SqlConnection(selectConnectionString))
    End Sub

    Public Shadows Property SelectCommand As SqlCommand
        Get
            Return CType(MyBase.SelectCommand, SqlCommand)
        End Get
        Set(value As SqlCommand)
            MyBase.SelectCommand = value
        End Set
    End Property

    Public Shadows Property InsertCommand As SqlCommand
        Get
            Return CType(MyBase.InsertCommand, SqlCommand)
        End Get
        Set(value As SqlCommand)
            MyBase.InsertCommand = value
        End Set
    End Property

    Public Shadows Property UpdateCommand As SqlCommand
        Get
            Return CType(MyBase.UpdateCommand, SqlCommand)
        End Get
        Set(value As SqlCommand)
            MyBase.UpdateCommand = value
        End Set
    End Property

    Public Shadows Property DeleteCommand As SqlCommand
        Get
            Return CType(MyBase.DeleteCommand, SqlCommand)
        End Get
        Set(value As SqlCommand)
            MyBase.DeleteCommand = value
        End Set
    End Property

    Friend Builder As SqlCommandBuilder

    Protected Overrides Sub OnRowUpdating(value As RowUpdatingEventArgs)
        If Builder IsNot Nothing Then Builder.Updating(value)
        MyBase.OnRowUpdating(value)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' This copies only the select command, as the same object, and the two missing-action
        ' settings. SqlClient's Clone also copies the insert, update and delete commands and the
        ' table mappings.
        Return New SqlDataAdapter(SelectCommand) With {.MissingSchemaAction = MissingSchemaAction, .MissingMappingAction = MissingMappingAction}
    End Function
End Class

Public NotInheritable Class SqlCommandBuilder
    Inherits DbCommandBuilder

    Public Sub New()
        QuotePrefix = "["
        QuoteSuffix = "]"
    End Sub

    Public Sub New(adapter As SqlDataAdapter)
        Me.New()
        DataAdapter = adapter
    End Sub

    Public Shadows Property DataAdapter As SqlDataAdapter
        Get
            Return CType(MyBase.DataAdapter, SqlDataAdapter)
        End Get
        Set(value As SqlDataAdapter)
            MyBase.DataAdapter = value
        End Set
    End Property

    Public Shadows Function GetInsertCommand() As SqlCommand
        Return CType(MyBase.GetInsertCommand(), SqlCommand)
    End Function

    Public Shadows Function GetUpdateCommand() As SqlCommand
        Return CType(MyBase.GetUpdateCommand(), SqlCommand)
    End Function

    Public Shadows Function GetDeleteCommand() As SqlCommand
        Return CType(MyBase.GetDeleteCommand(), SqlCommand)
    End Function

    ''' <summary>
    ''' The body is empty here. SqlClient's builder copies the column's SqlDbType, precision and
    ''' scale from the schema row onto the parameter.
    ''' </summary>
    Protected Overrides Sub ApplyParameterInfo(parameter As DbParameter, row As DataRow, statementType As StatementType, whereClause As Boolean)
    End Sub

    Protected Overrides Function GetParameterName(parameterOrdinal As Integer) As String
        Return "@p" & parameterOrdinal
    End Function

    Protected Overrides Function GetParameterName(parameterName As String) As String
        Return "@" & parameterName
    End Function

    Protected Overrides Function GetParameterPlaceholder(parameterOrdinal As Integer) As String
        Return "@p" & parameterOrdinal
    End Function

    Protected Overrides Sub SetRowUpdatingHandler(adapter As DbDataAdapter)
        Dim A = CType(adapter, SqlDataAdapter)
        A.Builder = If(A.Builder Is Me, Nothing, Me)
    End Sub

    Friend Sub Updating(e As RowUpdatingEventArgs)
        RowUpdatingHandler(e)
    End Sub
End Class
