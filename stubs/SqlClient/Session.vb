' Stands in for SQL Server: one open connection of the stand-in server to a database held in a SQLite file.
Imports System.IO

Friend Class VarSlot
    Public Name As String
    Public TypeDecl As String
    Public Value As Object = DBNull.Value
    Public TableName As String
End Class

Friend Class Scope
    Public Vars As New Dictionary(Of String, VarSlot)(StringComparer.OrdinalIgnoreCase)
End Class

Partial Friend Class Session
    Public Folder As String
    Public ServerName As String
    Public DatabaseName As String = ""
    Public Login As String = ""
    Public UserName As String = ""
    Public IsSysadmin As Boolean
    Public Sq As SqliteConnection
    Public IsClosed As Boolean
    Public LastIdentity As Object
    Public ScopeIdentity As Object
    Public RowCount As Long
    Public TranCount As Integer
    Public NoCount As Boolean
    Public CurrentScope As New Scope()
    Private _Cancelled As Boolean
    Private _RunningCmd As SqliteCommand

    <ThreadStatic> Public Shared Current As Session
    Private Shared ReadOnly Sessions As New List(Of Session)

    Sub New(Connection As SqlConnection)
        Dim Csb As New SqlConnectionStringBuilder(Connection.ConnectionString)
        ServerName = Csb.DataSource
        Folder = Storage.ServerFolder(ServerName)
        Dim User = Csb.UserID, Pwd = Csb.Password
        If Csb.IntegratedSecurity Then
            User = If(Environment.UserDomainName <> "" AndAlso Environment.UserDomainName <> Environment.MachineName, Environment.UserDomainName & "\", "") & Environment.UserName
            Pwd = Nothing
        End If
        Dim MasterFile = Path.Combine(Folder, "master.sqlite")
        If Not File.Exists(MasterFile) Then
            ' With no master file, a SQL login named sa calls Storage.CreateServer with its
            ' password and then connects, whereas a real client only fails with error 53 when no
            ' server answers; any other login gets that error here as well.
            If Not Csb.IntegratedSecurity AndAlso User.Equals("sa", StringComparison.OrdinalIgnoreCase) Then
                Storage.CreateServer(Folder, Pwd)
            Else
                Throw New SqlException("A network-related or instance-specific error occurred while establishing a connection to SQL Server. The server was not found or was not accessible. Verify that the instance name is correct and that SQL Server is configured to allow remote connections. (provider: Named Pipes Provider, error: 40 - Could not open a connection to SQL Server)", 53)
            End If
        End If
        Dim DefaultDb As String = "master"
        Using M = Storage.OpenFile(MasterFile)
            Storage.InitDatabase(M, True)
            Dim Found As Boolean
            Using Cmd As New SqliteCommand("SELECT name, password, default_db, is_windows, disabled, sysadmin FROM __logins WHERE name = @n", M)
                Cmd.Parameters.AddWithValue("@n", User)
                Using R = Cmd.ExecuteReader()
                    If R.Read() Then
                        Found = True
                        Dim IsWin = Convert.ToInt64(R.GetValue(3)) <> 0
                        Dim Stored = If(R.IsDBNull(1), "", R.GetString(1))
                        If IsWin <> Csb.IntegratedSecurity OrElse (Not IsWin AndAlso Stored <> If(Pwd, "")) Then Found = False
                        If Found AndAlso Convert.ToInt64(R.GetValue(4)) <> 0 Then Throw New SqlException("Login failed for user '" & User & "'. Reason: The account is disabled.", 18470)
                        Login = R.GetString(0)
                        If Not R.IsDBNull(2) Then DefaultDb = R.GetString(2)
                        IsSysadmin = Convert.ToInt64(R.GetValue(5)) <> 0
                    End If
                End Using
            End Using
            If Not Found Then Throw New SqlException("Login failed for user '" & User & "'.", 18456)
        End Using
        Dim Db = Csb.InitialCatalog
        If Db = "" Then Db = DefaultDb
        OpenDatabase(Db)
        SyncLock Sessions
            Sessions.Add(Me)
        End SyncLock
    End Sub

    ''' <summary>Opens the SQLite file of a database after checking that the login has a user there.</summary>
    Sub OpenDatabase(Db As String)
        Dim FileOf As String = Nothing, Canon As String = Nothing
        Using M = Storage.OpenFile(Path.Combine(Folder, "master.sqlite"))
            Using Cmd As New SqliteCommand("SELECT name, file FROM __databases WHERE name = @n", M)
                Cmd.Parameters.AddWithValue("@n", Db)
                Using R = Cmd.ExecuteReader()
                    If R.Read() Then
                        Canon = R.GetString(0)
                        FileOf = R.GetString(1)
                    End If
                End Using
            End Using
        End Using
        If FileOf Is Nothing OrElse Not File.Exists(Path.Combine(Folder, FileOf)) Then
            Throw New SqlException("Cannot open database """ & Db & """ requested by the login. The login failed." & vbCrLf & "Login failed for user '" & Login & "'.", 4060)
        End If
        Dim C = Storage.OpenFile(Path.Combine(Folder, FileOf))
        Storage.InitDatabase(C, Canon.Equals("master", StringComparison.OrdinalIgnoreCase))
        Dim U As String = Nothing
        If IsSysadmin Then
            U = "dbo"
        Else
            Using Cmd As New SqliteCommand("SELECT name FROM __users WHERE login = @l AND issqlrole = 0", C)
                Cmd.Parameters.AddWithValue("@l", Login)
                Dim V = Cmd.ExecuteScalar()
                If V IsNot Nothing AndAlso Not TypeOf V Is DBNull Then U = V.ToString()
            End Using
            If U Is Nothing AndAlso Canon.Equals("master", StringComparison.OrdinalIgnoreCase) Then U = "guest"
        End If
        If U Is Nothing Then
            C.Dispose()
            Throw New SqlException("Cannot open database """ & Db & """ requested by the login. The login failed." & vbCrLf & "Login failed for user '" & Login & "'.", 4060)
        End If
        If Sq IsNot Nothing Then Sq.Dispose()
        Sq = C
        DatabaseName = Canon
        UserName = U
        ModuleCache.Clear()
    End Sub

    ''' <summary>Attaches database Db of another server of the stand-in (a linked server) and returns its alias; Nothing when Server is this one or holds no such database.</summary>
    Function AttachLinked(Server As String, Db As String) As String
        Dim F = Path.Combine(Storage.ServerFolder(Server), Storage.FileName(Db))
        If Storage.ServerFolder(Server) = Folder OrElse Not File.Exists(F) Then Return Nothing
        Dim A = "__linked_" & Storage.ServerKey(Server) & "_" & Db
        If Query("SELECT name FROM pragma_database_list WHERE name = @p0", A).Rows.Count = 0 Then NonQuery("ATTACH DATABASE @p0 AS " & Quote(A), F)
        Return A
    End Function

    Function MasterConnection() As SqliteConnection
        Return Storage.OpenFile(Path.Combine(Folder, "master.sqlite"))
    End Function

    Sub Close()
        If IsClosed Then Return
        IsClosed = True
        SyncLock Sessions
            Sessions.Remove(Me)
        End SyncLock
        Try
            Sq?.Dispose()
        Catch
        End Try
        Sq = Nothing
    End Sub

    ''' <summary>SHUTDOWN: closes every connection of this stand-in server.</summary>
    Sub ShutdownServer()
        Dim L As List(Of Session)
        SyncLock Sessions
            L = Sessions.Where(Function(X) X.Folder = Folder).ToList()
        End SyncLock
        For Each X In L
            X.Close()
        Next
    End Sub

    Sub Cancel()
        _Cancelled = True
        Try
            ' sqlite3_interrupt on the running connection (SqliteCommand.Cancel does not reach it).
            Dim Flags = Global.System.Reflection.BindingFlags.NonPublic Or Global.System.Reflection.BindingFlags.Public Or Global.System.Reflection.BindingFlags.Instance
            Dim Base = GetType(SqliteConnection).GetField("_sql", Flags)?.GetValue(Sq)
            Base?.GetType().GetMethod("Cancel", Flags, Nothing, Type.EmptyTypes, Nothing)?.Invoke(Base, Nothing)
        Catch
        End Try
    End Sub

    Sub CheckCancel()
        If _Cancelled Then
            _Cancelled = False
            Throw New SqlException("Operation cancelled by user.", 0)
        End If
    End Sub

    ' ----- Variables -----

    Function FindVar(Name As String) As VarSlot
        Dim V As VarSlot = Nothing
        If CurrentScope.Vars.TryGetValue(Engine.ParamKey(Name), V) Then Return V
        Return Nothing
    End Function

    Shared Function ParamName(Key As String) As String
        Dim Sb As New StringBuilder("@V_")
        For Each C In Key
            Sb.Append(If(Char.IsLetterOrDigit(C) AndAlso AscW(C) < 128, C, "_"c))
        Next
        Sb.Append("_").Append(Math.Abs(Key.GetHashCode() Mod 10000))
        Return Sb.ToString()
    End Function

    ''' <summary>Value of a system variable (@@…), or Nothing when Name is no system variable.</summary>
    Function SystemVar(Name As String) As String
        Select Case Name.ToUpperInvariant()
            Case "@@IDENTITY" : Return If(LastIdentity Is Nothing, "NULL", LastIdentity.ToString())
            Case "@@ROWCOUNT" : Return RowCount.ToString()
            ' @@ERROR is always 0 here, unlike SQL Server, which gives the error number of the
            ' last statement.
            Case "@@ERROR" : Return "0"
            Case "@@TRANCOUNT" : Return TranCount.ToString()
            Case "@@SERVERNAME" : Return QuoteStr(ServerName)
            Case "@@VERSION" : Return QuoteStr("Microsoft SQL Server 2019 (stand-in on SQLite " & SqliteConnection.SQLiteVersion & ")")
            ' @@SPID is 51 for every connection here, whereas SQL Server gives each session its
            ' own id.
            Case "@@SPID" : Return "51"
            ' @@FETCH_STATUS is always -1 here, whatever the last FETCH did.
            Case "@@FETCH_STATUS" : Return "-1"
            ' @@DATEFIRST and @@LANGUAGE are fixed here and do not follow SET DATEFIRST or SET
            ' LANGUAGE.
            Case "@@DATEFIRST" : Return "7"
            Case "@@LANGUAGE" : Return "'Français'"
            Case "@@MAX_PRECISION" : Return "38"
            ' @@NESTLEVEL stays 0 here even inside nested procedure or trigger calls.
            Case "@@NESTLEVEL" : Return "0"
            Case "@@SERVICENAME" : Return QuoteStr(If(ServerName.Contains("\"), ServerName.Substring(ServerName.IndexOf("\"c) + 1), "MSSQLSERVER"))
        End Select
        Return Nothing
    End Function

    ' ----- Running -----

    Function Execute(Text As String, Params As SqlParameterCollection, Command As SqlCommand, KeyInfo As Boolean) As ExecResult
        If IsClosed Then Throw New InvalidOperationException("The connection is closed.")
        Dim Old = Current
        Current = Me
        _Cancelled = False
        ScopeIdentity = Nothing
        Dim SavedScope = CurrentScope
        CurrentScope = New Scope()
        If Params IsNot Nothing Then
            For Each P As SqlParameter In Params
                Dim K = Engine.ParamKey(P.ParameterName)
                ' Only the name and value of each SqlParameter are kept, so its SqlDbType and Size
                ' are ignored; a Value of Nothing becomes NULL here, whereas SqlClient treats such
                ' a parameter as not supplied and only DBNull.Value sends NULL.
                CurrentScope.Vars(K) = New VarSlot With {.Name = K, .Value = If(P.Value Is Nothing, DBNull.Value, P.Value), .TypeDecl = Nothing}
            Next
        End If
        Dim Res As New ExecResult()
        Try
            ' A CommandTimeout of zero or less becomes one hour here, whereas SqlClient waits
            ' without limit when it is 0.
            If Command IsNot Nothing Then Timeout = If(Command.CommandTimeout <= 0, 3600, Command.CommandTimeout)
            For Each B In Lexer.SplitBatches(Text)
                Dim Ctx As New RunContext With {.Text = B, .Toks = Lexer.Lex(B), .Result = Res, .KeyInfo = KeyInfo}
                RunBlock(Ctx, 0, Ctx.Toks.Count)
            Next
        Catch ex As SqliteException
            Throw Translate(ex)
        Finally
            EndScope(CurrentScope)
            CurrentScope = SavedScope
            Current = Old
        End Try
        Return Res
    End Function

    Public Timeout As Integer = 30
    Private Shared ReadOnly Trace As Boolean = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") = "1"

    Shared Function Translate(ex As SqliteException) As SqlException
        Dim M = ex.Message
        Dim I = M.IndexOf(vbLf)
        If I >= 0 Then M = M.Substring(I + 1).Trim()
        ' Any SQLite error not matched below keeps number 50000, which SQL Server gives to
        ' messages raised by RAISERROR without a number; the matched cases keep SQLite's own text
        ' after a SQL Server style prefix instead of naming the constraint or object as SQL Server
        ' does.
        Dim N = 50000
        If M.Contains("UNIQUE constraint failed") OrElse M.Contains("PRIMARY KEY") Then
            N = 2627
            M = "Violation of PRIMARY KEY constraint. Cannot insert duplicate key. " & M
        ElseIf M.Contains("FOREIGN KEY constraint failed") Then
            N = 547
            M = "The statement conflicted with the REFERENCE constraint. " & M
        ElseIf M.Contains("NOT NULL constraint failed") Then
            N = 515
            M = "Cannot insert the value NULL into column. " & M
        ElseIf M.Contains("no such table") Then
            N = 208
            M = "Invalid object name '" & M.Substring(M.LastIndexOf(":"c) + 1).Trim() & "'."
        ElseIf M.Contains("no such column") Then
            N = 207
            M = "Invalid column name '" & M.Substring(M.LastIndexOf(":"c) + 1).Trim() & "'."
        ElseIf M.Contains("no such function") Then
            N = 195
            M = "'" & M.Substring(M.LastIndexOf(":"c) + 1).Trim() & "' is not a recognized built-in function name."
        ElseIf M.Contains("ambiguous column name") Then
            N = 209
            M = "Ambiguous column name '" & M.Substring(M.LastIndexOf(":"c) + 1).Trim() & "'."
        ElseIf M.Contains("interrupted") Then
            N = 0
            M = "Operation cancelled by user."
        ElseIf M.Contains("syntax error") Then
            N = 102
            M = "Incorrect syntax: " & M
        ElseIf M.Contains("CHECK constraint failed") Then
            N = 547
            M = "The statement conflicted with the CHECK constraint. " & M
        End If
        Return New SqlException(M, N, ex)
    End Function

    ''' <summary>Runs one SQLite statement; returns its rows (as a table) or Nothing and the rows changed.</summary>
    Function RunSqlite(Sql As String, Used As IEnumerable(Of String), WantTable As Boolean, ByRef Changed As Integer, Optional Hints As List(Of ColHint) = Nothing, Optional KeyInfo As Boolean = False) As DataTable
        CheckCancel()
        If Trace Then Console.Error.WriteLine("[sqlite] " & Sql)
        Using Cmd As New SqliteCommand(Sql, Sq)
            Cmd.CommandTimeout = Timeout
            If Used IsNot Nothing Then
                For Each K In Used.Distinct(StringComparer.OrdinalIgnoreCase)
                    Dim V = FindVar(K)
                    Cmd.Parameters.AddWithValue(ParamName(K.ToUpperInvariant()), TypeMap.ToStorage(If(V Is Nothing, DBNull.Value, V.Value)))
                Next
            End If
            Dim Prev = _RunningCmd
            _RunningCmd = Cmd
            Try
                If Not WantTable Then
                    Changed = Cmd.ExecuteNonQuery()
                    Return Nothing
                End If
                Using R = Cmd.ExecuteReader()
                    Dim Dt = Materialize(R, Hints, KeyInfo)
                    Changed = R.RecordsAffected
                    Return Dt
                End Using
            Finally
                _RunningCmd = Prev
            End Try
        End Using
    End Function

    Function Scalar(Sql As String, Used As IEnumerable(Of String)) As Object
        Dim N As Integer
        Dim Dt = RunSqlite(Sql, Used, True, N)
        If Dt Is Nothing OrElse Dt.Rows.Count = 0 OrElse Dt.Columns.Count = 0 Then Return DBNull.Value
        Return Dt.Rows(0)(0)
    End Function

    Sub NonQuery(Sql As String, ParamArray Values As Object())
        Using Cmd As New SqliteCommand(Sql, Sq)
            For I = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@p" & I, TypeMap.ToStorage(Values(I)))
            Next
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    Function Query(Sql As String, ParamArray Values As Object()) As DataTable
        Return QueryOn(Sq, Sql, Values)
    End Function

    Shared Function QueryOn(C As SqliteConnection, Sql As String, ParamArray Values As Object()) As DataTable
        Using Cmd As New SqliteCommand(Sql, C)
            For I = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@p" & I, TypeMap.ToStorage(Values(I)))
            Next
            Dim Dt As New DataTable()
            Using R = Cmd.ExecuteReader()
                For I = 0 To R.FieldCount - 1
                    Dt.Columns.Add("c" & I, GetType(Object))
                Next
                While R.Read()
                    Dim Vals(R.FieldCount - 1) As Object
                    For I = 0 To R.FieldCount - 1
                        Vals(I) = RawValue(R, I)
                    Next
                    Dt.Rows.Add(Vals)
                End While
            End Using
            Return Dt
        End Using
    End Function

    Shared Function RawValue(R As SqliteDataReader, I As Integer) As Object
        If R.IsDBNull(I) Then Return DBNull.Value
        Try
            Return R.GetValue(I)
        Catch
        End Try
        Try
            Return R.GetString(I)
        Catch
        End Try
        Return DBNull.Value
    End Function
End Class
