' Wraps SQL Server access behind a connection string: each call opens its own SqlConnection, runs
' its work and closes it, so no connection is kept between calls. The constructors build or parse
' the connection string and then call Login, which sets Username and IpIsServer. The query methods
' bind values as @p0, @p1… through NewCommand and keep the executing command in RunningCommand so
' CancelQuery can stop it. On failure they set LastError and, unless silenced, raise Warning.
' SaveDataRow turns a DataRow's state into INSERT, UPDATE or DELETE and reads the saved row back,
' and a timer poll raises SqlNotification for new messages.
Imports System.Globalization
Imports System.Net
Imports Microsoft.Data.SqlClient

''' <summary>
''' The program's door to its database: every read, write and script goes through one PolyData.
''' A failing statement raises Warning unless the caller asked for no message.
''' </summary>
Public Class PolyData
    ''' <summary>
    ''' Outcome of SaveDataRow: Save when written or when there was nothing to write, SaveError when
    ''' the statement threw, Failed when no row was hit or the setup failed, and DataChanged when
    ''' the read-back altered a value.
    ''' </summary>
    Public Enum SaveResponse
        Save = 0
        SaveError = 1
        Failed = 2
        DataChanged = 3
    End Enum
    Public Event Warning(sender As Object, e As PolyDataWarning)
    Public Event SqlNotification()
    Public Property Server As String
    Public Property Database As String
    Public Property Username As String = ""
    Public Property PassWord As String
    Public Property ConnectionString As String
    Public Property LastError As String = ""
    ''' <summary>
    ''' True when the server host resolves to a loopback address or to one of this machine's own
    ''' addresses; it stays False when resolution fails or the login is refused.
    ''' </summary>
    Public ReadOnly Property IpIsServer As Boolean

    ''' <summary>
    ''' Set by GetDataQuery, GetDataScalar and ExecuteQuery while they run and cleared in their
    ''' Finally; only the latest one is held, and that is the command CancelQuery cancels.
    ''' </summary>
    Private RunningCommand As SqlCommand
    ''' <summary>
    ''' Cache for UserAndGroups, filled on first read and kept for the life of the object.
    ''' </summary>
    Private _UserAndGroups As String
    Private NotificationTimer As Threading.Timer
    ''' <summary>
    ''' Unread count from the previous timer tick. It starts at 0, so a first tick with any unread
    ''' message raises SqlNotification.
    ''' </summary>
    Private LastUnread As Integer

    Public Sub New(ConnectionString As String)
        Me.ConnectionString = ConnectionString
        ' Parsing fills only Server, Database and PassWord; Username comes from Login and not from
        ' the string's user id.
        Dim B As New SqlConnectionStringBuilder(ConnectionString)
        Server = B.DataSource
        Database = B.InitialCatalog
        PassWord = B.Password
        ' This constructor always shows a connection error.
        Login(True)
    End Sub

    Public Sub New(Server As String, Database As String, User As String, Password As String, Optional ShowError As Boolean = True)
        Me.Server = Server
        Me.Database = Database
        Me.PassWord = Password
        ' The builder yields SQL authentication with the given user, and a refused connection
        ' shows up as an empty Username after Login.
        ConnectionString = New SqlConnectionStringBuilder With {.DataSource = Server, .InitialCatalog = Database, .UserID = User, .Password = Password}.ConnectionString
        Login(ShowError)
    End Sub

    ''' <summary>Opens a first connection: Username becomes the database user ("dbo" for sa), "" when the login is refused.</summary>
    Private Sub Login(ShowError As Boolean)
        Try
            Using Cn As New SqlConnection(ConnectionString), Cmd As New SqlCommand("SELECT USER_NAME()", Cn)
                Cn.Open()
                ' The database user, not the login, is what the USER filters in GetConfig,
                ' SetConfig and the notification poll compare against.
                Username = Cmd.ExecuteScalar().ToString
            End Using
        Catch ex As Exception
            Username = ""
            LastError = ex.Message
            If ShowError Then ShowMsg(ex.Message, TypeMessage.Err_Message, Title:="Connexion à " & Server)
            ' Returning here skips the address check, so IpIsServer stays False after a failed
            ' login.
            Return
        End Try
        Try
            Dim Local As IPAddress() = Dns.GetHostAddresses(Dns.GetHostName())
            ' The host name comes before any instance name or port, e.g. "SRV\INST" and "SRV,PORT"
            ' both resolve "SRV". A resolution error is swallowed and leaves IpIsServer False.
            _IpIsServer = Dns.GetHostAddresses(Server.Split("\"c, ","c)(0).Trim).Any(Function(A) IPAddress.IsLoopback(A) OrElse Local.Contains(A))
        Catch
        End Try
    End Sub

    ''' <summary>The user and his group as a SQL list, e.g. 'jdupont','Commerciaux'.</summary>
    Public ReadOnly Property UserAndGroups As String
        Get
            If _UserAndGroups Is Nothing Then
                ' Scalar gives Nothing for no row, NULL or an error, and the result passes through
                ' Isnull before its text is compared with "".
                Dim G As String = Isnull(Scalar("SELECT GROUPE_UTILISATEUR FROM TIERS WHERE DESIGNATION = USER AND UTILISATEUR_SEQUOIA = 1"), "").ToString
                ' Quotes are doubled before wrapping, e.g. user O'Neil in group Ventes gives
                ' 'O''Neil','Ventes', and a user with no group gives only 'O''Neil'.
                _UserAndGroups = "'" & Username.Replace("'", "''") & "'" & If(G = "", "", ",'" & G.Replace("'", "''") & "'")
            End If
            Return _UserAndGroups
        End Get
    End Property

    ''' <summary>
    ''' Shared failure path: LastError is always updated, and Warning is raised only when Show is
    ''' True, with the failing SQL attached for the handler.
    ''' </summary>
    Private Sub Failed(ex As Exception, SQL As String, Show As Boolean)
        LastError = ex.Message
        If Show Then RaiseEvent Warning(Me, New PolyDataWarning With {.Message = ex.Message, .Title = "PolyData", .Query = SQL})
    End Sub

    Private Shared Function NewCommand(SQL As String, Cn As SqlConnection, Timeout As Integer, ParamArray Values As Object()) As SqlCommand
        Dim Cmd As New SqlCommand(SQL, Cn) With {.CommandTimeout = Timeout}
        For i As Integer = 0 To Values.Length - 1
            Cmd.Parameters.AddWithValue("@p" & i, If(Values(i), DBNull.Value))
        Next
        Return Cmd
    End Function

    ''' <summary>First value of a query with parameters @p0, @p1…; Nothing when no row, NULL or error (no message).</summary>
    Private Function Scalar(SQL As String, ParamArray Values As Object()) As Object
        Try
            Using Cn As New SqlConnection(ConnectionString), Cmd As SqlCommand = NewCommand(SQL, Cn, 30, Values)
                Cn.Open()
                Dim R As Object = Cmd.ExecuteScalar()
                Return If(IsDBNull(R), Nothing, R)
            End Using
        Catch ex As Exception
            ' Warning is never raised here; callers see only Nothing, and the message stays in
            ' LastError.
            LastError = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Bracket-quotes one identifier and doubles any closing bracket, e.g. a]b becomes [a]]b].
    ''' </summary>
    Private Shared Function Q(Name As String) As String
        Return "[" & Name.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Names that already hold a '[' or a '.' are left as given, so dbo.CLIENT passes through
    ''' unchanged while CLIENT becomes [CLIENT].
    ''' </summary>
    Private Shared Function QuoteTable(Name As String) As String
        Return If(Name.Contains("[") OrElse Name.Contains("."), Name, Q(Name))
    End Function

    ''' <summary>Parameters (here, in GetDataScalar and ExecuteQuery) are the values of @p0, @p1… in SQL.</summary>
    Public Function GetDataQuery(SQL As String, Optional TableName As String = "", Optional LoadSchema As Boolean = False, Optional SchemaOnly As Boolean = False, Optional NoMessage As Boolean = False, Optional Dt As DataTable = Nothing, Optional Timeout As Integer = 30000, Optional p8 As Boolean = False, Optional p9 As Boolean = False, Optional Parameters As Object() = Nothing) As DataTable
        Try
            Using Cn As New SqlConnection(ConnectionString), Cmd As SqlCommand = NewCommand(SQL, Cn, Timeout, If(Parameters, {})), Da As New SqlDataAdapter(Cmd)
                Cn.Open()
                ' Held here so CancelQuery can stop the fill while it runs.
                RunningCommand = Cmd
                If Dt Is Nothing Then Dt = New DataTable
                If TableName <> "" Then Dt.TableName = TableName
                ' AddWithKey brings primary key, identity and constraint information into Dt, and
                ' SaveDataRow later reads that key as Dr.Table.PrimaryKey.
                If LoadSchema Or SchemaOnly Then Da.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ' FillSchema gives columns without rows; when a Dt is passed in, Fill loads into
                ' that table rather than a fresh one.
                If SchemaOnly Then Da.FillSchema(Dt, SchemaType.Source) Else Da.Fill(Dt)
            End Using
            ' A polymorphe's schema read carries its main table's own schema, which the program reads as "TableMain" (paste, required fields).
            If SchemaOnly AndAlso TableName <> "" Then
                ' The inner call passes an empty TableName, so it does not recurse again. Its
                ' NoMessage keeps a failure silent, and TableMain is then simply not set.
                Dim Tm As DataTable = GetDataQuery("SELECT * FROM " & QuoteTable(TableName) & " WHERE 1 = 0", "", True, True, True)
                If Tm IsNot Nothing Then Tm.TableName = TableName : Dt.ExtendedProperties("TableMain") = Tm
            End If
            ' NoMessage marks a probe: no rows gives Nothing as an error does (SYS_COULEUR of a new user, SMTP settings).
            If NoMessage AndAlso Not SchemaOnly AndAlso Dt.Rows.Count = 0 Then Return Nothing
            Return Dt
        Catch ex As Exception
            Failed(ex, SQL, Not NoMessage)
            Return Nothing
        Finally
            ' Cleared on success and on error alike, so CancelQuery never reaches a finished
            ' command.
            RunningCommand = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same single-value read as Scalar, but tracked in RunningCommand and reported through Warning
    ''' unless NoMessage is set. ThrowError rethrows after setting LastError and skips Warning,
    ''' which is how CompileFunction detects a failure.
    ''' </summary>
    Public Function GetDataScalar(SQL As String, Optional NoMessage As Boolean = False, Optional ThrowError As Boolean = False, Optional Timeout As Integer = 30000, Optional Parameters As Object() = Nothing) As Object
        Try
            Using Cn As New SqlConnection(ConnectionString), Cmd As SqlCommand = NewCommand(SQL, Cn, Timeout, If(Parameters, {}))
                Cn.Open()
                RunningCommand = Cmd
                Dim R As Object = Cmd.ExecuteScalar()
                Return If(IsDBNull(R), Nothing, R)
            End Using
        Catch ex As Exception
            LastError = ex.Message
            If ThrowError Then Throw
            Failed(ex, SQL, Not NoMessage)
            Return Nothing
        Finally
            RunningCommand = Nothing
        End Try
    End Function

    ''' <summary>Rows affected (-1 for DDL), -2 on error; Alert shows the error through Warning.</summary>
    Public Function ExecuteQuery(SQL As String, Optional Alert As Boolean = False, Optional Timeout As Integer = 0, Optional Parameters As Object() = Nothing) As Integer
        Try
            ' The default Timeout of 0 means no time limit for a SqlCommand.
            Using Cn As New SqlConnection(ConnectionString), Cmd As SqlCommand = NewCommand(SQL, Cn, Timeout, If(Parameters, {}))
                Cn.Open()
                RunningCommand = Cmd
                ' ExecuteNonQuery counts the rows hit by INSERT, UPDATE and DELETE and gives -1
                ' for other statements, so -2 can only mean an error.
                Return Cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Failed(ex, SQL, Alert)
            Return -2
        Finally
            RunningCommand = Nothing
        End Try
    End Function

    ''' <summary>Runs a script batch by batch (lines "GO" separate them); count of batches run, -2 at the first error.</summary>
    Public Function ExecuteQueries(Script As String) As Integer
        Dim Count As Integer = 0
        Dim Batch As New Text.StringBuilder
        ' A final "GO" is appended so the last batch runs without a trailing separator, and
        ' carriage returns are removed so CRLF text splits cleanly, e.g. "A", CRLF, "GO", CRLF,
        ' "B" gives batches A and B and a count of 2.
        For Each L As String In (Script & vbLf & "GO").Replace(vbCr, "").Split(vbLf)
            ' A separator must stand alone on its line, in any letter case and with any spaces
            ' around it; a line such as "GO 5" stays part of the SQL.
            If L.Trim.Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                ' Empty batches between consecutive GO lines are skipped and not counted.
                If Batch.ToString.Trim <> "" Then
                    ' Errors are shown through Warning, and the batches already run stay applied.
                    If ExecuteQuery(Batch.ToString, True) = -2 Then Return -2
                    Count += 1
                End If
                Batch.Clear()
            Else
                Batch.AppendLine(L)
            End If
        Next
        Return Count
    End Function

    ''' <summary>
    ''' Writes the row to the table named by its DataTable: Added → INSERT (identity and defaults read back),
    ''' Modified → UPDATE of the changed columns (or ColumnName alone), Deleted → DELETE, by primary key.
    ''' </summary>
    Public Function SaveDataRow(Dr As DataRow, Optional Alert As Boolean = True, Optional ColumnName As String = "") As SaveResponse
        Dim T As String = Dr.Table.TableName
        Dim SQL As String = ""
        Try
            Using Cn As New SqlConnection(ConnectionString)
                Cn.Open()
                Dim Sc As New DataTable
                Using Da As New SqlDataAdapter(New SqlCommand("SELECT * FROM " & QuoteTable(T) & " WHERE 1 = 0", Cn))
                    ' Checked inside the Using, after the adapter is built; the exception is
                    ' caught at the end and returns Failed.
                    If T = "" OrElse Dr.RowState = DataRowState.Detached Then Throw New Exception("Aucune table où enregistrer la ligne.")
                    ' An empty schema query gives the table's real columns, key and identity or
                    ' read-only flags, with no rows.
                    Da.FillSchema(Sc, SchemaType.Source)
                End Using
                ' Key choice runs in order: the DataTable's key columns that exist in the table,
                ' else the database key, else ID when both sides have it, else none. E.g. a
                ' DataTable keyed on a column the table lacks falls back to the database key.
                Dim Keys As List(Of String) = Dr.Table.PrimaryKey.Select(Function(C) C.ColumnName).Where(Function(N) Sc.Columns.Contains(N)).ToList
                If Keys.Count = 0 Then Keys = Sc.PrimaryKey.Select(Function(C) C.ColumnName).ToList
                If Keys.Count = 0 OrElse Not Keys.All(Function(N) Dr.Table.Columns.Contains(N)) Then
                    Keys = If(Dr.Table.Columns.Contains("ID") AndAlso Sc.Columns.Contains("ID"), New List(Of String) From {"ID"}, New List(Of String))
                End If
                ' Own keeps only the row's columns that exist in the table, so joined or computed
                ' columns of a polymorphe query are never written; Writable then drops identity
                ' and read-only columns.
                Dim Own As List(Of DataColumn) = Dr.Table.Columns.Cast(Of DataColumn).Where(Function(C) Sc.Columns.Contains(C.ColumnName)).ToList
                Dim Writable As List(Of DataColumn) = Own.Where(Function(C) Not Sc.Columns(C.ColumnName).AutoIncrement AndAlso Not Sc.Columns(C.ColumnName).ReadOnly).ToList
                Dim Ident As DataColumn = Sc.Columns.Cast(Of DataColumn).FirstOrDefault(Function(C) C.AutoIncrement)
                Dim Added As Boolean = Dr.RowState = DataRowState.Added
                ' Original values locate the row in the database even when key columns were
                ' edited; a row without an Original version uses Current.
                Dim Ver As DataRowVersion = If(Dr.HasVersion(DataRowVersion.Original), DataRowVersion.Original, DataRowVersion.Current)
                Dim Values As New List(Of Object)
                ' Each call appends a value and returns its placeholder. The WHERE values get the
                ' first numbers because Where is built before SET, and the text order does not
                ' matter.
                Dim P As Func(Of Object, String) = Function(V)
                                                       Values.Add(V)
                                                       Return "@p" & (Values.Count - 1)
                                                   End Function
                If Not Added AndAlso Keys.Count = 0 Then Throw New Exception("La table " & T & " n'a pas de clé primaire.")
                Dim Where As String = If(Added, "", " WHERE " & String.Join(" AND ", Keys.Select(Function(K) Q(K) & " = " & P(Dr(K, Ver)))))
                Select Case Dr.RowState
                    Case DataRowState.Added
                        ' Only non-null values are listed, so the table's defaults fill the other
                        ' columns; with no values at all, DEFAULT VALUES is used.
                        Dim Cols As List(Of DataColumn) = Writable.Where(Function(C) Not IsDBNull(Dr(C))).ToList
                        SQL = "INSERT INTO " & QuoteTable(T) & If(Cols.Count = 0, " DEFAULT VALUES", "(" & String.Join(", ", Cols.Select(Function(C) Q(C.ColumnName))) & ") VALUES (" & String.Join(", ", Cols.Select(Function(C) P(Dr(C)))) & ")")
                        ' SCOPE_IDENTITY() returns the identity made by this INSERT in the same
                        ' scope, and it is read into NewId below.
                        If Ident IsNot Nothing Then SQL &= "; SELECT SCOPE_IDENTITY()"
                    Case DataRowState.Deleted
                        SQL = "DELETE FROM " & QuoteTable(T) & Where
                    Case Else
                        ' With ColumnName set, only that column is written. Otherwise a column is
                        ' kept when its Original and Current values differ, or every writable
                        ' column is kept when the row has no Original version. E.g. PRIX loaded as
                        ' 10 and changed to 12 updates only PRIX.
                        Dim Cols As List(Of DataColumn) = Writable.Where(Function(C) If(ColumnName <> "", C.ColumnName.Equals(ColumnName, StringComparison.OrdinalIgnoreCase), Ver = DataRowVersion.Current OrElse Not Dr(C, Ver).Equals(Dr(C)))).ToList
                        If Cols.Count = 0 Then
                            ' Nothing to write: the row is marked unchanged without touching the
                            ' database.
                            Dr.AcceptChanges()
                            Return SaveResponse.Save
                        End If
                        SQL = "UPDATE " & QuoteTable(T) & " SET " & String.Join(", ", Cols.Select(Function(C) Q(C.ColumnName) & " = " & P(Dr(C)))) & Where
                End Select
                Dim NewId As Object = Nothing
                Try
                    Using Cmd As SqlCommand = NewCommand(SQL, Cn, 30, Values.ToArray)
                        If Added AndAlso Ident IsNot Nothing Then
                            NewId = Cmd.ExecuteScalar()
                        ElseIf Cmd.ExecuteNonQuery() = 0 AndAlso Not Added Then
                            Failed(New Exception("L'enregistrement n'existe plus dans la table " & T & "."), SQL, Alert)
                            Return SaveResponse.Failed
                        End If
                    End Using
                Catch ex As Exception
                    Failed(ex, SQL, Alert)
                    Return SaveResponse.SaveError
                End Try
                ' A deleted row has no values to read back, and AcceptChanges removes it from its
                ' DataTable.
                If Dr.RowState = DataRowState.Deleted Then
                    Dr.AcceptChanges()
                    Return SaveResponse.Save
                End If
                ' Values is reused for the read-back query, so its placeholders start again at
                ' @p0.
                Values.Clear()
                Dim BackWhere As String = Nothing
                ' The new identity locates an inserted row; otherwise the current key values do,
                ' which include key edits just saved. Without a usable key, the read-back is
                ' skipped.
                If NewId IsNot Nothing AndAlso Not IsDBNull(NewId) Then
                    BackWhere = " WHERE " & Q(Ident.ColumnName) & " = " & P(NewId)
                ElseIf Keys.Count > 0 AndAlso Keys.All(Function(K) Dr.Table.Columns.Contains(K) AndAlso Not IsDBNull(Dr(K))) Then
                    BackWhere = " WHERE " & String.Join(" AND ", Keys.Select(Function(K) Q(K) & " = " & P(Dr(K))))
                End If
                Dim Changed As Boolean = False
                If BackWhere IsNot Nothing Then
                    Dim Back As New DataTable
                    Using Da As New SqlDataAdapter(NewCommand("SELECT * FROM " & QuoteTable(T) & BackWhere, Cn, 30, Values.ToArray))
                        Da.Fill(Back)
                    End Using
                    ' Values are copied back only when exactly one row matches, so server
                    ' defaults, triggers and computed values reach the DataRow.
                    If Back.Rows.Count = 1 Then
                        For Each C As DataColumn In Own
                            Try
                                Dim Old As Object = Dr(C)
                                Dim RO As Boolean = C.ReadOnly
                                ' Read-only columns are unlocked so server values can be written
                                ' into them, and a column whose assignment throws is skipped while
                                ' the others still copy.
                                C.ReadOnly = False
                                Dr(C) = Back.Rows(0)(C.ColumnName)
                                C.ReadOnly = RO
                                ' Any copied value that differs from what the row held makes the
                                ' result DataChanged.
                                If Not Old.Equals(Dr(C)) Then Changed = True
                            Catch
                            End Try
                        Next
                    End If
                End If
                ' Accepting after the copy makes the server values the row's Original version for
                ' the next save.
                Dr.AcceptChanges()
                Return If(Changed, SaveResponse.DataChanged, SaveResponse.Save)
            End Using
        Catch ex As Exception
            Failed(ex, SQL, Alert)
            Return SaveResponse.Failed
        End Try
    End Function

    ''' <summary>VALEUR of SYS_PARAMETRE for Name; DefaultValue when the row is missing or empty.</summary>
    Public Function GetParameter(Name As String, Optional DefaultValue As String = "") As String
        Dim V As String = Isnull(Scalar("SELECT VALEUR FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = @p0", Name), "").ToString
        Return If(V = "", DefaultValue, V)
    End Function

    ''' <summary>Value of the current user's POLYCONFIG3 row for Key; Nothing when absent.</summary>
    Public Function GetConfig(Key As String) As String
        ' USER is the database user found by Login, so each user reads only his own rows.
        Dim V As Object = Scalar("SELECT VALEUR FROM POLYCONFIG3 WHERE UTILISATEUR = USER AND PARAMETRE = @p0", Key)
        Return If(V Is Nothing, Nothing, V.ToString)
    End Function

    Public Sub SetConfig(Key As String, Value As Object)
        ' Values are stored as text, and Nothing or DBNull becomes SQL NULL.
        Dim V As Object = If(Value Is Nothing OrElse IsDBNull(Value), DBNull.Value, Value.ToString)
        Try
            Using Cn As New SqlConnection(ConnectionString)
                Cn.Open()
                Using Cmd As SqlCommand = NewCommand("UPDATE POLYCONFIG3 SET VALEUR = @p1 WHERE UTILISATEUR = USER AND PARAMETRE = @p0", Cn, 30, Key, V)
                    ' The update runs first, and an insert follows only when no row for this user
                    ' and key exists yet.
                    If Cmd.ExecuteNonQuery() > 0 Then Return
                End Using
                ' USER_NAME() and USER give the same database user, matching the filter of the
                ' update above and of GetConfig.
                Using Cmd As SqlCommand = NewCommand("INSERT INTO POLYCONFIG3(UTILISATEUR, PARAMETRE, VALEUR) VALUES (USER_NAME(), @p0, @p1)", Cn, 30, Key, V)
                    Cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            ' The warning carries no SQL text.
            Failed(ex, "", True)
        End Try
    End Sub

    ''' <summary>" WHERE [K1] = 'v1' AND …" from the primary key of the row's table.</summary>
    Public Function GetPrimaryWhere(Dr As DataRow) As String
        Dim Keys As DataColumn() = Dr.Table.PrimaryKey
        ' As in SaveDataRow, ID stands in when the DataTable has no key, and with neither the
        ' clause matches nothing.
        If Keys.Length = 0 AndAlso Dr.Table.Columns.Contains("ID") Then Keys = {Dr.Table.Columns("ID")}
        If Keys.Length = 0 Then Return " WHERE 1 = 0"
        ' Deleted rows hold only Original values, so reading Current would throw.
        Dim Ver As DataRowVersion = If(Dr.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Current)
        ' Values are inlined as literals, not parameters, e.g. ID 42 and CODE O'X give WHERE [ID]
        ' = '42' AND [CODE] = 'O''X'.
        Return " WHERE " & String.Join(" AND ", Keys.Select(Function(C) Q(C.ColumnName) & " = " & SqlLiteral(Dr(C, Ver))))
    End Function

    Private Shared Function SqlLiteral(V As Object) As String
        If V Is Nothing OrElse IsDBNull(V) Then Return "NULL"
        ' The yyyyMMdd form is read the same by SQL Server whatever the session's language or date
        ' format. Booleans become 1 or 0, and everything else is quoted text in invariant culture,
        ' e.g. 3.5 becomes '3.5'.
        If TypeOf V Is Date Then Return "'" & CDate(V).ToString("yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
        If TypeOf V Is Boolean Then Return If(CBool(V), "1", "0")
        Return "'" & Convert.ToString(V, CultureInfo.InvariantCulture).Replace("'", "''") & "'"
    End Function

    Public Function GetDate() As Date
        Dim D As Object = Scalar("SELECT GETDATE()")
        ' Falls back to the local clock when the server cannot be reached.
        Return If(D Is Nothing, Now, CDate(D))
    End Function

    ''' <summary>Evaluates an expression (or a SELECT) on the server and gives its text; the expression itself when it fails.</summary>
    Public Function CompileFunction(Expression As String, Optional p2 As Boolean = False) As String
        If Expression Is Nothing OrElse Expression.Trim = "" Then Return Expression
        ' A bare expression is wrapped, e.g. "GETDATE()" runs as SELECT GETDATE(), while text
        ' already starting with SELECT runs as it is.
        Dim SQL As String = If(Expression.TrimStart.StartsWith("SELECT ", StringComparison.OrdinalIgnoreCase), Expression, "SELECT " & Expression)
        Try
            ' NoMessage with ThrowError sends an error to the Catch without a Warning, so the
            ' input comes back unchanged.
            Return Isnull(GetDataScalar(SQL, True, True), "").ToString
        Catch
            Return Expression
        End Try
    End Function

    ''' <summary>Definition text of a procedure, view or function.</summary>
    Public Function GetContentObject(ObjectName As String) As String
        ' Matches on the object name only, with no schema filter.
        Return Isnull(Scalar("SELECT M.definition FROM sys.sql_modules M INNER JOIN sys.objects O ON O.object_id = M.object_id WHERE O.name = @p0", ObjectName), "").ToString
    End Function

    ''' <summary>Creates TableName from text: first line = column names (NVARCHAR(MAX)), one row per other line.</summary>
    Public Sub CreateTableFromDatas(TableName As String, Data As String, LineSep As String, ColSep As String)
        ' Empty lines are dropped, so a trailing separator adds no row.
        Dim Lines As String() = Data.Split({LineSep}, StringSplitOptions.RemoveEmptyEntries)
        If Lines.Length = 0 Then Return
        Dim Cols As String() = Lines(0).Split({ColSep}, StringSplitOptions.None)
        ' Every column is nullable NVARCHAR(MAX) with a trimmed name. When the table cannot be
        ' created, e.g. because it exists, nothing is inserted.
        If ExecuteQuery("CREATE TABLE " & Q(TableName) & " (" & String.Join(", ", Cols.Select(Function(C) Q(C.Trim) & " NVARCHAR(MAX) NULL")) & ")", True) = -2 Then Return
        ' Positional INSERT without a column list, matching the columns just created in the same
        ' order.
        Dim SQL As String = "INSERT INTO " & Q(TableName) & " VALUES (" & String.Join(", ", Cols.Select(Function(C, i) "@p" & i)) & ")"
        Try
            Using Cn As New SqlConnection(ConnectionString)
                Cn.Open()
                For Each L As String In Lines.Skip(1)
                    Dim V As String() = L.Split({ColSep}, StringSplitOptions.None)
                    Using Cmd As SqlCommand = NewCommand(SQL, Cn, 30, Cols.Select(Function(C, i) If(i < V.Length, CObj(V(i)), DBNull.Value)).ToArray)
                        Cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
        Catch ex As Exception
            ' Rows inserted before a failing line stay in the table, and the lines after it are
            ' not inserted.
            Failed(ex, SQL, True)
        End Try
    End Sub

    ''' <summary>
    ''' True for the integer and floating types, including Decimal; Boolean, Char, Date and String
    ''' count as non-numeric.
    ''' </summary>
    Public Shared Function DataColumnIsNumeric(Col As DataColumn) As Boolean
        Select Case Type.GetTypeCode(Col.DataType)
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                Return True
        End Select
        Return False
    End Function

    ''' <summary>Gives a new database user the rights the program needs.</summary>
    Public Sub AuthorizationForUser(UserName As String)
        ' Granted on the whole database rather than on single objects, and an error stays silent
        ' because Alert is False.
        ExecuteQuery("GRANT SELECT, INSERT, UPDATE, DELETE, EXECUTE TO " & Q(UserName))
    End Sub

    ''' <summary>Notifications watch the MESSAGE table: usable when it exists.</summary>
    Public Function SQLNotificationIsActive() As Boolean
        ' Looks for a table named MESSAGE in any schema of the current database.
        Return Isnull(Scalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'MESSAGE'"), 0) > 0
    End Function

    ''' <summary>Checks the user's unread messages every 30 seconds and raises SqlNotification when new ones arrive.</summary>
    Public Sub StartNotification()
        ' A second start keeps the timer already running.
        If NotificationTimer IsNot Nothing Then Return
        Dim Unread = Function() CInt(Isnull(Scalar("SELECT COUNT(*) FROM MESSAGE WHERE UTILISATEUR = USER AND ISNULL(VALIDE, 0) = 0"), 0))
        ' The first tick runs at once and then every 30000 ms on a thread-pool thread, so
        ' SqlNotification handlers run off the UI thread.
        NotificationTimer = New Threading.Timer(Sub()
                                                    Dim N As Integer = Unread()
                                                    ' Counted again after the handler, which marks the rows it delivered as read.
                                                    If N > LastUnread Then RaiseEvent SqlNotification() : N = Unread()
                                                    ' E.g. 2 unread becoming 3 fires the event; if the
                                                    ' handler reads them all, 0 is kept, so the next
                                                    ' message raises it again.
                                                    LastUnread = N
                                                End Sub, Nothing, 0, 30000)
    End Sub

    Public Sub CancelQuery()
        Try
            ' Cancels whatever command a query method is running, does nothing when none is
            ' running, and ignores any error from the cancel.
            RunningCommand?.Cancel()
        Catch
        End Try
    End Sub
End Class
