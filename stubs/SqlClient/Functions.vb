' Stands in for SQL Server: T-SQL built-in functions registered in SQLite (USER_NAME, GETDATE, CONVERT, LIKE, …).
Imports System.Globalization
Imports System.Text.RegularExpressions

Friend Module Functions
    Private Registered As Boolean
    Friend ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Sub RegisterAll()
        If Registered Then Return
        SyncLock Inv
            If Registered Then Return
            For Each T In GetType(Functions).Assembly.GetTypes()
                If T.IsSubclassOf(GetType(SqliteFunction)) AndAlso T.GetCustomAttributes(GetType(SqliteFunctionAttribute), False).Length > 0 Then SqliteFunction.RegisterFunction(T)
            Next
            Registered = True
        End SyncLock
    End Sub

    Function Sess() As Session
        Dim S = Session.Current
        If S Is Nothing Then Throw New SqlException("No active connection.", 0)
        Return S
    End Function

    Function IsNull(V As Object) As Boolean
        Return V Is Nothing OrElse TypeOf V Is DBNull
    End Function

    Function Str(V As Object) As String
        If TypeOf V Is Double Then Return CDbl(V).ToString("0.############", Inv)
        If TypeOf V Is Byte() Then Return Encoding.UTF8.GetString(CType(V, Byte()))
        Return Convert.ToString(V, Inv)
    End Function

    Function IsNumber(V As Object) As Boolean
        Return TypeOf V Is Long OrElse TypeOf V Is Double OrElse TypeOf V Is Integer OrElse TypeOf V Is Decimal
    End Function

    Function ToDouble(V As Object) As Double
        If TypeOf V Is String Then Return Double.Parse(CStr(V).Trim(), NumberStyles.Float, Inv)
        Return Convert.ToDouble(V, Inv)
    End Function

    ''' <summary>T-SQL "+": concatenation of two strings, otherwise addition.</summary>
    Function Plus(A As Object, B As Object) As Object
        If IsNull(A) OrElse IsNull(B) Then Return DBNull.Value
        If TypeOf A Is String AndAlso TypeOf B Is String Then Return CStr(A) & CStr(B)
        If TypeOf A Is String OrElse TypeOf B Is String Then
            Dim S = If(TypeOf A Is String, CStr(A), CStr(B))
            Dim D As Double
            ' A string that does not parse as a number is joined to the other operand, so 'abc' +
            ' 1 gives 'abc1' here. SQL Server instead tries to convert the string to the number's
            ' type and raises conversion error 245.
            If Not Double.TryParse(S.Trim(), NumberStyles.Float, Inv, D) Then Return Str(A) & Str(B)
        End If
        If TypeOf A Is Long AndAlso TypeOf B Is Long Then Return CLng(A) + CLng(B)
        If TypeOf A Is String AndAlso TypeOf B Is Long AndAlso Not CStr(A).Contains(".") Then
            Dim L As Long
            If Long.TryParse(CStr(A).Trim(), L) Then Return L + CLng(B)
        End If
        If TypeOf B Is String AndAlso TypeOf A Is Long AndAlso Not CStr(B).Contains(".") Then
            Dim L As Long
            If Long.TryParse(CStr(B).Trim(), L) Then Return L + CLng(A)
        End If
        Return ToDouble(A) + ToDouble(B)
    End Function

    Function ToDate(V As Object, Optional Style As Integer = 0) As Date
        If TypeOf V Is Date Then Return CDate(V)
        If IsNumber(V) Then Return New Date(1900, 1, 1).AddDays(ToDouble(V))
        Dim S = Str(V).Trim()
        Dim D As Date
        If TypeMap.ParseDate(S, D) Then Return D
        Dim Fmts As String()
        Select Case Style
            Case 101 : Fmts = {"MM/dd/yyyy", "M/d/yyyy"}
            Case 104 : Fmts = {"dd.MM.yyyy", "d.M.yyyy"}
            Case 105 : Fmts = {"dd-MM-yyyy", "d-M-yyyy"}
            Case Else : Fmts = {"dd/MM/yyyy", "d/M/yyyy", "dd/MM/yyyy HH:mm:ss", "dd/MM/yyyy HH:mm", "dd/MM/yy", "dd/MM/yy HH:mm", "dd/MM/yy HH:mm:ss", "yyyyMMdd", "yyyy-MM-ddTHH:mm:ss.fffK", "yyyy/MM/dd", "dd.MM.yyyy", "yyyyMMdd HH:mm:ss"}
        End Select
        If Date.TryParseExact(S, Fmts, Inv, DateTimeStyles.None, D) Then Return D
        If Date.TryParse(S, CultureInfo.GetCultureInfo("fr-FR"), DateTimeStyles.None, D) Then Return D
        Throw New SqlException("Conversion failed when converting date and/or time from character string.", 241)
    End Function

    ''' <summary>A value written to a date column as SQL Server converts it (text in the stand-in's ISO form); unchanged when it is no date.</summary>
    Function NormDate(V As Object, DateOnly As Boolean) As Object
        If IsNull(V) OrElse TypeOf V Is Byte() Then Return V
        Try
            Dim D = ToDate(V)
            If DateOnly Then D = D.Date
            Return TypeMap.DateText(D)
        Catch
            Return V
        End Try
    End Function

    Function DateStyle(D As Date, Style As Integer) As String
        Select Case Style Mod 100
            Case 1 : Return D.ToString(If(Style >= 100, "MM/dd/yyyy", "MM/dd/yy"), Inv)
            Case 3 : Return D.ToString(If(Style >= 100, "dd/MM/yyyy", "dd/MM/yy"), Inv)
            Case 4 : Return D.ToString(If(Style >= 100, "dd.MM.yyyy", "dd.MM.yy"), Inv)
            Case 5 : Return D.ToString(If(Style >= 100, "dd-MM-yyyy", "dd-MM-yy"), Inv)
            Case 8, 14, 24 : Return D.ToString("HH:mm:ss", Inv)
            Case 12 : Return D.ToString(If(Style >= 100, "yyyyMMdd", "yyMMdd"), Inv)
            Case 20 : Return D.ToString("yyyy-MM-dd HH:mm:ss", Inv)
            Case 21, 25 : Return D.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
            Case 23 : Return D.ToString("yyyy-MM-dd", Inv)
            Case 26 : Return D.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv)
        End Select
        Return D.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
    End Function

    ''' <summary>CONVERT/CAST to a T-SQL type, the value returned as SQLite stores it.</summary>
    Function ConvertTo(TypeDecl As String, V As Object, Style As Object, TryOnly As Boolean) As Object
        If IsNull(V) Then Return DBNull.Value
        Dim Bn = TypeMap.BaseName(TypeDecl)
        Dim St = If(IsNull(Style), 0, Convert.ToInt32(Style))
        Try
            Select Case Bn
                Case "nvarchar", "varchar", "nchar", "char", "ntext", "text", "sysname", "xml"
                    Dim S As String
                    If TypeOf V Is String AndAlso St > 0 AndAlso Regex.IsMatch(CStr(V), "^\d{4}-\d{2}-\d{2}") Then
                        S = DateStyle(ToDate(V), St)
                    Else
                        S = Str(V)
                    End If
                    Dim Sz = TypeMap.Sizes(TypeDecl)(0)
                    If Sz = 0 AndAlso Not TypeDecl.Contains("(") Then Sz = 30
                    If Sz > 0 AndAlso S.Length > Sz Then S = S.Substring(0, Sz)
                    If (Bn = "nchar" OrElse Bn = "char") AndAlso Sz > 0 Then S = S.PadRight(Sz)
                    Return S
                Case "int", "integer", "bigint", "smallint", "tinyint"
                    If TypeOf V Is Long Then Return V
                    If TypeOf V Is Double Then Return CLng(Math.Truncate(CDbl(V)))
                    Dim S = Str(V).Trim()
                    Dim L As Long
                    ' Every integer type accepts the whole Long range here. SQL Server raises an
                    ' arithmetic overflow error when the value does not fit int, smallint or
                    ' tinyint, for example CONVERT(int, '3000000000') or a negative tinyint.
                    If Long.TryParse(S, NumberStyles.AllowLeadingSign, Inv, L) Then Return L
                    Throw New SqlException("Conversion failed when converting the nvarchar value '" & S & "' to data type " & Bn & ".", 245)
                Case "bit"
                    If IsNumber(V) Then Return If(ToDouble(V) <> 0, 1L, 0L)
                    Dim S = Str(V).Trim().ToLowerInvariant()
                    If S = "true" Then Return 1L
                    If S = "false" Then Return 0L
                    Dim D As Double
                    If Double.TryParse(S, NumberStyles.Float, Inv, D) Then Return If(D <> 0, 1L, 0L)
                    Throw New SqlException("Conversion failed when converting the nvarchar value '" & S & "' to data type bit.", 245)
                Case "decimal", "numeric", "money", "smallmoney", "float", "real"
                    Dim D As Double
                    If IsNumber(V) Then
                        D = ToDouble(V)
                    ElseIf Not Double.TryParse(Str(V).Trim(), NumberStyles.Float, Inv, D) Then
                        Throw New SqlException("Error converting data type nvarchar to " & Bn & ".", 8114)
                    End If
                    Dim Sz = TypeMap.Sizes(TypeDecl)
                    If (Bn = "decimal" OrElse Bn = "numeric") Then D = Math.Round(D, Sz(2), MidpointRounding.AwayFromZero)
                    If (Bn = "money" OrElse Bn = "smallmoney") Then D = Math.Round(D, 4)
                    Return D
                Case "datetime", "datetime2", "smalldatetime", "date", "datetimeoffset"
                    Dim D = ToDate(V, St)
                    If Bn = "date" Then D = D.Date
                    Return TypeMap.DateText(D)
                Case "time"
                    Return ToDate(V, St).ToString("HH:mm:ss", Inv)
                Case "uniqueidentifier"
                    Return New Guid(Str(V).Trim()).ToString().ToUpperInvariant()
                Case "varbinary", "binary", "image"
                    If TypeOf V Is Byte() Then Return V
                    Return Encoding.Unicode.GetBytes(Str(V))
            End Select
            Return V
        Catch ex As Exception When TryOnly
            Return DBNull.Value
        Catch ex As FormatException
            Throw New SqlException("Conversion failed when converting the value '" & Str(V) & "' to data type " & Bn & ".", 245)
        End Try
    End Function

    Function PartOf(P As String) As String
        Select Case P.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "year"
            Case "quarter", "qq", "q" : Return "quarter"
            Case "month", "mm", "m" : Return "month"
            Case "dayofyear", "dy", "y" : Return "dayofyear"
            Case "day", "dd", "d" : Return "day"
            Case "week", "wk", "ww" : Return "week"
            Case "weekday", "dw", "w" : Return "weekday"
            Case "hour", "hh" : Return "hour"
            Case "minute", "mi", "n" : Return "minute"
            Case "second", "ss", "s" : Return "second"
            Case "millisecond", "ms" : Return "millisecond"
        End Select
        Return P.ToLowerInvariant()
    End Function

    Function DateAdd(P As String, N As Long, D As Date) As Date
        Select Case PartOf(P)
            Case "year" : Return D.AddYears(CInt(N))
            Case "quarter" : Return D.AddMonths(CInt(N) * 3)
            Case "month" : Return D.AddMonths(CInt(N))
            Case "week" : Return D.AddDays(N * 7)
            Case "hour" : Return D.AddHours(N)
            Case "minute" : Return D.AddMinutes(N)
            Case "second" : Return D.AddSeconds(N)
            Case "millisecond" : Return D.AddMilliseconds(N)
        End Select
        Return D.AddDays(N)
    End Function

    Function DateDiff(P As String, A As Date, B As Date) As Long
        Select Case PartOf(P)
            Case "year" : Return B.Year - A.Year
            Case "quarter" : Return (B.Year - A.Year) * 4 + ((B.Month - 1) \ 3 - (A.Month - 1) \ 3)
            Case "month" : Return (B.Year - A.Year) * 12 + B.Month - A.Month
            Case "week" : Return CLng(Math.Floor((B.Date.AddDays(-CInt(B.DayOfWeek)) - A.Date.AddDays(-CInt(A.DayOfWeek))).TotalDays / 7))
            Case "hour" : Return CLng((New Date(B.Year, B.Month, B.Day, B.Hour, 0, 0) - New Date(A.Year, A.Month, A.Day, A.Hour, 0, 0)).TotalHours)
            Case "minute" : Return CLng((B.AddSeconds(-B.Second).AddMilliseconds(-B.Millisecond) - A.AddSeconds(-A.Second).AddMilliseconds(-A.Millisecond)).TotalMinutes)
            Case "second" : Return CLng(Math.Floor((B.AddMilliseconds(-B.Millisecond) - A.AddMilliseconds(-A.Millisecond)).TotalSeconds))
            Case "millisecond" : Return CLng((B - A).TotalMilliseconds)
        End Select
        Return CLng((B.Date - A.Date).TotalDays)
    End Function

    Function DatePart(P As String, D As Date) As Long
        Select Case PartOf(P)
            Case "year" : Return D.Year
            Case "quarter" : Return (D.Month - 1) \ 3 + 1
            Case "month" : Return D.Month
            Case "dayofyear" : Return D.DayOfYear
            Case "week" : Return CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(D, CalendarWeekRule.FirstDay, DayOfWeek.Sunday)
            ' Weekday always counts Sunday as 1. In SQL Server the result follows the session's
            ' SET DATEFIRST setting.
            Case "weekday" : Return CInt(D.DayOfWeek) + 1
            Case "hour" : Return D.Hour
            Case "minute" : Return D.Minute
            Case "second" : Return D.Second
            Case "millisecond" : Return D.Millisecond
        End Select
        Return D.Day
    End Function

    ''' <summary>T-SQL LIKE (case-insensitive, % _ [set] [^set]) as a regular expression.</summary>
    Private ReadOnly LikeCache As New Dictionary(Of String, Regex)

    Function LikeRegex(Pattern As String, Esc As String) As Regex
        Dim Key = Pattern & ChrW(0) & Esc
        SyncLock LikeCache
            Dim R As Regex = Nothing
            If LikeCache.TryGetValue(Key, R) Then Return R
            Dim Sb As New StringBuilder("^")
            Dim I = 0
            While I < Pattern.Length
                Dim C = Pattern(I)
                If Esc <> "" AndAlso C = Esc(0) AndAlso I + 1 < Pattern.Length Then
                    Sb.Append(Regex.Escape(Pattern(I + 1).ToString()))
                    I += 2
                    Continue While
                End If
                Select Case C
                    Case "%"c : Sb.Append("[\s\S]*")
                    Case "_"c : Sb.Append("[\s\S]")
                    Case "["c
                        Dim E = Pattern.IndexOf("]"c, I + 1)
                        If E < 0 Then
                            Sb.Append("\[")
                        Else
                            Dim Inner = Pattern.Substring(I + 1, E - I - 1)
                            Dim Neg = Inner.StartsWith("^")
                            If Neg Then Inner = Inner.Substring(1)
                            Sb.Append("[").Append(If(Neg, "^", "")).Append(Inner.Replace("\", "\\").Replace("[", "\[")).Append("]")
                            I = E
                        End If
                    Case Else : Sb.Append(Regex.Escape(C.ToString()))
                End Select
                I += 1
            End While
            Sb.Append("$")
            R = New Regex(Sb.ToString(), RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant Or RegexOptions.Singleline)
            LikeCache(Key) = R
            Return R
        End SyncLock
    End Function

    Function Hash(Name As String) As Long
        Dim H As UInteger = 2166136261UI
        For Each C In Name.ToUpperInvariant()
            H = CUInt((CULng(H Xor CUInt(AscW(C))) * 16777619UL) And &HFFFFFFFFUL)
        Next
        Return CLng(H And &H3FFFFFFFUI) + 1000
    End Function

    Function UnQuoteName(S As String) As String
        Dim P = Str(S).Split("."c).Last().Trim()
        If P.StartsWith("[") AndAlso P.EndsWith("]") Then P = P.Substring(1, P.Length - 2)
        If P.StartsWith("""") AndAlso P.EndsWith("""") Then P = P.Substring(1, P.Length - 2)
        Return P
    End Function
End Module

<SqliteFunction(Name:="TSQL_CI", FuncType:=FunctionType.Collation)>
Friend Class CollationCi
    Inherits SqliteFunction
    Public Overrides Function Compare(param1 As String, param2 As String) As Integer
        Return CultureInfo.InvariantCulture.CompareInfo.Compare(param1.TrimEnd(" "c), param2.TrimEnd(" "c), CompareOptions.IgnoreCase)
    End Function
End Class

<SqliteFunction(Name:="like", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnLike2
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) OrElse IsNull(args(1)) Then Return DBNull.Value
        Return If(LikeRegex(Str(args(0)), "").IsMatch(Str(args(1))), 1L, 0L)
    End Function
End Class

<SqliteFunction(Name:="like", Arguments:=3, FuncType:=FunctionType.Scalar)>
Friend Class FnLike3
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) OrElse IsNull(args(1)) Then Return DBNull.Value
        Return If(LikeRegex(Str(args(0)), Str(args(2))).IsMatch(Str(args(1))), 1L, 0L)
    End Function
End Class

<SqliteFunction(Name:="TSQL_UDF", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnUdf
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return Sess().CallFunction(CStr(args(0)), args.Skip(1).ToArray())
    End Function
End Class

<SqliteFunction(Name:="TSQL_DATENORM", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnDateNorm
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return NormDate(args(0), Convert.ToInt64(args(1)) <> 0)
    End Function
End Class

<SqliteFunction(Name:="TSQL_TRIGROW", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnTrigRow
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Dim S = Session.Current
        If S IsNot Nothing Then S.RecordTriggerRow(CStr(args(0)), CStr(args(1)), args(2), args.Skip(3).ToArray())
        Return DBNull.Value
    End Function
End Class

<SqliteFunction(Name:="TSQL_VALUENORM", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnValueNorm
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Try
            Return ConvertTo(CStr(args(1)), args(0), Nothing, False)
        Catch
            Return args(0)
        End Try
    End Function
End Class

<SqliteFunction(Name:="TSQL_PLUS", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnPlus
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return Plus(args(0), args(1))
    End Function
End Class

<SqliteFunction(Name:="TSQL_CONVERT", Arguments:=4, FuncType:=FunctionType.Scalar)>
Friend Class FnConvert
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return ConvertTo(CStr(args(0)), args(1), args(2), Convert.ToInt64(args(3)) <> 0)
    End Function
End Class

<SqliteFunction(Name:="USER_NAME", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnUserName
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Dim S = Sess()
        If args.Length = 0 OrElse IsNull(args(0)) Then Return S.UserName
        Dim Id = Convert.ToInt64(args(0))
        If Id = 1 Then Return "dbo"
        For Each R As DataRow In S.Query("SELECT name FROM __users").Rows
            If Hash(CStr(R(0))) = Id Then Return CStr(R(0))
        Next
        Return DBNull.Value
    End Function
End Class

<SqliteFunction(Name:="USER_ID", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnUserId
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Dim S = Sess()
        Dim N = If(args.Length = 0 OrElse IsNull(args(0)), S.UserName, Str(args(0)))
        If N.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then Return 1L
        If N.Equals("guest", StringComparison.OrdinalIgnoreCase) Then Return 2L
        If Convert.ToInt64(S.Query("SELECT COUNT(*) FROM __users WHERE name = @p0", N).Rows(0)(0)) = 0 Then Return DBNull.Value
        Return Hash(N)
    End Function
End Class

<SqliteFunction(Name:="SUSER_SNAME", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnSuserSname
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        ' The optional argument is ignored and the session login is always returned. SQL Server's
        ' SUSER_SNAME(sid) returns the login that owns the given SID.
        Return Sess().Login
    End Function
End Class

<SqliteFunction(Name:="SUSER_NAME", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnSuserName
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        ' The optional argument is ignored here too. SQL Server's SUSER_NAME(id) looks up the
        ' login with that id.
        Return Sess().Login
    End Function
End Class

<SqliteFunction(Name:="IS_SRVROLEMEMBER", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnIsSrvRoleMember
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        ' Only sysadmin can give 1, and any optional login argument is ignored. SQL Server checks
        ' the named login and returns NULL for a role or login that is not valid.
        Return If(Str(args(0)).Equals("sysadmin", StringComparison.OrdinalIgnoreCase) AndAlso Sess().IsSysadmin, 1L, 0L)
    End Function
End Class

<SqliteFunction(Name:="IS_MEMBER", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnIsMember
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Dim S = Sess()
        Dim R = Str(args(0))
        If S.UserName = "dbo" AndAlso (R.Equals("db_owner", StringComparison.OrdinalIgnoreCase) OrElse R.Equals("public", StringComparison.OrdinalIgnoreCase)) Then Return 1L
        If R.Equals("public", StringComparison.OrdinalIgnoreCase) Then Return 1L
        Return If(Convert.ToInt64(S.Query("SELECT COUNT(*) FROM __rolemembers WHERE role = @p0 AND member = @p1", R, S.UserName).Rows(0)(0)) > 0, 1L, 0L)
    End Function
End Class

<SqliteFunction(Name:="GETDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
Friend Class FnGetDate
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return TypeMap.DateText(Now)
    End Function
End Class

<SqliteFunction(Name:="SYSDATETIME", Arguments:=0, FuncType:=FunctionType.Scalar)>
Friend Class FnSysDateTime
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return TypeMap.DateText(Now)
    End Function
End Class

<SqliteFunction(Name:="GETUTCDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
Friend Class FnGetUtcDate
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return TypeMap.DateText(Date.UtcNow)
    End Function
End Class

<SqliteFunction(Name:="NEWID", Arguments:=0, FuncType:=FunctionType.Scalar)>
Friend Class FnNewId
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return Guid.NewGuid().ToString().ToUpperInvariant()
    End Function
End Class

<SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnLen
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Return CLng(Str(args(0)).TrimEnd(" "c).Length)
    End Function
End Class

<SqliteFunction(Name:="DATALENGTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnDataLength
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        If TypeOf args(0) Is Byte() Then Return CLng(CType(args(0), Byte()).Length)
        ' Every Long counts as 4 bytes. SQL Server's DATALENGTH gives 8 for a bigint.
        If TypeOf args(0) Is Long Then Return 4L
        If TypeOf args(0) Is Double Then Return 8L
        ' Every string counts 2 bytes per character. SQL Server gives 1 byte per character for
        ' varchar values.
        Return CLng(Str(args(0)).Length * 2)
    End Function
End Class

<SqliteFunction(Name:="CHARINDEX", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnCharIndex
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) OrElse IsNull(args(1)) Then Return DBNull.Value
        Dim Start = If(args.Length > 2 AndAlso Not IsNull(args(2)), Math.Max(1, Convert.ToInt32(args(2))), 1)
        Dim S = Str(args(1)), F = Str(args(0))
        If Start > S.Length Then Return 0L
        Return CLng(CultureInfo.InvariantCulture.CompareInfo.IndexOf(S, F, Start - 1, CompareOptions.IgnoreCase) + 1)
    End Function
End Class

<SqliteFunction(Name:="PATINDEX", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnPatIndex
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) OrElse IsNull(args(1)) Then Return DBNull.Value
        Dim P = Str(args(0))
        Dim S = Str(args(1))
        ' Leading and trailing % are stripped and the search is unanchored, so a pattern matches
        ' anywhere in the text. For example, 'abc%' against 'xabc' gives 2 here, while SQL Server
        ' anchors the pattern and returns 0.
        Dim R = LikeRegex(P.TrimStart("%"c).TrimEnd("%"c), "")
        Dim Rx As New Regex(R.ToString().TrimStart("^"c).TrimEnd("$"c), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim M = Rx.Match(S)
        Return If(M.Success, CLng(M.Index + 1), 0L)
    End Function
End Class

<SqliteFunction(Name:="TSQL_LEFT", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnLeft
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) OrElse IsNull(args(1)) Then Return DBNull.Value
        Dim S = Str(args(0))
        ' A negative length is clamped to 0, which gives an empty string. SQL Server raises
        ' "Invalid length parameter passed to the left function".
        Dim N = Math.Max(0, Convert.ToInt32(args(1)))
        Return If(N >= S.Length, S, S.Substring(0, N))
    End Function
End Class

<SqliteFunction(Name:="TSQL_RIGHT", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnRight
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) OrElse IsNull(args(1)) Then Return DBNull.Value
        Dim S = Str(args(0))
        ' A negative length is clamped to 0, which gives an empty string. SQL Server raises an
        ' invalid length error for RIGHT.
        Dim N = Math.Max(0, Convert.ToInt32(args(1)))
        Return If(N >= S.Length, S, S.Substring(S.Length - N))
    End Function
End Class

<SqliteFunction(Name:="TSQL_UPPER", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnUpper
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Return Str(args(0)).ToUpperInvariant()
    End Function
End Class

<SqliteFunction(Name:="TSQL_LOWER", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnLower
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Return Str(args(0)).ToLowerInvariant()
    End Function
End Class

<SqliteFunction(Name:="TSQL_DATEADD", Arguments:=3, FuncType:=FunctionType.Scalar)>
Friend Class FnDateAdd
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(1)) OrElse IsNull(args(2)) Then Return DBNull.Value
        Return TypeMap.DateText(DateAdd(Str(args(0)), CLng(ToDouble(args(1))), ToDate(args(2))))
    End Function
End Class

<SqliteFunction(Name:="TSQL_DATEDIFF", Arguments:=3, FuncType:=FunctionType.Scalar)>
Friend Class FnDateDiff
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(1)) OrElse IsNull(args(2)) Then Return DBNull.Value
        Return DateDiff(Str(args(0)), ToDate(args(1)), ToDate(args(2)))
    End Function
End Class

<SqliteFunction(Name:="TSQL_DATEPART", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnDatePart
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(1)) Then Return DBNull.Value
        Return DatePart(Str(args(0)), ToDate(args(1)))
    End Function
End Class

<SqliteFunction(Name:="TSQL_DATENAME", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnDateName
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(1)) Then Return DBNull.Value
        Dim D = ToDate(args(1))
        ' Month and weekday names always come from the fr-FR culture, in its lowercase spelling.
        ' SQL Server takes them from the session language set by SET LANGUAGE.
        Dim Fr = CultureInfo.GetCultureInfo("fr-FR")
        Select Case PartOf(Str(args(0)))
            Case "month" : Return Fr.DateTimeFormat.GetMonthName(D.Month)
            Case "weekday" : Return Fr.DateTimeFormat.GetDayName(D.DayOfWeek)
        End Select
        Return DatePart(Str(args(0)), D).ToString()
    End Function
End Class

<SqliteFunction(Name:="YEAR", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnYear
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Return CLng(ToDate(args(0)).Year)
    End Function
End Class

<SqliteFunction(Name:="MONTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnMonth
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Return CLng(ToDate(args(0)).Month)
    End Function
End Class

<SqliteFunction(Name:="DAY", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnDay
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Return CLng(ToDate(args(0)).Day)
    End Function
End Class

''' <summary>
''' Only the one-argument form is registered. SQL Server's EOMONTH also accepts a second argument
''' giving a number of months to add.
''' </summary>
<SqliteFunction(Name:="EOMONTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnEoMonth
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Dim D = ToDate(args(0))
        Return TypeMap.DateText(New Date(D.Year, D.Month, 1).AddMonths(1).AddDays(-1))
    End Function
End Class

<SqliteFunction(Name:="DATEFROMPARTS", Arguments:=3, FuncType:=FunctionType.Scalar)>
Friend Class FnDateFromParts
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If args.Any(Function(A) IsNull(A)) Then Return DBNull.Value
        Return TypeMap.DateText(New Date(Convert.ToInt32(args(0)), Convert.ToInt32(args(1)), Convert.ToInt32(args(2))))
    End Function
End Class

<SqliteFunction(Name:="ISNUMERIC", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnIsNumeric
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return 0L
        If IsNumber(args(0)) Then Return 1L
        Dim D As Double
        ' The parse uses the invariant culture, whose currency symbol is not $. So '$12', '-' or
        ' '.' give 0 here, while SQL Server's ISNUMERIC returns 1 for each of them.
        Return If(Double.TryParse(Str(args(0)).Trim(), NumberStyles.Float Or NumberStyles.AllowCurrencySymbol, Inv, D), 1L, 0L)
    End Function
End Class

<SqliteFunction(Name:="SPACE", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnSpace
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        ' A negative count gives an empty string here. SQL Server's SPACE returns NULL for a
        ' negative count.
        Return New String(" "c, Math.Max(0, Convert.ToInt32(args(0))))
    End Function
End Class

<SqliteFunction(Name:="REPLICATE", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnReplicate
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) OrElse IsNull(args(1)) Then Return DBNull.Value
        ' A negative count gives an empty string here. SQL Server's REPLICATE returns NULL for a
        ' negative count.
        Return String.Concat(Enumerable.Repeat(Str(args(0)), Math.Max(0, Convert.ToInt32(args(1)))))
    End Function
End Class

<SqliteFunction(Name:="REVERSE", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnReverse
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Return New String(Str(args(0)).Reverse().ToArray())
    End Function
End Class

<SqliteFunction(Name:="STUFF", Arguments:=4, FuncType:=FunctionType.Scalar)>
Friend Class FnStuff
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) OrElse IsNull(args(1)) OrElse IsNull(args(2)) Then Return DBNull.Value
        Dim S = Str(args(0))
        Dim St = Convert.ToInt32(args(1)), L = Convert.ToInt32(args(2))
        If St < 1 OrElse St > S.Length OrElse L < 0 Then Return DBNull.Value
        Return S.Substring(0, St - 1) & If(IsNull(args(3)), "", Str(args(3))) & If(St - 1 + L < S.Length, S.Substring(St - 1 + L), "")
    End Function
End Class

<SqliteFunction(Name:="CONCAT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnConcat
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return String.Concat(args.Select(Function(A) If(IsNull(A), "", Str(A))))
    End Function
End Class

<SqliteFunction(Name:="CONCAT_WS", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnConcatWs
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return String.Join(Str(args(0)), args.Skip(1).Where(Function(A) Not IsNull(A)).Select(Function(A) Str(A)))
    End Function
End Class

<SqliteFunction(Name:="STR", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnStr
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Dim L = If(args.Length > 1, Convert.ToInt32(args(1)), 10)
        Dim D = If(args.Length > 2, Convert.ToInt32(args(2)), 0)
        ' A number wider than the requested length is returned in full, only left-padded. SQL
        ' Server's STR returns asterisks when the number does not fit, so STR(123456, 3) gives
        ' '***'.
        Return Math.Round(ToDouble(args(0)), D, MidpointRounding.AwayFromZero).ToString("F" & D, Inv).PadLeft(L)
    End Function
End Class

<SqliteFunction(Name:="FORMAT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnFormat
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        ' When no culture argument is given, fr-FR is used. SQL Server uses the session language
        ' instead.
        Dim Cu = If(args.Length > 2 AndAlso Not IsNull(args(2)), CultureInfo.GetCultureInfo(Str(args(2))), CultureInfo.GetCultureInfo("fr-FR"))
        Dim F = Str(args(1))
        If TypeOf args(0) Is String AndAlso Regex.IsMatch(CStr(args(0)), "^\d{4}-\d{2}-\d{2}") Then Return ToDate(args(0)).ToString(F, Cu)
        Return ToDouble(args(0)).ToString(F, Cu)
    End Function
End Class

<SqliteFunction(Name:="TSQL_FLOOR", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnFloor
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        If TypeOf args(0) Is Long Then Return args(0)
        Return Math.Floor(ToDouble(args(0)))
    End Function
End Class

<SqliteFunction(Name:="TSQL_CEILING", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnCeiling
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        If TypeOf args(0) Is Long Then Return args(0)
        Return Math.Ceiling(ToDouble(args(0)))
    End Function
End Class

<SqliteFunction(Name:="TSQL_POWER", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnPower
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) OrElse IsNull(args(1)) Then Return DBNull.Value
        Return Math.Pow(ToDouble(args(0)), ToDouble(args(1)))
    End Function
End Class

<SqliteFunction(Name:="TSQL_SQRT", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnSqrt
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Return Math.Sqrt(ToDouble(args(0)))
    End Function
End Class

<SqliteFunction(Name:="TSQL_LOG", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnLog
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        If args.Length > 1 Then Return Math.Log(ToDouble(args(0)), ToDouble(args(1)))
        Return Math.Log(ToDouble(args(0)))
    End Function
End Class

<SqliteFunction(Name:="TSQL_EXP", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnExp
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Return Math.Exp(ToDouble(args(0)))
    End Function
End Class

<SqliteFunction(Name:="TSQL_PI", Arguments:=0, FuncType:=FunctionType.Scalar)>
Friend Class FnPi
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return Math.PI
    End Function
End Class

<SqliteFunction(Name:="TSQL_SIGN", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnSign
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Return CLng(Math.Sign(ToDouble(args(0))))
    End Function
End Class

<SqliteFunction(Name:="OBJECT_ID", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnObjectId
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Dim N = UnQuoteName(Str(args(0)))
        Dim O = Catalog.FindObject(Sess(), N)
        If O Is Nothing Then Return DBNull.Value
        If args.Length > 1 AndAlso Not IsNull(args(1)) AndAlso Not Str(args(1)).Trim().Equals(O.Value.Value.Trim(), StringComparison.OrdinalIgnoreCase) Then Return DBNull.Value
        Return Hash(O.Value.Key)
    End Function
End Class

<SqliteFunction(Name:="OBJECT_NAME", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FnObjectName
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        If IsNull(args(0)) Then Return DBNull.Value
        Dim Id = Convert.ToInt64(args(0))
        For Each O In Catalog.AllObjects(Sess())
            If Hash(O.Name) = Id Then Return O.Name
        Next
        Return DBNull.Value
    End Function
End Class

<SqliteFunction(Name:="COL_LENGTH", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FnColLength
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Dim D = Sess().LoadTable(UnQuoteName(Str(args(0))))
        If D Is Nothing Then Return DBNull.Value
        Dim C = D.Col(Str(args(1)))
        If C Is Nothing Then Return DBNull.Value
        Return CLng(Catalog.MaxLength(C.TypeDecl))
    End Function
End Class

<SqliteFunction(Name:="IDENT_CURRENT", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnIdentCurrent
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Dim S = Sess()
        Dim D = S.LoadTable(UnQuoteName(Str(args(0))))
        If D Is Nothing OrElse D.IdentityCol Is Nothing Then Return DBNull.Value
        Return Catalog.LastIdentity(S, D)
    End Function
End Class

<SqliteFunction(Name:="HAS_DBACCESS", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FnHasDbAccess
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        ' The argument is ignored and 1 is always returned. SQL Server returns 0 when the user has
        ' no access to the database and NULL for an invalid database name.
        Return 1L
    End Function
End Class
