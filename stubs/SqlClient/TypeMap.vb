' Stands in for SQL Server and its client: maps T-SQL types to .NET types and SQLite storage.

Friend Module TypeMap

    Function SqlDbTypeOf(T As Type) As SqlDbType
        Select Case Type.GetTypeCode(T)
            Case TypeCode.Boolean : Return SqlDbType.Bit
            Case TypeCode.Byte : Return SqlDbType.TinyInt
            Case TypeCode.Int16 : Return SqlDbType.SmallInt
            Case TypeCode.Int32 : Return SqlDbType.Int
            Case TypeCode.Int64 : Return SqlDbType.BigInt
            Case TypeCode.Decimal : Return SqlDbType.Decimal
            Case TypeCode.Double : Return SqlDbType.Float
            Case TypeCode.Single : Return SqlDbType.Real
            Case TypeCode.DateTime : Return SqlDbType.DateTime
        End Select
        If T Is GetType(Guid) Then Return SqlDbType.UniqueIdentifier
        If T Is GetType(Byte()) Then Return SqlDbType.VarBinary
        ' Any type not caught above, TimeSpan and DateTimeOffset included, falls back to NVarChar
        ' here; SqlClient infers Time and DateTimeOffset for those two and throws when a value's
        ' type has no mapping at all.
        Return SqlDbType.NVarChar
    End Function

    Function DbTypeOf(T As SqlDbType) As DbType
        Select Case T
            Case SqlDbType.Bit : Return DbType.Boolean
            Case SqlDbType.TinyInt : Return DbType.Byte
            Case SqlDbType.SmallInt : Return DbType.Int16
            Case SqlDbType.Int : Return DbType.Int32
            Case SqlDbType.BigInt : Return DbType.Int64
            ' Money and SmallMoney give Decimal here, where SqlParameter gives DbType.Currency for
            ' them.
            Case SqlDbType.Decimal, SqlDbType.Money, SqlDbType.SmallMoney : Return DbType.Decimal
            Case SqlDbType.Float : Return DbType.Double
            Case SqlDbType.Real : Return DbType.Single
            ' DateTime2 gives DbType.DateTime here; SqlParameter reports DbType.DateTime2 for it.
            Case SqlDbType.DateTime, SqlDbType.SmallDateTime, SqlDbType.DateTime2 : Return DbType.DateTime
            Case SqlDbType.Date : Return DbType.Date
            Case SqlDbType.UniqueIdentifier : Return DbType.Guid
            Case SqlDbType.VarBinary, SqlDbType.Binary, SqlDbType.Image : Return DbType.Binary
            Case SqlDbType.VarChar, SqlDbType.Char, SqlDbType.Text : Return DbType.AnsiString
        End Select
        ' Every type not listed, Time, DateTimeOffset and Xml among them, becomes DbType.String
        ' here, while SqlParameter gives DbType.Time, DbType.DateTimeOffset and DbType.Xml for
        ' those.
        Return DbType.String
    End Function

    Function SqlDbTypeOf(T As DbType) As SqlDbType
        Select Case T
            Case DbType.Boolean : Return SqlDbType.Bit
            Case DbType.Byte : Return SqlDbType.TinyInt
            Case DbType.Int16 : Return SqlDbType.SmallInt
            Case DbType.Int32 : Return SqlDbType.Int
            Case DbType.Int64 : Return SqlDbType.BigInt
            ' Currency is read as Decimal here; SqlClient maps DbType.Currency to Money.
            Case DbType.Decimal, DbType.Currency : Return SqlDbType.Decimal
            Case DbType.Double : Return SqlDbType.Float
            Case DbType.Single : Return SqlDbType.Real
            ' DateTime2 becomes DateTime here, unlike SqlClient, which keeps DateTime2.
            Case DbType.DateTime, DbType.DateTime2 : Return SqlDbType.DateTime
            Case DbType.Date : Return SqlDbType.Date
            Case DbType.Guid : Return SqlDbType.UniqueIdentifier
            Case DbType.Binary : Return SqlDbType.VarBinary
            Case DbType.AnsiString : Return SqlDbType.VarChar
        End Select
        ' StringFixedLength and AnsiStringFixedLength fall to NVarChar here; SqlClient gives NChar
        ' and Char for them.
        Return SqlDbType.NVarChar
    End Function

    ''' <summary>Base T-SQL type name (lower case) of a declared type such as "NVARCHAR(50)".</summary>
    Function BaseName(Declared As String) As String
        Dim S = If(Declared, "").Trim().ToLowerInvariant()
        Dim P = S.IndexOf("("c)
        If P >= 0 Then S = S.Substring(0, P).Trim()
        Return S
    End Function

    ''' <summary>(length, precision, scale) written in a declared type; -1 for MAX.</summary>
    Function Sizes(Declared As String) As Integer()
        Dim R = New Integer() {0, 0, 0}
        Dim S = If(Declared, "")
        Dim P = S.IndexOf("("c), Q = S.LastIndexOf(")"c)
        If P < 0 OrElse Q < P Then Return R
        Dim Parts = S.Substring(P + 1, Q - P - 1).Split(","c)
        Dim V As Integer
        If Parts(0).Trim().ToUpperInvariant() = "MAX" Then
            R(0) = -1
        ElseIf Integer.TryParse(Parts(0).Trim(), V) Then
            R(0) = V : R(1) = V
        End If
        If Parts.Length > 1 AndAlso Integer.TryParse(Parts(1).Trim(), V) Then R(2) = V
        Return R
    End Function

    Function NetType(Declared As String) As Type
        Select Case BaseName(Declared)
            Case "int", "integer" : Return GetType(Integer)
            Case "bigint" : Return GetType(Long)
            Case "smallint" : Return GetType(Short)
            Case "tinyint" : Return GetType(Byte)
            Case "bit" : Return GetType(Boolean)
            Case "decimal", "numeric", "money", "smallmoney" : Return GetType(Decimal)
            Case "float", "double" : Return GetType(Double)
            Case "real" : Return GetType(Single)
            Case "datetime", "datetime2", "smalldatetime", "date", "datetimeoffset" : Return GetType(Date)
            Case "time" : Return GetType(TimeSpan)
            Case "uniqueidentifier" : Return GetType(Guid)
            Case "varbinary", "binary", "image", "timestamp", "rowversion", "blob" : Return GetType(Byte())
            Case "" : Return Nothing
        End Select
        Return GetType(String)
    End Function

    Function IsText(Declared As String) As Boolean
        Select Case BaseName(Declared)
            Case "nvarchar", "varchar", "nchar", "char", "ntext", "text", "xml", "sysname", "string"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>A value as SQLite stores it for the stand-in (dates as ISO text, bits as 0/1, GUIDs as upper-case text).</summary>
    Function ToStorage(V As Object) As Object
        If V Is Nothing OrElse TypeOf V Is DBNull Then Return DBNull.Value
        If TypeOf V Is Date Then Return DateText(CDate(V))
        If TypeOf V Is Boolean Then Return If(CBool(V), 1L, 0L)
        If TypeOf V Is Guid Then Return V.ToString().ToUpperInvariant()
        If TypeOf V Is Decimal Then Return CDbl(V)
        If TypeOf V Is Single Then Return CDbl(V)
        If TypeOf V Is Integer OrElse TypeOf V Is Short OrElse TypeOf V Is Byte Then Return CLng(V)
        If TypeOf V Is TimeSpan Then Return CType(V, TimeSpan).ToString()
        If TypeOf V Is Char Then Return V.ToString()
        If TypeOf V Is [Enum] Then Return Convert.ToInt64(V)
        Return V
    End Function

    Function DateText(D As Date) As String
        Return D.ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private ReadOnly DateFormats As String() = {"yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss", "yyyyMMdd", "yyyy-MM-ddTHH:mm:ss.FFFFFFFK", "yyyy-MM-dd HH:mm:ss.FFFFFFFK"}

    Function ParseDate(S As String, ByRef D As Date) As Boolean
        Return Date.TryParseExact(S.Trim(), DateFormats, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, D)
    End Function

    ''' <summary>A stored value converted to the .NET type of its column; Nothing when it does not convert.</summary>
    Function FromStorage(V As Object, T As Type) As Object
        If V Is Nothing OrElse TypeOf V Is DBNull Then Return DBNull.Value
        If T Is Nothing OrElse V.GetType() Is T Then Return V
        Try
            If T Is GetType(Date) Then
                If TypeOf V Is String Then
                    Dim D As Date
                    If ParseDate(V, D) Then Return D
                    Return Functions.ToDate(V)
                End If
                If TypeOf V Is Double OrElse TypeOf V Is Long Then Return New Date(1900, 1, 1).AddDays(Convert.ToDouble(V))
            ElseIf T Is GetType(Boolean) Then
                If TypeOf V Is String Then
                    Dim S = CStr(V).Trim().ToLowerInvariant()
                    If S = "true" Then Return True
                    If S = "false" Then Return False
                    Return Convert.ToDouble(S, Globalization.CultureInfo.InvariantCulture) <> 0
                End If
                Return Convert.ToDouble(V) <> 0
            ElseIf T Is GetType(Guid) Then
                If TypeOf V Is Byte() Then Return New Guid(CType(V, Byte()))
                Return New Guid(V.ToString())
            ElseIf T Is GetType(String) Then
                If TypeOf V Is Double Then Return CDbl(V).ToString("R", Globalization.CultureInfo.InvariantCulture)
                If TypeOf V Is Byte() Then Return Encoding.UTF8.GetString(CType(V, Byte()))
                Return Convert.ToString(V, Globalization.CultureInfo.InvariantCulture)
            ElseIf T Is GetType(Byte()) Then
                If TypeOf V Is String Then Return Encoding.UTF8.GetBytes(CStr(V))
            ElseIf T Is GetType(TimeSpan) Then
                Return TimeSpan.Parse(V.ToString(), Globalization.CultureInfo.InvariantCulture)
            Else
                Return Convert.ChangeType(V, T, Globalization.CultureInfo.InvariantCulture)
            End If
        Catch
        End Try
        Return Nothing
    End Function
End Module
