' Stands in for SQL Server and its client: a parameter (@name) of a T-SQL command.

Public NotInheritable Class SqlParameter
    Inherits DbParameter
    Implements ICloneable

    Private _Name As String = ""
    Private _SqlDbType As SqlDbType = SqlDbType.NVarChar
    Private _TypeSet As Boolean
    Private _Value As Object

    Public Sub New()
    End Sub

    Public Sub New(parameterName As String, value As Object)
        _Name = parameterName
        Me.Value = value
    End Sub

    Public Sub New(parameterName As String, dbType As SqlDbType)
        _Name = parameterName
        SqlDbType = dbType
    End Sub

    Public Sub New(parameterName As String, dbType As SqlDbType, size As Integer)
        Me.New(parameterName, dbType)
        Me.Size = size
    End Sub

    Public Sub New(parameterName As String, dbType As SqlDbType, size As Integer, sourceColumn As String)
        Me.New(parameterName, dbType, size)
        Me.SourceColumn = sourceColumn
    End Sub

    Public Property SqlDbType As SqlDbType
        Get
            If Not _TypeSet AndAlso _Value IsNot Nothing AndAlso Not TypeOf _Value Is DBNull Then Return TypeMap.SqlDbTypeOf(_Value.GetType())
            Return _SqlDbType
        End Get
        Set(value As SqlDbType)
            _SqlDbType = value
            _TypeSet = True
        End Set
    End Property

    Public Overrides Property DbType As DbType
        Get
            Return TypeMap.DbTypeOf(SqlDbType)
        End Get
        Set(value As DbType)
            SqlDbType = TypeMap.SqlDbTypeOf(value)
        End Set
    End Property

    Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
    Public Overrides Property IsNullable As Boolean

    Public Overrides Property ParameterName As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = If(value, "")
        End Set
    End Property

    Public Overrides Property Size As Integer
    Public Overrides Property SourceColumn As String = ""
    Public Overrides Property SourceColumnNullMapping As Boolean
    Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
    Public Shadows Property Precision As Byte
    Public Shadows Property Scale As Byte

    Public Overrides Property Value As Object
        Get
            Return _Value
        End Get
        Set(value As Object)
            _Value = value
        End Set
    End Property

    Public Overrides Sub ResetDbType()
        _TypeSet = False
        _SqlDbType = SqlDbType.NVarChar
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Precision and Scale are not carried into the clone here, unlike SqlClient, whose Clone
        ' copies them as well.
        Dim P As New SqlParameter(_Name, _Value) With {.Direction = Direction, .Size = Size, .SourceColumn = SourceColumn, .SourceVersion = SourceVersion, .SourceColumnNullMapping = SourceColumnNullMapping, .IsNullable = IsNullable}
        If _TypeSet Then P.SqlDbType = _SqlDbType
        Return P
    End Function

    Public Overrides Function ToString() As String
        Return _Name
    End Function
End Class

Public NotInheritable Class SqlParameterCollection
    Inherits DbParameterCollection

    Private ReadOnly _List As New List(Of SqlParameter)

    Friend Sub New()
    End Sub

    Public Overloads Function Add(value As SqlParameter) As SqlParameter
        ' No checks here: a null parameter, or one already held by another collection, is simply
        ' added by this overload and the Object one below, where SqlClient throws
        ' ArgumentNullException or ArgumentException.
        _List.Add(value)
        Return value
    End Function

    Public Overrides Function Add(value As Object) As Integer
        _List.Add(CType(value, SqlParameter))
        Return _List.Count - 1
    End Function

    Public Overloads Function Add(parameterName As String, sqlDbType As SqlDbType) As SqlParameter
        Return Add(New SqlParameter(parameterName, sqlDbType))
    End Function

    Public Overloads Function Add(parameterName As String, sqlDbType As SqlDbType, size As Integer) As SqlParameter
        Return Add(New SqlParameter(parameterName, sqlDbType, size))
    End Function

    Public Overloads Function Add(parameterName As String, sqlDbType As SqlDbType, size As Integer, sourceColumn As String) As SqlParameter
        Return Add(New SqlParameter(parameterName, sqlDbType, size, sourceColumn))
    End Function

    Public Function AddWithValue(parameterName As String, value As Object) As SqlParameter
        Return Add(New SqlParameter(parameterName, value))
    End Function

    Public Overrides Sub AddRange(values As Array)
        For Each V In values
            Add(V)
        Next
    End Sub

    Public Overrides Sub Clear()
        _List.Clear()
    End Sub

    Public Overrides Function Contains(value As Object) As Boolean
        Return _List.Contains(TryCast(value, SqlParameter))
    End Function

    Public Overrides Function Contains(value As String) As Boolean
        Return IndexOf(value) >= 0
    End Function

    Public Overrides Sub CopyTo(array As Array, index As Integer)
        CType(_List, ICollection).CopyTo(array, index)
    End Sub

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return _List.Count
        End Get
    End Property

    Public Overrides Function GetEnumerator() As IEnumerator
        Return _List.GetEnumerator()
    End Function

    Protected Overrides Function GetParameter(index As Integer) As DbParameter
        Return _List(index)
    End Function

    Protected Overrides Function GetParameter(parameterName As String) As DbParameter
        Dim I = IndexOf(parameterName)
        If I < 0 Then Throw New IndexOutOfRangeException("An SqlParameter with ParameterName '" & parameterName & "' is not contained by this SqlParameterCollection.")
        Return _List(I)
    End Function

    Public Overrides Function IndexOf(value As Object) As Integer
        Return _List.IndexOf(TryCast(value, SqlParameter))
    End Function

    Public Overrides Function IndexOf(parameterName As String) As Integer
        Dim N = Engine.ParamKey(parameterName)
        For I = 0 To _List.Count - 1
            If Engine.ParamKey(_List(I).ParameterName) = N Then Return I
        Next
        Return -1
    End Function

    Public Overrides Sub Insert(index As Integer, value As Object)
        _List.Insert(index, CType(value, SqlParameter))
    End Sub

    Public Overrides Sub Remove(value As Object)
        ' A parameter that is not in the list is ignored silently here, while SqlClient's Remove
        ' throws ArgumentException for it.
        _List.Remove(CType(value, SqlParameter))
    End Sub

    Public Overrides Sub RemoveAt(index As Integer)
        _List.RemoveAt(index)
    End Sub

    Public Overrides Sub RemoveAt(parameterName As String)
        ' An unknown name makes IndexOf return -1, so List.RemoveAt throws
        ' ArgumentOutOfRangeException, as does SetParameter by name below, where SqlClient throws
        ' IndexOutOfRangeException naming the parameter.
        _List.RemoveAt(IndexOf(parameterName))
    End Sub

    Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
        _List(index) = CType(value, SqlParameter)
    End Sub

    Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
        _List(IndexOf(parameterName)) = CType(value, SqlParameter)
    End Sub

    Public Overrides ReadOnly Property SyncRoot As Object
        Get
            Return _List
        End Get
    End Property

    Default Public Shadows Property Item(index As Integer) As SqlParameter
        Get
            Return _List(index)
        End Get
        Set(value As SqlParameter)
            _List(index) = value
        End Set
    End Property

    Default Public Shadows Property Item(parameterName As String) As SqlParameter
        Get
            Return CType(GetParameter(parameterName), SqlParameter)
        End Get
        Set(value As SqlParameter)
            SetParameter(parameterName, value)
        End Set
    End Property
End Class
