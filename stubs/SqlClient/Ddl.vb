' Stands in for SQL Server: CREATE/ALTER/DROP of tables, views, indexes, procedures, functions, logins, users and databases.
Imports System.IO

Partial Friend Class Session

    Private ReadOnly TableCache As New Dictionary(Of String, TableDef)

    ''' <summary>The table's model read back from its SQLite definition; Nothing when there is no such table.</summary>
    Function LoadTable(Name As String, Optional Fresh As Boolean = False) As TableDef
        Dim Dt = Query("SELECT name, sql FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE UNION ALL SELECT name, sql FROM sqlite_temp_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", Name)
        If Dt.Rows.Count = 0 Then Return Nothing
        Dim Sql = CStr(Dt.Rows(0)(1))
        Dim D As TableDef = Nothing
        If Not Fresh AndAlso TableCache.TryGetValue(Sql, D) Then Return D
        Dim Toks = Lexer.Lex(Sql)
        Dim Open = Toks.FindIndex(Function(X) X.IsOp("("))
        Dim Tr As New Translator(Sql, Toks, Me)
        Dim Close = Tr.MatchParen(Open, Toks.Count)
        D = TableDef.Parse(CStr(Dt.Rows(0)(0)), Sql, Toks, Open + 1, Close, Me)
        If Not Fresh Then TableCache(Sql) = D
        Return D
    End Function

    Private DateCols As HashSet(Of String)
    Private DateColsVersion As Long = -1

    ''' <summary>Whether a column of this name in some table of the database has a date type.</summary>
    Function IsDateColumn(Name As String) As Boolean
        If String.IsNullOrEmpty(Name) Then Return False
        Dim V = Convert.ToInt64(Query("PRAGMA schema_version").Rows(0)(0))
        If DateCols Is Nothing OrElse V <> DateColsVersion Then
            DateCols = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each Tn In Catalog.UserTables(Me)
                Dim D = LoadTable(Tn)
                If D Is Nothing Then Continue For
                For Each C In D.Columns
                    If TypeMap.NetType(C.TypeDecl) Is GetType(Date) Then DateCols.Add(C.Name)
                Next
            Next
            DateColsVersion = V
        End If
        Return DateCols.Contains(Name)
    End Function

    Function ObjectExists(Name As String) As Boolean
        If Convert.ToInt64(Query("SELECT COUNT(*) FROM sqlite_master WHERE type IN ('table','view') AND name = @p0 COLLATE NOCASE", Name).Rows(0)(0)) > 0 Then Return True
        Return GetModuleRow(Name) IsNot Nothing
    End Function

    Sub CreateTable(D As TableDef, Temp As Boolean)
        Dim Sql = D.ToSqlite(D.Name)
        If Temp Then Sql = "CREATE TEMP TABLE" & Sql.Substring("CREATE TABLE".Length)
        NonQuery(Sql)
        For Each Tg In D.IdentityTriggers().Concat(D.DateTriggers())
            NonQuery(If(Temp, "CREATE TEMP TRIGGER" & Tg.Substring("CREATE TRIGGER".Length), Tg))
        Next
        Dim Ic = D.IdentityCol
        If Ic IsNot Nothing AndAlso D.IdentityIsRowId AndAlso Ic.Seed <> 1 Then NonQuery("INSERT INTO sqlite_sequence(name, seq) VALUES (@p0, @p1)", D.Name, Ic.Seed - 1)
    End Sub

    ''' <summary>Rewrites a table after a change of its model, keeping rows, indexes and identity values.</summary>
    Sub Rebuild(D As TableDef)
        Dim Old = LoadTable(D.Name, True)
        Dim OldCols = Query("SELECT name FROM pragma_table_info(@p0)", Old.Name).Rows.Cast(Of DataRow)().Select(Function(R) CStr(R(0))).ToList()
        Dim Common = D.Columns.Where(Function(Cd) OldCols.Any(Function(X) X.Equals(Cd.Name, StringComparison.OrdinalIgnoreCase))).Select(Function(Cd) Quote(Cd.Name)).ToList()
        Dim Indexes = Query("SELECT sql FROM sqlite_master WHERE type = 'index' AND tbl_name = @p0 COLLATE NOCASE AND sql IS NOT NULL", D.Name)
        Dim Tmp = "__rebuild_" & D.Name
        NonQuery("PRAGMA foreign_keys = OFF")
        NonQuery("PRAGMA legacy_alter_table = ON")
        Try
            NonQuery("BEGIN")
            Try
                For Each R As DataRow In Query("SELECT name FROM sqlite_master WHERE type = 'trigger' AND tbl_name = @p0 COLLATE NOCASE AND (name LIKE '\_\_identity\_%' ESCAPE '\' OR name LIKE '\_\_datenorm\_%' ESCAPE '\')", Old.Name).Rows
                    NonQuery("DROP TRIGGER " & Quote(CStr(R(0))))
                Next
                NonQuery(D.ToSqlite(Tmp))
                If Common.Count > 0 Then NonQuery("INSERT INTO " & Quote(Tmp) & " (" & String.Join(", ", Common) & ") SELECT " & String.Join(", ", Common) & " FROM " & Quote(Old.Name))
                NonQuery("DROP TABLE " & Quote(Old.Name))
                NonQuery("ALTER TABLE " & Quote(Tmp) & " RENAME TO " & Quote(D.Name))
                ' Made after the rename: the legacy rename leaves the table's name in trigger bodies as it was
                For Each Tg In D.IdentityTriggers().Concat(D.DateTriggers())
                    NonQuery(Tg)
                Next
                For Each R As DataRow In Indexes.Rows
                    Try
                        NonQuery(CStr(R(0)))
                    Catch
                    End Try
                Next
                Dim Ic = D.IdentityCol
                If Ic IsNot Nothing AndAlso D.IdentityIsRowId Then
                    NonQuery("INSERT INTO sqlite_sequence(name, seq) SELECT @p0, IFNULL(MAX(" & Quote(Ic.Name) & "), @p1) FROM " & Quote(D.Name) & " WHERE NOT EXISTS (SELECT 1 FROM sqlite_sequence WHERE name = @p0)", D.Name, Ic.Seed - 1)
                End If
                TableCache.Clear()
                EnsureTriggerCollectors(D.Name)
                NonQuery("COMMIT")
            Catch
                NonQuery("ROLLBACK")
                Throw
            End Try
        Finally
            NonQuery("PRAGMA legacy_alter_table = OFF")
            NonQuery("PRAGMA foreign_keys = ON")
        End Try
        TableCache.Clear()
    End Sub

    Sub RunDdl(C As RunContext, I As Integer, E As Integer)
        Dim T = C.Toks
        Dim Verb = T(I).Up
        Dim K = I + 1
        Dim OrAlter = False
        If K + 1 < E AndAlso T(K).Is_("OR") AndAlso T(K + 1).Is_("ALTER") Then
            OrAlter = True
            K += 2
        End If
        Dim Unique = False
        While K < E AndAlso T(K).Is_("UNIQUE", "CLUSTERED", "NONCLUSTERED")
            If T(K).Is_("UNIQUE") Then Unique = True
            K += 1
        End While
        If K >= E Then Throw New SqlException("Incorrect syntax near '" & T(I).Text & "'.", 102)
        Dim Obj = T(K).Up
        K += 1
        Select Case Obj
            Case "TABLE" : TableDdl(C, Verb, K, E)
            Case "VIEW" : ViewDdl(C, Verb, OrAlter, I, K, E)
            Case "INDEX" : IndexDdl(C, Verb, Unique, K, E)
            Case "PROC", "PROCEDURE", "FUNCTION", "TRIGGER" : ModuleDdl(C, Verb, OrAlter, Obj, I, K, E)
            Case "LOGIN" : LoginDdl(C, Verb, K, E)
            Case "USER" : UserDdl(C, Verb, K, E)
            Case "ROLE" : RoleDdl(C, Verb, K, E)
            Case "DATABASE" : DatabaseDdl(C, Verb, K, E)
            Case "SCHEMA"
                Dim Nm = T(K).Text
                If Verb = "CREATE" Then
                    ' The only built-in schema refused here is dbo; SQL Server also reports
                    ' built-in schemas such as sys and guest as already existing.
                    If Convert.ToInt64(Query("SELECT COUNT(*) FROM __schemas WHERE name = @p0", Nm).Rows(0)(0)) > 0 OrElse Nm.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then Throw New SqlException("There is already an object named '" & Nm & "' in the database.", 2714)
                    Dim Owner = If(K + 2 < E AndAlso T(K + 1).Is_("AUTHORIZATION"), T(K + 2).Text, UserName)
                    NonQuery("INSERT INTO __schemas(name, owner) VALUES (@p0, @p1)", Nm, Owner)
                ElseIf Verb = "DROP" Then
                    ' Unlike SQL Server, which raises an error when the schema does not exist or
                    ' still contains objects, this deletes the matching row, if any, and never
                    ' fails.
                    NonQuery("DELETE FROM __schemas WHERE name = @p0", Nm)
                End If
            Case "AUTHORIZATION"
                ' ALTER AUTHORIZATION ON [SCHEMA::]x TO y
                Dim Q = K + 1
                Dim Kind = "OBJECT"
                If Q + 1 < E AndAlso T(Q + 1).IsOp("::") Then
                    Kind = T(Q).Up
                    Q += 2
                End If
                Dim Nm = T(Q).Text
                Dim ToAt = FindTop(C, Q, E, "TO")
                Dim Owner = T(ToAt + 1).Text
                ' Only SCHEMA and DATABASE targets change anything here; ALTER AUTHORIZATION on a
                ' plain object or any other class returns without effect, whereas SQL Server
                ' records the new owner of that securable.
                If Kind = "SCHEMA" Then
                    If Nm.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then Return
                    If Convert.ToInt64(Query("SELECT COUNT(*) FROM __schemas WHERE name = @p0", Nm).Rows(0)(0)) = 0 Then Throw New SqlException("Cannot find the schema '" & Nm & "', because it does not exist or you do not have permission.", 15151)
                    NonQuery("UPDATE __schemas SET owner = @p1 WHERE name = @p0", Nm, Owner)
                ElseIf Kind = "DATABASE" Then
                    Using M = MasterConnection()
                        QueryOn(M, "UPDATE __databases SET owner = @p1 WHERE name = @p0", Nm, Owner)
                    End Using
                End If
            Case "TYPE", "SEQUENCE", "SYNONYM", "ASSEMBLY", "FULLTEXT", "STATISTICS", "XML"
                ' SQL Server accepts CREATE, ALTER and DROP for these object kinds; here every
                ' such statement fails with error 102 and changes nothing.
                Throw New SqlException(Verb & " " & Obj & " is not supported by the SQL Server stand-in (SQLite).", 102)
            Case Else
                If Verb = "ALTER" AndAlso Obj = "DATABASE" Then Return
                Throw New SqlException("Incorrect syntax near '" & T(K - 1).Text & "'.", 102)
        End Select
    End Sub

    Function IfExists(C As RunContext, ByRef K As Integer, E As Integer) As Boolean
        If K + 1 < E AndAlso C.Toks(K).Is_("IF") AndAlso C.Toks(K + 1).Is_("EXISTS") Then
            K += 2
            Return True
        End If
        Return False
    End Function

    Sub TableDdl(C As RunContext, Verb As String, K As Integer, E As Integer)
        Dim T = C.Toks
        Select Case Verb
            Case "CREATE"
                Dim Name = ReadChain(C, K, E).Last()
                If LoadTable(Name) IsNot Nothing OrElse ObjectExists(Name) Then Throw New SqlException("There is already an object named '" & Name & "' in the database.", 2714)
                If K >= E OrElse Not T(K).IsOp("(") Then Throw New SqlException("Incorrect syntax near '" & Name & "'.", 102)
                Dim Close = Tr(C).MatchParen(K, E)
                Dim D = TableDef.Parse(Name, C.Text, T, K + 1, Close, Me)
                ' A name starting with # becomes a SQLite TEMP table, private to this connection;
                ' for ## names this differs from SQL Server, where global temporary tables are
                ' visible to other sessions.
                CreateTable(D, Name.StartsWith("#"))
            Case "DROP"
                Dim Ie = IfExists(C, K, E)
                For Each R In Tr(C).SplitCommas(K, E)
                    Dim Q = R(0)
                    Dim Name = ReadChain(C, Q, R(1)).Last()
                    Dim D = LoadTable(Name)
                    If D Is Nothing Then
                        If Ie Then Continue For
                        Throw New SqlException("Cannot drop the table '" & Name & "', because it does not exist or you do not have permission.", 3701)
                    End If
                    NonQuery("DROP TABLE " & Quote(D.Name))
                    Try
                        NonQuery("DELETE FROM sqlite_sequence WHERE name = @p0", D.Name)
                    Catch
                    End Try
                Next
                TableCache.Clear()
            Case "ALTER"
                Dim Name = ReadChain(C, K, E).Last()
                Dim D = LoadTable(Name, True)
                If D Is Nothing Then Throw New SqlException("Cannot find the object """ & Name & """ because it does not exist or you do not have permissions.", 4902)
                AlterTable(C, D, K, E)
        End Select
    End Sub

    Sub AlterTable(C As RunContext, D As TableDef, K As Integer, E As Integer)
        Dim T = C.Toks
        ' The WITH CHECK or WITH NOCHECK option is discarded; SQL Server uses it to decide whether
        ' existing rows are validated against a constraint being added or re-enabled.
        If K + 1 < E AndAlso T(K).Is_("WITH") AndAlso T(K + 1).Is_("CHECK", "NOCHECK") Then K += 2
        If K >= E Then Return
        Select Case T(K).Up
            ' SQL Server enables or disables constraints and triggers, sets table options or
            ' rebuilds the table for these forms; here they all return without effect.
            Case "CHECK", "NOCHECK", "ENABLE", "DISABLE", "SET", "REBUILD", "LOCK_ESCALATION"
                Return
            Case "ADD"
                For Each R In Tr(C).SplitCommas(K + 1, E)
                    Dim A = R(0), B = R(1)
                    Dim CName As String = Nothing
                    If T(A).Is_("CONSTRAINT") Then
                        CName = T(A + 1).Text
                        A += 2
                    End If
                    If T(A).Is_("DEFAULT") Then
                        Dim ForAt = FindTop(C, A, B, "FOR")
                        Dim Col = D.Col(T(ForAt + 1).Text)
                        If Col Is Nothing Then Throw New SqlException("Invalid column name '" & T(ForAt + 1).Text & "'.", 207)
                        If Col.DefExpr IsNot Nothing Then Throw New SqlException("Column already has a DEFAULT bound to it.", 1781)
                        Dim Ex = Tr(C).Translate(A + 1, ForAt).Replace(" COLLATE TSQL_CI", "")
                        If Not Ex.StartsWith("(") Then Ex = "(" & Ex & ")"
                        Col.DefExpr = Ex
                        Col.DefName = If(CName, "DF__" & D.Name & "__" & Col.Name)
                        Continue For
                    End If
                    Dim Part = TableDef.Parse(D.Name, C.Text, T, R(0), R(1), Me)
                    For Each Cd In Part.Columns
                        If D.Col(Cd.Name) IsNot Nothing Then Throw New SqlException("Column names in each table must be unique. Column name '" & Cd.Name & "' in table '" & D.Name & "' is specified more than once.", 2705)
                        D.Columns.Add(Cd)
                    Next
                    For Each Cn In Part.Constraints
                        If Cn.Name IsNot Nothing AndAlso D.Constraints.Any(Function(X) String.Equals(X.Name, Cn.Name, StringComparison.OrdinalIgnoreCase)) Then Throw New SqlException("There is already an object named '" & Cn.Name & "' in the database.", 2714)
                        If Cn.Kind = "PK" AndAlso D.Pk IsNot Nothing Then Throw New SqlException("Table '" & D.Name & "' already has a primary key defined on it.", 1779)
                        D.Constraints.Add(Cn)
                    Next
                Next
                Rebuild(D)
            Case "ALTER"
                Dim A = K + 1
                If T(A).Is_("COLUMN") Then A += 1
                Dim Part = TableDef.Parse(D.Name, C.Text, T, A, E, Me)
                For Each Cd In Part.Columns
                    Dim Old = D.Col(Cd.Name)
                    If Old Is Nothing Then Throw New SqlException("Invalid column name '" & Cd.Name & "'.", 207)
                    If Old.DefExpr IsNot Nothing AndAlso TypeMap.BaseName(Old.TypeDecl) <> TypeMap.BaseName(Cd.TypeDecl) Then Throw New SqlException("The object '" & Old.DefName & "' is dependent on column '" & Old.Name & "'. ALTER TABLE ALTER COLUMN " & Old.Name & " failed because one or more objects access this column.", 5074)
                    Old.TypeDecl = Cd.TypeDecl
                    Old.NotNull = Cd.NotNull OrElse Old.Identity
                Next
                Rebuild(D)
            Case "DROP"
                Dim A = K + 1
                Dim IsCol = False
                If T(A).Is_("COLUMN") Then
                    IsCol = True
                    A += 1
                ElseIf T(A).Is_("CONSTRAINT") Then
                    A += 1
                End If
                Dim Ie = IfExists(C, A, E)
                For Each R In Tr(C).SplitCommas(A, E)
                    Dim Nm = T(R(0)).Text
                    If T(R(0)).Is_("COLUMN") Then
                        IsCol = True
                        Nm = T(R(0) + 1).Text
                    End If
                    Dim Col = D.Col(Nm)
                    If IsCol Then
                        If Col Is Nothing Then
                            If Ie Then Continue For
                            Throw New SqlException("ALTER TABLE DROP COLUMN failed because column '" & Nm & "' does not exist in table '" & D.Name & "'.", 4924)
                        End If
                        D.Columns.Remove(Col)
                        ' SQL Server refuses to drop a column that a constraint still references
                        ' (error 5074); here constraints on only this column are removed and the
                        ' column is taken out of multi-column ones, so the drop goes ahead.
                        D.Constraints.RemoveAll(Function(X) X.Cols.Count > 0 AndAlso X.Cols.All(Function(Z) Z.Equals(Nm, StringComparison.OrdinalIgnoreCase)))
                        For Each X In D.Constraints
                            X.Cols.RemoveAll(Function(Z) Z.Equals(Nm, StringComparison.OrdinalIgnoreCase))
                        Next
                        Continue For
                    End If
                    D.NameConstraints()
                    Dim Dc = D.Columns.FirstOrDefault(Function(X) String.Equals(X.DefName, Nm, StringComparison.OrdinalIgnoreCase))
                    If Dc IsNot Nothing Then
                        Dc.DefExpr = Nothing
                        Dc.DefName = Nothing
                        Continue For
                    End If
                    Dim Cn = D.Constraints.FirstOrDefault(Function(X) String.Equals(X.Name, Nm, StringComparison.OrdinalIgnoreCase))
                    If Cn Is Nothing Then
                        If Ie Then Continue For
                        Throw New SqlException("'" & Nm & "' is not a constraint." & vbCrLf & "Could not drop constraint. See previous errors.", 3728)
                    End If
                    D.Constraints.Remove(Cn)
                Next
                Rebuild(D)
            Case Else
                Throw New SqlException("Incorrect syntax near '" & T(K).Text & "'.", 102)
        End Select
    End Sub

    Sub ViewDdl(C As RunContext, Verb As String, OrAlter As Boolean, I As Integer, K As Integer, E As Integer)
        Dim T = C.Toks
        If Verb = "DROP" Then
            Dim Ie = IfExists(C, K, E)
            For Each R In Tr(C).SplitCommas(K, E)
                Dim Q = R(0)
                Dim Nm = ReadChain(C, Q, R(1)).Last()
                If Convert.ToInt64(Query("SELECT COUNT(*) FROM sqlite_master WHERE type = 'view' AND name = @p0 COLLATE NOCASE", Nm).Rows(0)(0)) = 0 Then
                    If Ie Then Continue For
                    Throw New SqlException("Cannot drop the view '" & Nm & "', because it does not exist or you do not have permission.", 3701)
                End If
                NonQuery("DROP VIEW " & Quote(Nm))
                NonQuery("DELETE FROM __modules WHERE name = @p0", Nm)
            Next
            Return
        End If
        Dim Name = ReadChain(C, K, E).Last()
        Dim Exists = Convert.ToInt64(Query("SELECT COUNT(*) FROM sqlite_master WHERE type = 'view' AND name = @p0 COLLATE NOCASE", Name).Rows(0)(0)) > 0
        If Verb = "CREATE" AndAlso Not OrAlter AndAlso (Exists OrElse ObjectExists(Name)) Then Throw New SqlException("There is already an object named '" & Name & "' in the database.", 2714)
        If Verb = "ALTER" AndAlso Not Exists Then Throw New SqlException("Invalid object name '" & Name & "'.", 208)
        Dim AsAt = FindTop(C, K, E, "AS")
        Dim Cols = ""
        If T(K).IsOp("(") Then Cols = " " & Tr(C).Translate(K, Tr(C).MatchParen(K, E) + 1)
        Dim X = Tr(C)
        Dim Body = X.Translate(AsAt + 1, E)
        If Exists Then NonQuery("DROP VIEW " & Quote(Name))
        NonQuery("CREATE VIEW " & Quote(Name) & Cols & " AS " & Body)
        SaveModule(Name, "V", Definition(C, I, E), Nothing)
    End Sub

    Function Definition(C As RunContext, I As Integer, E As Integer) As String
        Dim T = C.Toks
        Dim Txt = C.Text.Substring(T(I).Pos, T(E - 1).EndPos - T(I).Pos)
        If T(I).Is_("ALTER") Then Txt = "CREATE" & Txt.Substring(5)
        Return Txt
    End Function

    Sub IndexDdl(C As RunContext, Verb As String, Unique As Boolean, K As Integer, E As Integer)
        Dim T = C.Toks
        If Verb = "DROP" Then
            Dim Ie = IfExists(C, K, E)
            For Each R In Tr(C).SplitCommas(K, E)
                Dim Q = R(0)
                Dim Parts = ReadChain(C, Q, R(1))
                Dim Nm = Parts.Last()
                If Q < R(1) AndAlso T(Q).Is_("ON") Then Nm = Parts.Last()
                If Convert.ToInt64(Query("SELECT COUNT(*) FROM sqlite_master WHERE type = 'index' AND name = @p0 COLLATE NOCASE", Nm).Rows(0)(0)) = 0 Then
                    If Ie Then Continue For
                    Throw New SqlException("Cannot drop the index '" & Nm & "', because it does not exist or you do not have permission.", 3701)
                End If
                NonQuery("DROP INDEX " & Quote(Nm))
            Next
            Return
        End If
        If Verb = "ALTER" Then
            K = FindTop(C, K, E, "ON") + 1
            ' Only REBUILD acts, as a SQLite REINDEX of the table; SQL Server's REORGANIZE,
            ' DISABLE and SET forms are accepted here and ignored.
            If K > 0 AndAlso FindTop(C, K, E, "REBUILD") > 0 Then NonQuery("REINDEX " & Quote(ReadChain(C, K, E).Last()))
            Return
        End If
        Dim Name = T(K).Text
        K += 1
        If Not T(K).Is_("ON") Then Throw New SqlException("Incorrect syntax near '" & T(K).Text & "'.", 102)
        K += 1
        Dim Tb = ReadChain(C, K, E).Last()
        If LoadTable(Tb) Is Nothing Then Throw New SqlException("Cannot find the object """ & Tb & """ because it does not exist or you do not have permissions.", 1088)
        Dim Close = Tr(C).MatchParen(K, E)
        Dim Cols As New List(Of String)
        For Each R In Tr(C).SplitCommas(K + 1, Close)
            ' Only the first token of each key item is kept, and an INCLUDE list is never read, so
            ' included columns that SQL Server would store in the index are left out.
            Cols.Add(Quote(T(R(0)).Text) & If(R(1) > R(0) + 1 AndAlso T(R(1) - 1).Is_("DESC"), " DESC", ""))
        Next
        Dim Where = FindTop(C, Close + 1, E, "WHERE")
        Dim WhereSql = ""
        If Where > 0 Then
            Dim WhereEnd = FindTop(C, Where + 1, E, "WITH", "ON")
            WhereSql = " " & Tr(C).Translate(Where, If(WhereEnd < 0, E, WhereEnd))
        End If
        ' Index names are checked across the whole database, as SQLite requires; SQL Server only
        ' needs them unique within one table, so the same name on two tables fails here with 1913.
        If Convert.ToInt64(Query("SELECT COUNT(*) FROM sqlite_master WHERE type = 'index' AND name = @p0 COLLATE NOCASE", Name).Rows(0)(0)) > 0 Then Throw New SqlException("The operation failed because an index or statistics with name '" & Name & "' already exists on table '" & Tb & "'.", 1913)
        NonQuery("CREATE " & If(Unique, "UNIQUE ", "") & "INDEX " & Quote(Name) & " ON " & Quote(Tb) & " (" & String.Join(", ", Cols) & ")" & WhereSql)
    End Sub

    Sub ModuleDdl(C As RunContext, Verb As String, OrAlter As Boolean, Obj As String, I As Integer, K As Integer, E As Integer)
        Dim Kind = If(Obj = "FUNCTION", "FN", If(Obj = "TRIGGER", "TR", "P"))
        Dim Word = If(Obj = "FUNCTION", "function", If(Obj = "TRIGGER", "trigger", "procedure"))
        If Verb = "DROP" Then
            Dim Ie = IfExists(C, K, E)
            For Each R In Tr(C).SplitCommas(K, E)
                Dim Q = R(0)
                Dim Nm = ReadChain(C, Q, R(1)).Last()
                Dim Row = GetModuleRow(Nm)
                If Row Is Nothing OrElse (Kind <> "FN" AndAlso CStr(Row(1)) <> Kind) OrElse (Kind = "FN" AndAlso Not {"FN", "TF", "IF"}.Contains(CStr(Row(1)))) Then
                    If Ie Then Continue For
                    Throw New SqlException("Cannot drop the " & Word & " '" & Nm & "', because it does not exist or you do not have permission.", 3701)
                End If
                NonQuery("DELETE FROM __modules WHERE name = @p0", Nm)
                ModuleCache.Clear()
                If Kind = "TR" AndAlso Not TypeOf Row(3) Is DBNull Then EnsureTriggerCollectors(CStr(Row(3)))
            Next
            ModuleCache.Clear()
            Return
        End If
        Dim Name = ReadChain(C, K, E).Last()
        Dim Exists = GetModuleRow(Name) IsNot Nothing
        If Verb = "CREATE" AndAlso Not OrAlter AndAlso (Exists OrElse LoadTable(Name) IsNot Nothing) Then Throw New SqlException("There is already an object named '" & Name & "' in the database.", 2714)
        If Verb = "ALTER" AndAlso Not Exists Then Throw New SqlException("Invalid object name '" & Name & "'.", 208)
        Dim Def = Definition(C, I, E)
        Dim M = ModuleInfo.Parse(Def, Me)
        Dim Parent As String = Nothing
        If Kind = "TR" Then
            Parent = M.Parent
            Dim Pd = LoadTable(Parent)
            If Pd Is Nothing Then Throw New SqlException("Invalid object name '" & Parent & "'.", 208)
            ' SQL Server supports INSTEAD OF triggers on tables and views; here they are always
            ' rejected.
            If M.InsteadOf Then Throw New SqlException("INSTEAD OF triggers are not supported by the SQL Server stand-in (SQLite).", 102)
            Parent = Pd.Name
        End If
        SaveModule(Name, M.Kind, Def, Parent)
        If Kind = "TR" Then EnsureTriggerCollectors(Parent)
    End Sub

    Sub SaveModule(Name As String, Kind As String, Def As String, Parent As String)
        NonQuery("INSERT INTO __modules(name, type, definition, parent, createdate, modifydate) VALUES (@p0, @p1, @p2, @p3, @p4, @p4) " &
                 "ON CONFLICT(name) DO UPDATE SET type = excluded.type, definition = excluded.definition, parent = excluded.parent, modifydate = excluded.modifydate", Name, Kind, Def, Parent, DateText(Now))
        ModuleCache.Clear()
    End Sub

    ' ----- Logins, users, roles, databases -----

    Function Options(C As RunContext, K As Integer, E As Integer) As Dictionary(Of String, String)
        Dim T = C.Toks
        Dim D As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each R In Tr(C).SplitCommas(K, E)
            Dim A = R(0)
            If A < R(1) AndAlso T(A).Is_("WITH") Then A += 1
            If A >= R(1) Then Continue For
            Dim Key = T(A).Up
            If A + 2 < R(1) + 1 AndAlso A + 1 < R(1) AndAlso T(A + 1).IsOp("=") Then
                D(Key) = If(A + 2 < R(1), T(A + 2).Text, "")
            Else
                D(Key) = ""
            End If
        Next
        Return D
    End Function

    Sub RequireSysadmin()
        If Not IsSysadmin Then Throw New SqlException("User does not have permission to perform this action.", 15247)
    End Sub

    Sub LoginDdl(C As RunContext, Verb As String, K As Integer, E As Integer)
        Dim T = C.Toks
        Dim Name = T(K).Text
        K += 1
        Using M = MasterConnection()
            Dim Exists = Convert.ToInt64(QueryOn(M, "SELECT COUNT(*) FROM __logins WHERE name = @p0", Name).Rows(0)(0)) > 0
            Select Case Verb
                Case "CREATE"
                    RequireSysadmin()
                    If Exists Then Throw New SqlException("The server principal '" & Name & "' already exists.", 15025)
                    Dim IsWin = K < E AndAlso T(K).Is_("FROM") AndAlso K + 1 < E AndAlso T(K + 1).Is_("WINDOWS")
                    Dim O = Options(C, If(IsWin, K + 2, K), E)
                    Dim Pwd As String = Nothing
                    If O.ContainsKey("PASSWORD") Then Pwd = O("PASSWORD")
                    If Not IsWin AndAlso Pwd Is Nothing Then Throw New SqlException("Incorrect syntax near '" & Name & "'.", 102)
                    QueryOn(M, "INSERT INTO __logins(name, password, default_db, is_windows, createdate) VALUES (@p0, @p1, @p2, @p3, @p4)",
                            Name, If(Pwd, DBNull.Value), If(O.ContainsKey("DEFAULT_DATABASE"), O("DEFAULT_DATABASE"), "master"), If(IsWin, 1, 0), DateText(Now))
                Case "ALTER"
                    If Not Exists Then Throw New SqlException("Cannot alter the login '" & Name & "', because it does not exist or you do not have permission.", 15151)
                    If Not IsSysadmin AndAlso Not Name.Equals(Login, StringComparison.OrdinalIgnoreCase) Then Throw New SqlException("Cannot alter the login '" & Name & "', because it does not exist or you do not have permission.", 15151)
                    If K < E AndAlso T(K).Is_("ENABLE", "DISABLE") Then
                        RequireSysadmin()
                        QueryOn(M, "UPDATE __logins SET disabled = @p1 WHERE name = @p0", Name, If(T(K).Is_("DISABLE"), 1, 0))
                        Return
                    End If
                    Dim O = Options(C, K, E)
                    If O.ContainsKey("PASSWORD") Then
                        If O.ContainsKey("OLD_PASSWORD") AndAlso Convert.ToInt64(QueryOn(M, "SELECT COUNT(*) FROM __logins WHERE name = @p0 AND password = @p1", Name, O("OLD_PASSWORD")).Rows(0)(0)) = 0 Then
                            Throw New SqlException("Cannot alter the login '" & Name & "', because it does not exist or you do not have permission.", 15151)
                        End If
                        QueryOn(M, "UPDATE __logins SET password = @p1 WHERE name = @p0", Name, O("PASSWORD"))
                    End If
                    If O.ContainsKey("DEFAULT_DATABASE") Then QueryOn(M, "UPDATE __logins SET default_db = @p1 WHERE name = @p0", Name, O("DEFAULT_DATABASE"))
                    If O.ContainsKey("NAME") Then QueryOn(M, "UPDATE __logins SET name = @p1 WHERE name = @p0", Name, O("NAME"))
                Case "DROP"
                    RequireSysadmin()
                    If Not Exists Then Throw New SqlException("Cannot drop the login '" & Name & "', because it does not exist or you do not have permission.", 15151)
                    QueryOn(M, "DELETE FROM __logins WHERE name = @p0", Name)
            End Select
        End Using
    End Sub

    Sub UserDdl(C As RunContext, Verb As String, K As Integer, E As Integer)
        Dim T = C.Toks
        Dim Ie = Verb = "DROP" AndAlso IfExists(C, K, E)
        Dim Name = T(K).Text
        K += 1
        ' Only the user dbo passes; SQL Server also lets members of db_owner or holders of ALTER
        ' ANY USER create, alter and drop users.
        If UserName <> "dbo" Then Throw New SqlException("User does not have permission to perform this action.", 15247)
        Dim Exists = Convert.ToInt64(Query("SELECT COUNT(*) FROM __users WHERE name = @p0", Name).Rows(0)(0)) > 0 OrElse Name.Equals("dbo", StringComparison.OrdinalIgnoreCase)
        Select Case Verb
            Case "CREATE"
                If Exists Then Throw New SqlException("User, group, or role '" & Name & "' already exists in the current database.", 15023)
                Dim LoginName As String = Name
                Dim NoLogin = False
                If K + 1 < E AndAlso T(K).Is_("FOR", "FROM") AndAlso T(K + 1).Is_("LOGIN") Then
                    LoginName = T(K + 2).Text
                    K += 3
                ElseIf K + 1 < E AndAlso T(K).Is_("WITHOUT") Then
                    NoLogin = True
                    K += 2
                End If
                If Not NoLogin Then
                    Using M = MasterConnection()
                        If Convert.ToInt64(QueryOn(M, "SELECT COUNT(*) FROM __logins WHERE name = @p0", LoginName).Rows(0)(0)) = 0 Then Throw New SqlException("'" & LoginName & "' is not a valid login or you do not have permission.", 15007)
                    End Using
                    If Convert.ToInt64(Query("SELECT COUNT(*) FROM __users WHERE login = @p0", LoginName).Rows(0)(0)) > 0 Then Throw New SqlException("The login already has an account under a different user name.", 15063)
                End If
                Dim O = Options(C, K, E)
                NonQuery("INSERT INTO __users(name, login, issqlrole, default_schema, createdate) VALUES (@p0, @p1, 0, @p2, @p3)", Name, If(NoLogin, DBNull.Value, CObj(LoginName)), If(O.ContainsKey("DEFAULT_SCHEMA"), O("DEFAULT_SCHEMA"), "dbo"), DateText(Now))
            Case "ALTER"
                If Not Exists Then Throw New SqlException("Cannot alter the user '" & Name & "', because it does not exist or you do not have permission.", 15151)
                Dim O = Options(C, K, E)
                If O.ContainsKey("NAME") Then NonQuery("UPDATE __users SET name = @p1 WHERE name = @p0", Name, O("NAME"))
                If O.ContainsKey("LOGIN") Then NonQuery("UPDATE __users SET login = @p1 WHERE name = @p0", Name, O("LOGIN"))
                If O.ContainsKey("DEFAULT_SCHEMA") Then NonQuery("UPDATE __users SET default_schema = @p1 WHERE name = @p0", Name, O("DEFAULT_SCHEMA"))
            Case "DROP"
                If Not Exists OrElse Name.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then
                    If Ie Then Return
                    Throw New SqlException("Cannot drop the user '" & Name & "', because it does not exist or you do not have permission.", 15151)
                End If
                If Convert.ToInt64(Query("SELECT COUNT(*) FROM __schemas WHERE owner = @p0", Name).Rows(0)(0)) > 0 Then Throw New SqlException("The database principal owns a schema in the database, and cannot be dropped.", 15138)
                NonQuery("DELETE FROM __users WHERE name = @p0 AND issqlrole = 0", Name)
                NonQuery("DELETE FROM __rolemembers WHERE member = @p0", Name)
        End Select
    End Sub

    Sub RoleDdl(C As RunContext, Verb As String, K As Integer, E As Integer)
        Dim T = C.Toks
        Dim Name = T(K).Text
        K += 1
        ' As for users, only dbo passes; SQL Server also allows db_owner members and holders of
        ' ALTER ANY ROLE.
        If UserName <> "dbo" Then Throw New SqlException("User does not have permission to perform this action.", 15247)
        Dim Exists = Convert.ToInt64(Query("SELECT COUNT(*) FROM __users WHERE name = @p0 AND issqlrole = 1", Name).Rows(0)(0)) > 0
        Select Case Verb
            Case "CREATE"
                If Exists Then Throw New SqlException("User, group, or role '" & Name & "' already exists in the current database.", 15023)
                NonQuery("INSERT INTO __users(name, login, issqlrole, createdate) VALUES (@p0, NULL, 1, @p1)", Name, DateText(Now))
            Case "ALTER"
                If Not Exists Then Throw New SqlException("Cannot alter the role '" & Name & "', because it does not exist or you do not have permission.", 15151)
                If K + 2 < E AndAlso T(K + 1).Is_("MEMBER") Then
                    If T(K).Is_("ADD") Then
                        NonQuery("INSERT OR IGNORE INTO __rolemembers(role, member) VALUES (@p0, @p1)", Name, T(K + 2).Text)
                    Else
                        NonQuery("DELETE FROM __rolemembers WHERE role = @p0 AND member = @p1", Name, T(K + 2).Text)
                    End If
                End If
            Case "DROP"
                ' SQL Server refuses to drop a role that still has members (error 15144); here its
                ' memberships are deleted along with it.
                If Not Exists Then Throw New SqlException("Cannot drop the role '" & Name & "', because it does not exist or you do not have permission.", 15151)
                NonQuery("DELETE FROM __users WHERE name = @p0 AND issqlrole = 1", Name)
                NonQuery("DELETE FROM __rolemembers WHERE role = @p0", Name)
        End Select
    End Sub

    Sub DatabaseDdl(C As RunContext, Verb As String, K As Integer, E As Integer)
        Dim T = C.Toks
        ' ALTER DATABASE returns before the sysadmin check and changes nothing, whereas SQL Server
        ' applies the requested setting.
        If Verb = "ALTER" Then Return
        RequireSysadmin()
        Dim Ie = Verb = "DROP" AndAlso IfExists(C, K, E)
        Dim Name = T(K).Text
        Using M = MasterConnection()
            Dim Row = QueryOn(M, "SELECT name, file FROM __databases WHERE name = @p0", Name)
            If Verb = "CREATE" Then
                If Row.Rows.Count > 0 Then Throw New SqlException("Database '" & Name & "' already exists. Choose a different database name.", 1801)
                Dim F = Storage.FileName(Name)
                If File.Exists(Path.Combine(Folder, F)) Then File.Delete(Path.Combine(Folder, F))
                Using D = Storage.OpenFile(Path.Combine(Folder, F))
                    Storage.InitDatabase(D, False)
                End Using
                QueryOn(M, "INSERT INTO __databases(name, file, owner, createdate) VALUES (@p0, @p1, @p2, @p3)", Name, F, Login, DateText(Now))
            Else
                If Row.Rows.Count = 0 OrElse Name.Equals("master", StringComparison.OrdinalIgnoreCase) Then
                    If Ie Then Return
                    Throw New SqlException("Cannot drop the database '" & Name & "', because it does not exist or you do not have permission.", 3701)
                End If
                ' Only the session's own current database counts as in use; SQL Server also
                ' refuses while any other connection is using it.
                If Name.Equals(DatabaseName, StringComparison.OrdinalIgnoreCase) Then Throw New SqlException("Cannot drop database """ & Name & """ because it is currently in use.", 3702)
                QueryOn(M, "DELETE FROM __databases WHERE name = @p0", Name)
                SqliteConnection.ClearAllPools()
                For Each Sfx In {"", "-wal", "-shm"}
                    Dim P = Path.Combine(Folder, CStr(Row.Rows(0)(1)) & Sfx)
                    Try
                        If File.Exists(P) Then File.Delete(P)
                    Catch
                    End Try
                Next
            End If
        End Using
    End Sub

    ''' <summary>BACKUP DATABASE … TO DISK: a copy of the database's file; RESTORE DATABASE … FROM DISK: such a copy made (or put back as) the named database.</summary>
    Sub BackupRestore(Verb As String, Name As String, Disk As String)
        RequireSysadmin()
        Using M = MasterConnection()
            Dim Row = QueryOn(M, "SELECT file FROM __databases WHERE name = @p0", Name)
            If Verb = "BACKUP" Then
                If Row.Rows.Count = 0 Then Throw New SqlException("Database '" & Name & "' does not exist. Make sure that the name is entered correctly.", 911)
                ' The target file is deleted and replaced, whereas SQL Server's BACKUP by default
                ' appends a new backup set to existing media; the result is a SQLite copy made by
                ' VACUUM INTO, not a SQL Server backup set.
                If File.Exists(Disk) Then File.Delete(Disk)
                Using D = Storage.OpenFile(Path.Combine(Folder, CStr(Row.Rows(0)(0))))
                    QueryOn(D, "VACUUM INTO @p0", Disk)
                End Using
            Else
                Dim F = If(Row.Rows.Count > 0, CStr(Row.Rows(0)(0)), Storage.FileName(Name))
                ' No check is made that other connections are using the database, unlike SQL
                ' Server's RESTORE, which needs exclusive access; pooled connections are cleared
                ' and the file is overwritten.
                SqliteConnection.ClearAllPools()
                For Each Sfx In {"-wal", "-shm"}
                    If File.Exists(Path.Combine(Folder, F & Sfx)) Then File.Delete(Path.Combine(Folder, F & Sfx))
                Next
                File.Copy(Disk, Path.Combine(Folder, F), True)
                If Row.Rows.Count = 0 Then QueryOn(M, "INSERT INTO __databases(name, file, owner, createdate) VALUES (@p0, @p1, @p2, @p3)", Name, F, Login, DateText(Now))
            End If
        End Using
    End Sub
End Class
