' Stands in for SQL Server and its client: reads the result sets that the stand-in server computed.

Public NotInheritable Class SqlDataReader
    Inherits DbDataReader

    Private ReadOnly _Result As ExecResult
    Private ReadOnly _Behavior As CommandBehavior
    Private _TableIndex As Integer = -1
    Private _RowIndex As Integer = -1
    Private _Closed As Boolean
    Friend CloseConnection As SqlConnection

    Friend Sub New(Result As ExecResult, Behavior As CommandBehavior)
        _Result = Result
        _Behavior = Behavior
        NextTable()
    End Sub

    Private Function NextTable() As Boolean
        Do
            _TableIndex += 1
            If _TableIndex >= _Result.Tables.Count Then Return False
            If _Result.Tables(_TableIndex).Columns.Count > 0 Then
                _RowIndex = -1
                Return True
            End If
        Loop
    End Function

    Private ReadOnly Property Table As DataTable
        Get
            If _TableIndex < _Result.Tables.Count AndAlso _TableIndex >= 0 Then Return _Result.Tables(_TableIndex)
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property Row As DataRow
        Get
            Dim T = Table
            If T Is Nothing OrElse _RowIndex < 0 OrElse _RowIndex >= T.Rows.Count Then Throw New InvalidOperationException("Invalid attempt to read when no data is present.")
            Return T.Rows(_RowIndex)
        End Get
    End Property

    Public Overrides Function NextResult() As Boolean
        If (_Behavior And CommandBehavior.SingleResult) <> 0 Then
            _TableIndex = _Result.Tables.Count
            Return False
        End If
        Return NextTable()
    End Function

    Public Overrides Function Read() As Boolean
        Dim T = Table
        ' Close is never checked, so Read keeps working after it. SqlClient throws
        ' InvalidOperationException when Read is called on a closed reader.
        If T Is Nothing OrElse (_Behavior And CommandBehavior.SchemaOnly) <> 0 Then Return False
        If (_Behavior And CommandBehavior.SingleRow) <> 0 AndAlso _RowIndex >= 0 Then Return False
        _RowIndex += 1
        Return _RowIndex < T.Rows.Count
    End Function

    Public Overrides ReadOnly Property Depth As Integer
        Get
            Return 0
        End Get
    End Property

    Public Overrides ReadOnly Property FieldCount As Integer
        Get
            Dim T = Table
            Return If(T Is Nothing, 0, T.Columns.Count)
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows As Boolean
        Get
            Dim T = Table
            Return T IsNot Nothing AndAlso T.Rows.Count > 0
        End Get
    End Property

    Public Overrides ReadOnly Property IsClosed As Boolean
        Get
            Return _Closed
        End Get
    End Property

    Public Overrides ReadOnly Property RecordsAffected As Integer
        Get
            Return _Result.RecordsAffected
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
        Get
            Return GetValue(ordinal)
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(name As String) As Object
        Get
            Return GetValue(GetOrdinal(name))
        End Get
    End Property

    Public Overrides Sub Close()
        _Closed = True
        If CloseConnection IsNot Nothing Then CloseConnection.Close()
    End Sub

    Public Overrides Function GetSchemaTable() As DataTable
        Dim T = Table
        If T Is Nothing Then Return Nothing
        Return SchemaInfo.SchemaTable(T)
    End Function

    Public Overrides Function GetName(ordinal As Integer) As String
        Return SchemaInfo.ReportedName(Table.Columns(ordinal))
    End Function

    Public Overrides Function GetOrdinal(name As String) As Integer
        Dim I = Table.Columns.IndexOf(name)
        If I < 0 Then Throw New IndexOutOfRangeException(name)
        Return I
    End Function

    Public Overrides Function GetFieldType(ordinal As Integer) As Type
        Return Table.Columns(ordinal).DataType
    End Function

    Public Overrides Function GetDataTypeName(ordinal As Integer) As String
        Return SchemaInfo.TypeName(Table.Columns(ordinal))
    End Function

    Public Overrides Function GetValue(ordinal As Integer) As Object
        Return Row(ordinal)
    End Function

    Public Overrides Function GetValues(values() As Object) As Integer
        Dim N = Math.Min(values.Length, FieldCount)
        For I = 0 To N - 1
            values(I) = GetValue(I)
        Next
        Return N
    End Function

    Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
        Return TypeOf GetValue(ordinal) Is DBNull
    End Function

    Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
        ' Like the typed getters that follow it, this converts whatever the column holds through
        ' Convert, so a mismatched but convertible value succeeds. SqlClient throws
        ' InvalidCastException unless the stored type already matches.
        Return Convert.ToBoolean(GetValue(ordinal))
    End Function

    Public Overrides Function GetByte(ordinal As Integer) As Byte
        Return Convert.ToByte(GetValue(ordinal))
    End Function

    Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
        Dim B = CType(GetValue(ordinal), Byte())
        If buffer Is Nothing Then Return B.Length
        Dim N = CInt(Math.Max(0, Math.Min(length, B.Length - dataOffset)))
        Array.Copy(B, dataOffset, buffer, bufferOffset, N)
        Return N
    End Function

    Public Overrides Function GetChar(ordinal As Integer) As Char
        ' This stub returns the first character of the value's text. SqlClient's GetChar always
        ' throws NotSupportedException.
        Return Convert.ToString(GetValue(ordinal))(0)
    End Function

    Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
        Dim S = Convert.ToString(GetValue(ordinal))
        If buffer Is Nothing Then Return S.Length
        Dim N = CInt(Math.Max(0, Math.Min(length, S.Length - dataOffset)))
        S.CopyTo(CInt(dataOffset), buffer, bufferOffset, N)
        Return N
    End Function

    Public Overrides Function GetDateTime(ordinal As Integer) As Date
        Return Convert.ToDateTime(GetValue(ordinal))
    End Function

    Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
        Return Convert.ToDecimal(GetValue(ordinal))
    End Function

    Public Overrides Function GetDouble(ordinal As Integer) As Double
        Return Convert.ToDouble(GetValue(ordinal))
    End Function

    Public Overrides Function GetFloat(ordinal As Integer) As Single
        Return Convert.ToSingle(GetValue(ordinal))
    End Function

    Public Overrides Function GetGuid(ordinal As Integer) As Guid
        Dim V = GetValue(ordinal)
        If TypeOf V Is Guid Then Return V
        Return New Guid(V.ToString())
    End Function

    Public Overrides Function GetInt16(ordinal As Integer) As Short
        Return Convert.ToInt16(GetValue(ordinal))
    End Function

    Public Overrides Function GetInt32(ordinal As Integer) As Integer
        Return Convert.ToInt32(GetValue(ordinal))
    End Function

    Public Overrides Function GetInt64(ordinal As Integer) As Long
        Return Convert.ToInt64(GetValue(ordinal))
    End Function

    Public Overrides Function GetString(ordinal As Integer) As String
        Return Convert.ToString(GetValue(ordinal))
    End Function

    Public Overrides Function GetEnumerator() As IEnumerator
        Return New DbEnumerator(Me, (_Behavior And CommandBehavior.CloseConnection) <> 0)
    End Function
End Class
