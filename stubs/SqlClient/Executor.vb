' Stands in for SQL Server: runs T-SQL batches statement by statement (control flow, variables, DML) on SQLite.

Friend Class RunContext
    Public Text As String
    Public Toks As List(Of Tok)
    Public Result As ExecResult
    Public KeyInfo As Boolean
    Public Returned As Boolean
    Public ReturnValue As Object = DBNull.Value
    Public Breaking As Boolean
    Public Continuing As Boolean
    Public LastError As SqlException
End Class

Friend Class ColHint
    Public Name As String
    Public Type As Type
End Class

Partial Friend Class Session

    Private Shared ReadOnly Starters As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "EXEC", "EXECUTE", "DECLARE", "SET", "IF", "ELSE", "WHILE", "BEGIN",
        "RETURN", "PRINT", "USE", "TRUNCATE", "GRANT", "DENY", "REVOKE", "SHUTDOWN", "RESTORE", "BACKUP", "MERGE", "BREAK", "CONTINUE",
        "RAISERROR", "THROW", "WITH", "COMMIT", "ROLLBACK", "SAVE", "DBCC", "CHECKPOINT", "WAITFOR", "GOTO", "OPEN", "CLOSE", "FETCH", "DEALLOCATE"}

    Function Tr(C As RunContext) As Translator
        Return New Translator(C.Text, C.Toks, Me)
    End Function

    Sub RunBlock(C As RunContext, I As Integer, J As Integer)
        Dim K = I
        While K < J AndAlso Not C.Returned AndAlso Not C.Breaking AndAlso Not C.Continuing
            CheckCancel()
            K = RunStatement(C, K, J)
        End While
    End Sub

    ''' <summary>End (exclusive) of the simple statement that starts at I.</summary>
    Function StmtEnd(C As RunContext, I As Integer, J As Integer) As Integer
        Dim T = C.Toks
        Dim Head = T(I).Up
        If Head = "CREATE" OrElse Head = "ALTER" Then
            For Q = I + 1 To Math.Min(I + 4, J - 1)
                If T(Q).Is_("PROC", "PROCEDURE", "FUNCTION", "TRIGGER", "VIEW") Then Return J
            Next
        End If
        Dim D = 0, CaseD = 0
        Dim SeenSet = False, SeenSelect = False, SeenMain = False
        For K = I + 1 To J - 1
            Dim X = T(K)
            If X.Kind = TokKind.Op Then
                If X.Text = "(" Then D += 1
                If X.Text = ")" Then D -= 1
                If X.Text = ";" AndAlso D = 0 Then Return K + 1
                Continue For
            End If
            If D <> 0 OrElse X.Kind <> TokKind.Word Then Continue For
            Dim U = X.Up
            If U = "CASE" Then
                CaseD += 1
                Continue For
            End If
            If U = "END" Then
                If CaseD > 0 Then
                    CaseD -= 1
                    Continue For
                End If
                Return K
            End If
            If CaseD > 0 OrElse Not Starters.Contains(U) Then Continue For
            If K > 0 AndAlso T(K - 1).IsOp(".") Then Continue For
            Dim Prev = T(K - 1)
            Dim Nx = If(K + 1 < J, T(K + 1), Nothing)
            Dim Ok = False
            If U = "SELECT" AndAlso (Prev.Is_("UNION", "ALL", "EXCEPT", "INTERSECT") OrElse (Head = "INSERT" AndAlso Not SeenSelect) OrElse (Head = "WITH" AndAlso Not SeenMain)) Then
                Ok = True
                SeenSelect = True
                If Head = "WITH" Then SeenMain = True
            ElseIf U = "SET" AndAlso Head = "UPDATE" AndAlso Not SeenSet Then
                Ok = True
                SeenSet = True
            ElseIf (U = "DELETE" OrElse U = "UPDATE") AndAlso Prev.Is_("ON") Then
                Ok = True
            ElseIf U = "SET" AndAlso Prev.Is_("DELETE", "UPDATE") Then
                Ok = True
            ElseIf U = "WITH" AndAlso (Nx IsNot Nothing AndAlso Nx.IsOp("(") OrElse Head = "CREATE" OrElse Head = "ALTER" OrElse Head = "BACKUP" OrElse Head = "RESTORE" OrElse Head = "DBCC") Then
                Ok = True
            ElseIf Head = "WITH" AndAlso Not SeenMain AndAlso (U = "INSERT" OrElse U = "UPDATE" OrElse U = "DELETE") Then
                Ok = True
                SeenMain = True
            ElseIf Head = "INSERT" AndAlso (U = "EXEC" OrElse U = "EXECUTE") AndAlso Not SeenSelect Then
                Ok = True
            ElseIf (Head = "GRANT" OrElse Head = "DENY" OrElse Head = "REVOKE") AndAlso Not SeenMain Then
                Ok = True
            ElseIf Head = "ALTER" AndAlso (U = "ALTER" OrElse U = "DROP") AndAlso Nx IsNot Nothing AndAlso Not Nx.Is_("TABLE", "VIEW", "PROC", "PROCEDURE", "FUNCTION", "INDEX", "LOGIN", "USER", "DATABASE", "TRIGGER", "SCHEMA", "ROLE", "AUTHORIZATION") Then
                Ok = True
            ElseIf Head = "ALTER" AndAlso U = "SET" Then
                Ok = True
            End If
            If (Head = "GRANT" OrElse Head = "DENY" OrElse Head = "REVOKE") AndAlso X.Is_("TO", "ON") Then SeenMain = True
            If Not Ok Then Return K
        Next
        Return J
    End Function

    ''' <summary>Index of the END that closes the BEGIN (or CASE) at I.</summary>
    Function BlockEnd(C As RunContext, I As Integer, J As Integer) As Integer
        Dim T = C.Toks
        Dim D = 0
        For K = I To J - 1
            Dim X = T(K)
            If X.Kind <> TokKind.Word Then Continue For
            If X.Is_("BEGIN") AndAlso Not (K + 1 < J AndAlso T(K + 1).Is_("TRAN", "TRANSACTION", "DISTRIBUTED")) Then
                D += 1
            ElseIf X.Is_("CASE") Then
                D += 1
            ElseIf X.Is_("END") AndAlso Not (K > 0 AndAlso T(K - 1).IsOp(".")) Then
                D -= 1
                If D = 0 Then Return K
            End If
        Next
        Throw New SqlException("Incorrect syntax near 'BEGIN'. Missing END.", 102)
    End Function

    ''' <summary>End (exclusive) of the statement at I including IF/ELSE, WHILE and BEGIN…END blocks.</summary>
    Function StmtRange(C As RunContext, I As Integer, J As Integer) As Integer
        Dim T = C.Toks
        If I >= J Then Return J
        Dim X = T(I)
        If X.Is_("BEGIN") AndAlso Not (I + 1 < J AndAlso T(I + 1).Is_("TRAN", "TRANSACTION", "DISTRIBUTED")) Then
            Dim E = BlockEnd(C, I, J) + 1
            If I + 1 < J AndAlso T(I + 1).Is_("TRY") Then
                E += 1
                If E < J AndAlso T(E).Is_("BEGIN") Then E = BlockEnd(C, E, J) + 2
            End If
            If E < J AndAlso T(E).IsOp(";") Then E += 1
            Return E
        End If
        If X.Is_("IF") OrElse X.Is_("WHILE") Then
            Dim Ce = StmtEnd(C, I, J)
            Dim Te = StmtRange(C, Ce, J)
            If X.Is_("IF") AndAlso Te < J AndAlso T(Te).Is_("ELSE") Then Return StmtRange(C, Te + 1, J)
            Return Te
        End If
        Return StmtEnd(C, I, J)
    End Function

    Function RunStatement(C As RunContext, I As Integer, J As Integer) As Integer
        Dim T = C.Toks
        Dim X = T(I)
        If X.IsOp(";") Then Return I + 1
        If X.Kind <> TokKind.Word Then Throw New SqlException("Incorrect syntax near '" & X.Text & "'.", 102)
        Select Case X.Up
            Case "BEGIN"
                Dim Nx = If(I + 1 < J, T(I + 1), Nothing)
                If Nx IsNot Nothing AndAlso Nx.Is_("TRAN", "TRANSACTION", "DISTRIBUTED") Then
                    ' BEGIN DISTRIBUTED TRANSACTION is treated here like a local BEGIN
                    ' TRANSACTION: it only raises the nesting count, and only the outermost one
                    ' opens a SQLite transaction.
                    If TranCount = 0 Then NonQuery("BEGIN")
                    TranCount += 1
                    Return StmtEnd(C, I, J)
                End If
                If Nx IsNot Nothing AndAlso Nx.Is_("TRY") Then
                    Dim E = BlockEnd(C, I, J)
                    Dim CatchStart = E + 2
                    Dim CatchEnd = BlockEnd(C, CatchStart, J)
                    Try
                        RunBlock(C, I + 2, E)
                    Catch ex As SqlException
                        C.LastError = ex
                        RunBlock(C, CatchStart + 2, CatchEnd)
                    Catch ex As SqliteException
                        C.LastError = Translate(ex)
                        RunBlock(C, CatchStart + 2, CatchEnd)
                    End Try
                    Dim R = CatchEnd + 2
                    If R < J AndAlso T(R).IsOp(";") Then R += 1
                    Return R
                End If
                Dim Be = BlockEnd(C, I, J)
                RunBlock(C, I + 1, Be)
                Return If(Be + 1 < J AndAlso T(Be + 1).IsOp(";"), Be + 2, Be + 1)
            Case "IF"
                Dim Ce = StmtEnd(C, I, J)
                Dim Te = StmtRange(C, Ce, J)
                Dim HasElse = Te < J AndAlso T(Te).Is_("ELSE")
                Dim Ee = If(HasElse, StmtRange(C, Te + 1, J), Te)
                If EvalCond(C, I + 1, Ce) Then
                    RunBlock(C, Ce, Te)
                ElseIf HasElse Then
                    RunBlock(C, Te + 1, Ee)
                End If
                Return Ee
            Case "WHILE"
                Dim Ce = StmtEnd(C, I, J)
                Dim Be = StmtRange(C, Ce, J)
                While EvalCond(C, I + 1, Ce)
                    CheckCancel()
                    RunBlock(C, Ce, Be)
                    C.Continuing = False
                    If C.Breaking OrElse C.Returned Then Exit While
                End While
                C.Breaking = False
                Return Be
            Case "RETURN"
                Dim E = StmtEnd(C, I, J)
                Dim Ve = E
                If Ve > I + 1 AndAlso T(Ve - 1).IsOp(";") Then Ve -= 1
                If Ve > I + 1 Then C.ReturnValue = Eval(C, I + 1, Ve)
                C.Returned = True
                Return E
            Case "BREAK"
                C.Breaking = True
                Return I + 1
            Case "CONTINUE"
                C.Continuing = True
                Return I + 1
            Case "ELSE"
                Throw New SqlException("Incorrect syntax near the keyword 'ELSE'.", 156)
            Case "END"
                Throw New SqlException("Incorrect syntax near the keyword 'END'.", 156)
        End Select
        Dim Se = StmtEnd(C, I, J)
        Dim Ee2 = Se
        If Ee2 > I AndAlso T(Ee2 - 1).IsOp(";") Then Ee2 -= 1
        RunSimple(C, I, Ee2)
        Return Se
    End Function

    Sub AddAffected(C As RunContext, N As Integer)
        RowCount = N
        If NoCount Then Return
        If C.Result.RecordsAffected < 0 Then C.Result.RecordsAffected = 0
        C.Result.RecordsAffected += N
    End Sub

    Sub RunSimple(C As RunContext, I As Integer, E As Integer)
        Dim T = C.Toks
        Select Case T(I).Up
            Case "SELECT" : RunSelect(C, I, E)
            Case "WITH" : RunQuery(C, I, E, Nothing)
            Case "INSERT" : RunInsert(C, I, E)
            Case "UPDATE"
                If I + 2 < E AndAlso T(I + 1).Is_("STATISTICS") Then
                    Dim K = I + 2
                    NonQuery("ANALYZE " & Quote(ReadChain(C, K, E).Last()))
                Else
                    RunUpdate(C, I, E)
                End If
            Case "DELETE" : RunDelete(C, I, E)
            Case "DECLARE" : RunDeclare(C, I, E)
            Case "SET" : RunSet(C, I, E)
            Case "EXEC", "EXECUTE" : RunExec(C, I, E)
            Case "CREATE", "ALTER", "DROP" : RunDdl(C, I, E)
            Case "TRUNCATE"
                ' TRUNCATE becomes a plain DELETE, so a table referenced by a foreign key is not
                ' refused as SQL Server refuses it. No DELETE trigger runs, as in SQL Server, and
                ' the sqlite_sequence reset stands in for SQL Server's reseed of the identity
                ' column.
                Dim K = I + 2
                Dim Parts = ReadChain(C, K, E)
                Dim Tb = Parts.Last()
                NonQuery("DELETE FROM " & Quote(Tb))
                Try
                    NonQuery("DELETE FROM sqlite_sequence WHERE name = @p0", Tb)
                Catch
                End Try
            Case "USE"
                OpenDatabase(T(I + 1).Text)
            ' These statements do nothing here. In SQL Server, PRINT sends its text as an
            ' informational message, GRANT, DENY and REVOKE change permissions, and SAVE
            ' TRANSACTION sets a savepoint.
            Case "PRINT", "GRANT", "DENY", "REVOKE", "SAVE", "CHECKPOINT", "DBCC"
            ' Only WAITFOR DELAY waits here. WAITFOR TIME does nothing, whereas SQL Server waits
            ' until that clock time. A delay string that TimeSpan.TryParse rejects is skipped
            ' without an error.
            Case "WAITFOR"
                If I + 2 < E AndAlso T(I + 1).Is_("DELAY") Then
                    Dim Ts As TimeSpan
                    If TimeSpan.TryParse(Convert.ToString(Eval(C, I + 2, E)), Ts) Then
                        Dim Until = Now + Ts
                        While Now < Until
                            CheckCancel()
                            Threading.Thread.Sleep(50)
                        End While
                    End If
                End If
            Case "COMMIT"
                If TranCount = 0 Then Throw New SqlException("The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.", 3902)
                TranCount -= 1
                If TranCount = 0 Then NonQuery("COMMIT")
            Case "ROLLBACK"
                If TranCount = 0 Then Throw New SqlException("The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.", 3903)
                ' ROLLBACK always rolls back the whole transaction and sets the count to zero. A
                ' savepoint name after ROLLBACK TRANSACTION is ignored here, whereas SQL Server
                ' rolls back only to that savepoint and leaves @@TRANCOUNT unchanged.
                TranCount = 0
                NonQuery("ROLLBACK")
            Case "RAISERROR"
                Dim K = I + 1
                If T(K).IsOp("(") Then
                    Dim Ce = Tr(C).MatchParen(K, E)
                    Dim A = Tr(C).SplitCommas(K + 1, Ce)
                    ' The first argument is always evaluated as the message text. A numeric
                    ' message id such as RAISERROR(50001, 16, 1) becomes its own digits here,
                    ' whereas SQL Server looks the id up in sys.messages.
                    Dim Msg = Convert.ToString(Eval(C, A(0)(0), A(0)(1)))
                    Dim Sev = If(A.Count > 1, Convert.ToInt32(Eval(C, A(1)(0), A(1)(1))), 16)
                    Dim Ix = 0
                    For Each Ar In A.Skip(3)
                        Dim V = Convert.ToString(Eval(C, Ar(0), Ar(1)))
                        Dim P = Msg.IndexOf("%"c)
                        ' Each % and the single character after it are replaced in order by the
                        ' next argument. Specifiers with width, precision or flags such as %5d or
                        ' %-10s are therefore not formatted as SQL Server formats them.
                        If P >= 0 AndAlso P + 1 < Msg.Length Then Msg = Msg.Substring(0, P) & V & Msg.Substring(P + 2)
                        Ix += 1
                    Next
                    ' Severity 10 or below produces nothing here, where SQL Server returns the
                    ' text as an informational message. Every error raised here carries number
                    ' 50000, and the requested severity is not kept on the exception.
                    If Sev >= 11 Then Throw New SqlException(Msg, 50000)
                End If
            Case "THROW"
                If E = I + 1 Then
                    If C.LastError IsNot Nothing Then Throw C.LastError
                    Throw New SqlException("THROW without parameters should be used inside a CATCH block.", 10704)
                End If
                Dim A = Tr(C).SplitCommas(I + 1, E)
                ' The state argument is ignored here. The error number is taken as given, without
                ' SQL Server's check that a THROW number is at least 50000.
                Throw New SqlException(Convert.ToString(Eval(C, A(1)(0), A(1)(1))), Convert.ToInt32(Eval(C, A(0)(0), A(0)(1))))
            Case "SHUTDOWN"
                ' Only the sysadmin check is made. In SQL Server, members of the serveradmin role
                ' may also run SHUTDOWN.
                If Not IsSysadmin Then Throw New SqlException("User does not have permission to perform this action.", 6101)
                ShutdownServer()
            Case "RESTORE", "BACKUP"
                ' Only the form BACKUP or RESTORE DATABASE name TO or FROM DISK = path is
                ' accepted, with the path taken from a single token. Any WITH options after it are
                ' ignored, and every other backup or restore form fails with error 3013.
                If E > I + 6 AndAlso T(I + 1).Is_("DATABASE") AndAlso T(I + 4).Is_("DISK") Then BackupRestore(T(I).Up, T(I + 2).Text, Convert.ToString(Eval(C, I + 6, I + 7))) : Return
                Throw New SqlException(T(I).Up & " is not supported by the SQL Server stand-in (SQLite).", 3013)
            Case Else
                ' MERGE, GOTO, OPEN, CLOSE, FETCH and DEALLOCATE are recognized as statement
                ' starts while statements are being split, but they end up here with error 102,
                ' whereas SQL Server runs them.
                Throw New SqlException("Incorrect syntax near '" & T(I).Text & "'.", 102)
        End Select
    End Sub

    ''' <summary>Reads a dotted name at K; returns its parts without server, database and schema.</summary>
    Function ReadChain(C As RunContext, ByRef K As Integer, E As Integer) As List(Of String)
        Dim T = C.Toks
        Dim L As New List(Of String)
        If K < E AndAlso T(K).Kind = TokKind.Var Then
            Dim V = FindVar(T(K).Text)
            If V Is Nothing OrElse V.TableName Is Nothing Then Throw New SqlException("Must declare the table variable """ & T(K).Text & """.", 1087)
            K += 1
            L.Add(V.TableName)
            Return L
        End If
        If K >= E OrElse Not T(K).IsName Then Throw New SqlException("Incorrect syntax near '" & If(K < E, T(K).Text, "") & "'.", 102)
        L.Add(T(K).Text)
        K += 1
        While K < E AndAlso T(K).IsOp(".")
            If K + 1 < E AndAlso T(K + 1).IsName Then
                L.Add(T(K + 1).Text)
                K += 2
            ElseIf K + 1 < E AndAlso T(K + 1).IsOp(".") Then
                L.Add("")
                K += 1
            Else
                Exit While
            End If
        End While
        Return L
    End Function

    Function Eval(C As RunContext, I As Integer, E As Integer) As Object
        Dim X = Tr(C)
        Dim Sql = "SELECT " & X.Translate(I, E)
        BuildCatalogs(X)
        Return Scalar(Sql, X.Used)
    End Function

    Function EvalCond(C As RunContext, I As Integer, E As Integer) As Boolean
        Dim X = Tr(C)
        Dim Sql = "SELECT CASE WHEN " & X.Translate(I, E) & " THEN 1 ELSE 0 END"
        BuildCatalogs(X)
        Return Convert.ToInt64(Scalar(Sql, X.Used)) = 1
    End Function

    Sub BuildCatalogs(X As Translator)
        For Each Cat In X.Catalogs
            Catalog.Build(Me, Cat)
        Next
    End Sub

    ''' <summary>Index of the first word W at depth 0 in [I, E), or -1.</summary>
    Function FindTop(C As RunContext, I As Integer, E As Integer, ParamArray W As String()) As Integer
        Dim D = 0
        For K = I To E - 1
            Dim X = C.Toks(K)
            If X.IsOp("(") Then D += 1
            If X.IsOp(")") Then D -= 1
            If D = 0 AndAlso X.Kind = TokKind.Word AndAlso W.Contains(X.Up) AndAlso Not (K > 0 AndAlso C.Toks(K - 1).IsOp(".")) Then Return K
        Next
        Return -1
    End Function

    Sub RunSelect(C As RunContext, I As Integer, E As Integer)
        Dim T = C.Toks
        Dim ListStart = I + 1
        If ListStart < E AndAlso T(ListStart).Is_("ALL", "DISTINCT") Then ListStart += 1
        ' SELECT @v = expr, … : assignment
        If ListStart + 1 < E AndAlso T(ListStart).Kind = TokKind.Var AndAlso T(ListStart + 1).Kind = TokKind.Op AndAlso {"=", "+=", "-=", "*=", "/="}.Contains(T(ListStart + 1).Text) Then
            Dim FromAt = FindTop(C, ListStart, E, "FROM", "WHERE", "GROUP", "ORDER", "UNION")
            Dim ListEnd = If(FromAt < 0, E, FromAt)
            Dim X = Tr(C)
            Dim Items = X.SplitCommas(ListStart, ListEnd)
            Dim Exprs As New List(Of String)
            For Each It In Items
                Dim Op = T(It(0) + 1).Text
                Dim Ex = X.Translate(It(0) + 2, It(1))
                If Op <> "=" Then
                    Dim Vr = X.VarRef(T(It(0)).Text)
                    Ex = If(Op = "+=", "TSQL_PLUS(" & Vr & ", (" & Ex & "))", Vr & " " & Op.Substring(0, 1) & " (" & Ex & ")")
                End If
                Exprs.Add(Ex)
            Next
            Dim Sql = "SELECT " & String.Join(", ", Exprs) & If(FromAt < 0, "", " " & X.Translate(FromAt, E))
            BuildCatalogs(X)
            Dim N As Integer
            Dim Dt = RunSqlite(Sql, X.Used, True, N)
            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                Dim Last = Dt.Rows(Dt.Rows.Count - 1)
                For Q = 0 To Items.Count - 1
                    Assign(FindVar(T(Items(Q)(0)).Text), Last(Q))
                Next
            End If
            RowCount = If(Dt Is Nothing, 0, Dt.Rows.Count)
            Return
        End If
        ' SELECT … INTO T FROM …
        Dim IntoAt = FindTop(C, ListStart, E, "INTO")
        Dim FromAt2 = FindTop(C, ListStart, E, "FROM")
        If IntoAt > 0 AndAlso (FromAt2 < 0 OrElse IntoAt < FromAt2) Then
            Dim K = IntoAt + 1
            Dim Parts = ReadChain(C, K, E)
            Dim Tb = Parts.Last()
            Dim X = Tr(C)
            Dim Sql = "CREATE " & If(Tb.StartsWith("#"), "TEMP ", "") & "TABLE " & Quote(Tb) & " AS " & X.Translate(I, IntoAt) & " " & X.Translate(K, E)
            BuildCatalogs(X)
            Dim N As Integer
            RunSqlite(Sql, X.Used, False, N)
            ' The rows affected by SELECT … INTO are counted after the table is created, so this
            ' count is the new table's row count, as SQL Server reports it.
            AddAffected(C, CInt(Scalar("SELECT COUNT(*) FROM " & Quote(Tb), Nothing)))
            Return
        End If
        Dim C2 = AliasEquals(C, I, E)
        If C2 IsNot Nothing Then
            RunQuery(C2, 0, C2.Toks.Count, SelectHints(C2, 0, C2.Toks.Count))
        Else
            RunQuery(C, I, E, SelectHints(C, I, E))
        End If
    End Sub

    ''' <summary>The statement with select items "alias = expr" written "expr AS alias", or Nothing when it has none.</summary>
    Function AliasEquals(C As RunContext, I As Integer, E As Integer) As RunContext
        Dim T = C.Toks
        Dim K = I + 1
        If K < E AndAlso T(K).Is_("ALL", "DISTINCT") Then K += 1
        If K < E AndAlso T(K).Is_("TOP") Then
            K += 1
            If K < E AndAlso T(K).IsOp("(") Then K = Tr(C).MatchParen(K, E) + 1 Else K += 1
            If K < E AndAlso T(K).Is_("PERCENT") Then K += 1
            If K + 1 < E AndAlso T(K).Is_("WITH") AndAlso T(K + 1).Is_("TIES") Then K += 2
        End If
        Dim ListEnd = FindTop(C, K, E, "FROM", "INTO", "WHERE", "GROUP", "ORDER", "UNION", "EXCEPT", "INTERSECT", "HAVING")
        If ListEnd < 0 Then ListEnd = E
        Dim Items = Tr(C).SplitCommas(K, ListEnd)
        If Not Items.Any(Function(R) R(1) - R(0) >= 3 AndAlso (T(R(0)).IsName OrElse T(R(0)).Kind = TokKind.Str) AndAlso T(R(0) + 1).IsOp("=")) Then Return Nothing
        Dim L As New List(Of Tok)
        For Q = I To K - 1
            L.Add(T(Q))
        Next
        For Each R In Items
            If R IsNot Items(0) Then L.Add(New Tok With {.Kind = TokKind.Op, .Text = ",", .Pos = T(R(0)).Pos, .EndPos = T(R(0)).Pos})
            If R(1) - R(0) >= 3 AndAlso (T(R(0)).IsName OrElse T(R(0)).Kind = TokKind.Str) AndAlso T(R(0) + 1).IsOp("=") Then
                For Q = R(0) + 2 To R(1) - 1
                    L.Add(T(Q))
                Next
                L.Add(New Tok With {.Kind = TokKind.Word, .Text = "AS", .Pos = T(R(1) - 1).EndPos, .EndPos = T(R(1) - 1).EndPos})
                L.Add(New Tok With {.Kind = TokKind.QIdent, .Text = T(R(0)).Text, .Pos = T(R(0)).Pos, .EndPos = T(R(0)).EndPos})
            Else
                For Q = R(0) To R(1) - 1
                    L.Add(T(Q))
                Next
            End If
        Next
        For Q = ListEnd To E - 1
            L.Add(T(Q))
        Next
        Return New RunContext With {.Text = C.Text, .Toks = L, .Result = C.Result, .KeyInfo = C.KeyInfo}
    End Function

    Sub RunQuery(C As RunContext, I As Integer, E As Integer, Hints As List(Of ColHint))
        Dim X = Tr(C)
        Dim Sql = X.Translate(I, E)
        BuildCatalogs(X)
        Dim N As Integer
        Dim Dt = RunSqlite(Sql, X.Used, True, N, Hints, C.KeyInfo)
        If Dt IsNot Nothing Then
            C.Result.Tables.Add(Dt)
            RowCount = Dt.Rows.Count
        Else
            AddAffected(C, N)
        End If
    End Sub

    Function SelectHints(C As RunContext, I As Integer, E As Integer) As List(Of ColHint)
        Dim T = C.Toks
        Dim L As New List(Of ColHint)
        Dim K = I + 1
        If K < E AndAlso T(K).Is_("ALL", "DISTINCT") Then K += 1
        If K < E AndAlso T(K).Is_("TOP") Then
            K += 1
            If K < E AndAlso T(K).IsOp("(") Then K = Tr(C).MatchParen(K, E) + 1 Else K += 1
            If K < E AndAlso T(K).Is_("PERCENT") Then K += 1
            If K + 1 < E AndAlso T(K).Is_("WITH") AndAlso T(K + 1).Is_("TIES") Then K += 2
        End If
        Dim ListEnd = FindTop(C, K, E, "FROM", "INTO", "WHERE", "GROUP", "ORDER", "UNION", "EXCEPT", "INTERSECT", "HAVING")
        If ListEnd < 0 Then ListEnd = E
        Dim X = Tr(C)
        For Each It In X.SplitCommas(K, ListEnd)
            Dim A = It(0), B = It(1)
            If B <= A Then Exit For
            If T(B - 1).IsOp("*") Then Exit For
            Dim H As New ColHint()
            Dim ExEnd = B
            If B - A >= 2 AndAlso T(B - 1).Kind <> TokKind.Var AndAlso (T(B - 1).IsName OrElse T(B - 1).Kind = TokKind.Str) AndAlso Not T(B - 1).Is_("END", "NULL") Then
                Dim P = T(B - 2)
                If P.Is_("AS") Then
                    H.Name = T(B - 1).Text
                    ExEnd = B - 2
                ElseIf Not P.IsOp(".") AndAlso (P.Kind <> TokKind.Op OrElse P.IsOp(")")) AndAlso Not P.Is_("CASE", "WHEN", "THEN", "ELSE", "AND", "OR", "NOT", "DISTINCT", "IS", "LIKE", "IN") Then
                    H.Name = T(B - 1).Text
                    ExEnd = B - 1
                End If
            End If
            If H.Name Is Nothing AndAlso B - A >= 3 AndAlso T(A).IsName AndAlso T(A + 1).IsOp("=") Then
                H.Name = T(A).Text
            End If
            Dim IsChain = True
            For Q = A To ExEnd - 1
                If Not (T(Q).IsName OrElse T(Q).IsOp(".")) Then IsChain = False
            Next
            If ExEnd = A + 1 AndAlso T(A).Is_("USER", "CURRENT_USER", "SESSION_USER", "SYSTEM_USER", "CURRENT_TIMESTAMP", "NULL") Then IsChain = False
            If H.Name Is Nothing AndAlso Not IsChain Then H.Name = ""
            If ExEnd > A Then
                Select Case T(A).Up
                    Case "CONVERT", "TRY_CONVERT"
                        If A + 2 < ExEnd Then
                            Dim Ty As New StringBuilder()
                            Dim Q = A + 2
                            While Q < ExEnd AndAlso Not T(Q).IsOp(",")
                                Ty.Append(T(Q).Text)
                                Q += 1
                            End While
                            H.Type = TypeMap.NetType(Ty.ToString())
                        End If
                    Case "CAST", "TRY_CAST"
                        Dim AsAt = -1
                        For Q = A To ExEnd - 1
                            If T(Q).Is_("AS") Then AsAt = Q
                        Next
                        If AsAt > 0 Then H.Type = TypeMap.NetType(T(AsAt + 1).Text)
                    Case "COUNT", "LEN", "CHARINDEX", "DATEDIFF", "DATEPART", "YEAR", "MONTH", "DAY", "DATALENGTH", "ISNUMERIC", "PATINDEX"
                        H.Type = GetType(Integer)
                    Case "GETDATE", "SYSDATETIME", "CURRENT_TIMESTAMP", "DATEADD", "GETUTCDATE", "EOMONTH", "DATEFROMPARTS"
                        H.Type = GetType(Date)
                    Case "NEWID"
                        H.Type = GetType(Guid)
                    Case "SCOPE_IDENTITY", "IDENT_CURRENT"
                        H.Type = GetType(Decimal)
                    Case "USER_NAME", "USER", "SUSER_SNAME", "DB_NAME", "SUSER_NAME", "SYSTEM_USER", "CURRENT_USER"
                        H.Type = GetType(String)
                End Select
                If T(A).Kind = TokKind.Var AndAlso T(A).Text.ToUpperInvariant() = "@@IDENTITY" Then H.Type = GetType(Decimal)
                If ExEnd = A + 1 AndAlso T(A).Kind = TokKind.Num Then H.Type = If(T(A).Text.Contains(".") OrElse T(A).Text.ToUpperInvariant().Contains("E"), GetType(Decimal), GetType(Integer))
                If ExEnd = A + 1 AndAlso T(A).Kind = TokKind.Str Then H.Type = GetType(String)
                If T(A).Kind = TokKind.Var AndAlso ExEnd = A + 1 Then
                    Dim V = FindVar(T(A).Text)
                    If V IsNot Nothing Then
                        If V.TypeDecl IsNot Nothing Then
                            H.Type = TypeMap.NetType(V.TypeDecl)
                        ElseIf V.Value IsNot Nothing AndAlso Not TypeOf V.Value Is DBNull Then
                            H.Type = V.Value.GetType()
                        End If
                    End If
                End If
            End If
            L.Add(H)
        Next
        Return L
    End Function

    Sub Assign(V As VarSlot, Value As Object)
        If V Is Nothing Then Return
        If Value Is Nothing Then Value = DBNull.Value
        If V.TypeDecl IsNot Nothing AndAlso Not TypeOf Value Is DBNull Then
            Dim Ty = TypeMap.NetType(V.TypeDecl)
            Dim Cv = TypeMap.FromStorage(Value, Ty)
            If Cv IsNot Nothing Then
                Value = Cv
                If Ty Is GetType(String) Then
                    Dim Sz = TypeMap.Sizes(V.TypeDecl)(0)
                    If Sz > 0 AndAlso CStr(Value).Length > Sz Then Value = CStr(Value).Substring(0, Sz)
                End If
            End If
        End If
        V.Value = Value
    End Sub

    Sub RunDeclare(C As RunContext, I As Integer, E As Integer)
        Dim T = C.Toks
        Dim X = Tr(C)
        For Each It In X.SplitCommas(I + 1, E)
            Dim K = It(0)
            If T(K).Kind <> TokKind.Var Then Throw New SqlException("Incorrect syntax near '" & T(K).Text & "'.", 102)
            Dim Name = Engine.ParamKey(T(K).Text)
            K += 1
            If K < It(1) AndAlso T(K).Is_("AS") Then K += 1
            Dim TypeStart = K
            While K < It(1) AndAlso Not T(K).IsOp("=")
                K += 1
            End While
            Dim Decl = X.Source(TypeStart, K)
            If T(TypeStart).Is_("TABLE") AndAlso TypeStart + 1 < It(1) AndAlso T(TypeStart + 1).IsOp("(") Then
                ' table variable: a temporary table for the batch or module
                TableVarCount += 1
                Dim Tn = "@" & Name & "#" & TableVarCount
                Dim Close = X.MatchParen(TypeStart + 1, It(1))
                Dim D = TableDef.Parse(Tn, C.Text, T, TypeStart + 2, Close, Me)
                CreateTable(D, True)
                CurrentScope.Vars(Name) = New VarSlot With {.Name = Name, .TypeDecl = "TABLE", .TableName = Tn}
                Continue For
            End If
            ' DECLARE of a cursor fails here, whereas SQL Server accepts it.
            If Decl.Trim().ToUpperInvariant().StartsWith("CURSOR") Then Throw New SqlException("Cursors are not supported by the SQL Server stand-in.", 102)
            Dim V As New VarSlot With {.Name = Name, .TypeDecl = Decl}
            CurrentScope.Vars(Name) = V
            If K < It(1) Then Assign(V, Eval(C, K + 1, It(1)))
        Next
    End Sub

    Private TableVarCount As Integer

    ''' <summary>Drops the temporary tables behind the table variables of a scope that ends.</summary>
    Sub EndScope(Sc As Scope)
        For Each V In Sc.Vars.Values
            If V.TableName IsNot Nothing AndAlso Not IsClosed Then
                Try
                    NonQuery("DROP TABLE IF EXISTS temp." & Quote(V.TableName))
                Catch
                End Try
            End If
        Next
    End Sub

    Sub RunSet(C As RunContext, I As Integer, E As Integer)
        Dim T = C.Toks
        If I + 1 < E AndAlso T(I + 1).Kind = TokKind.Var Then
            Dim V = FindVar(T(I + 1).Text)
            If V Is Nothing Then Throw New SqlException("Must declare the scalar variable """ & T(I + 1).Text & """.", 137)
            Dim Op = T(I + 2).Text
            Dim Val = Eval(C, I + 3, E)
            Select Case Op
                Case "=" : Assign(V, Val)
                Case "+=" : Assign(V, Functions.Plus(TypeMap.ToStorage(V.Value), Val))
                Case Else
                    Dim X = Tr(C)
                    Dim Sql = "SELECT " & X.VarRef(T(I + 1).Text) & " " & Op.Substring(0, 1) & " (" & X.Translate(I + 3, E) & ")"
                    Assign(V, Scalar(Sql, X.Used))
            End Select
            Return
        End If
        ' Besides assignments to variables, only SET NOCOUNT has an effect. Options such as
        ' XACT_ABORT, IDENTITY_INSERT or ANSI_NULLS are accepted without effect, unlike SQL
        ' Server, where they change error handling, identity inserts or comparisons with NULL.
        If I + 2 < E + 1 AndAlso T(I + 1).Is_("NOCOUNT") Then NoCount = T(I + 2).Is_("ON")
    End Sub

    ' ----- DML -----

    ''' <summary>The table behind name X in a FROM clause [I, E): the table that X aliases, or X itself; Found tells whether X appears.</summary>
    Function ResolveAlias(C As RunContext, I As Integer, E As Integer, X As String, ByRef Found As Boolean) As String
        Dim T = C.Toks
        Found = False
        Dim D = 0
        For K = I To E - 1
            If T(K).IsOp("(") Then D += 1
            If T(K).IsOp(")") Then D -= 1
            If D <> 0 OrElse Not T(K).IsName Then Continue For
            If Not T(K).Text.Equals(X, StringComparison.OrdinalIgnoreCase) Then Continue For
            If K + 1 < E AndAlso T(K + 1).IsOp(".") Then Continue For
            Found = True
            ' alias: preceded by a name (optionally with AS)
            Dim P = K - 1
            If P >= I AndAlso T(P).Is_("AS") Then P -= 1
            If P >= I AndAlso T(P).IsName AndAlso Not T(P).Is_("FROM", "JOIN", "ON", "AND", "OR", "WHERE", "AS", "SET", "APPLY", "INNER", "LEFT", "RIGHT", "OUTER", "CROSS", "FULL", "NOT") Then
                Return T(P).Text
            End If
            If K - 1 >= I AndAlso T(K - 1).IsOp(".") Then Return X
            Return X
        Next
        Return X
    End Function

    Sub RunInsert(C As RunContext, I As Integer, E As Integer)
        Dim T = C.Toks
        Dim K = I + 1
        If K < E AndAlso T(K).Is_("INTO") Then K += 1
        Dim K0 = K
        Dim Parts = ReadChain(C, K, E)
        Dim Tb = Parts.Last()
        Dim X = Tr(C)
        Dim ExecAt = FindTop(C, K, E, "EXEC", "EXECUTE")
        If ExecAt > 0 Then
            Dim ExecOutput As New ExecResult()
            Dim C2 As New RunContext With {.Text = C.Text, .Toks = C.Toks, .Result = ExecOutput}
            RunExec(C2, ExecAt, E)
            Dim Cols = If(ExecAt > K, X.Translate(K, ExecAt), "")
            Dim Total = 0
            For Each Dt In ExecOutput.Tables
                For Each R As DataRow In Dt.Rows
                    Dim Vals = R.ItemArray.Select(Function(V) TypeMap.ToStorage(V)).ToArray()
                    ' On the INSERT … EXEC path, rows are written one at a time without
                    ' WithTriggers, so no INSERT trigger runs, whereas SQL Server fires it.
                    ' LastIdentity and ScopeIdentity are also left unchanged here, so
                    ' SCOPE_IDENTITY and @@IDENTITY do not reflect these rows.
                    NonQuery("INSERT INTO " & Quote(Tb) & " " & Cols & " VALUES (" & String.Join(", ", Enumerable.Range(0, Vals.Length).Select(Function(Q) "@p" & Q)) & ")", Vals)
                    Total += 1
                Next
            Next
            AddAffected(C, Total)
            Return
        End If
        Dim Sql = "INSERT INTO " & X.Translate(K0, E)
        BuildCatalogs(X)
        Dim N As Integer
        Dim Ident As Object = Nothing
        WithTriggers(Tb, "I", Sub()
                                  RunSqlite(Sql, X.Used, False, N)
                                  If N > 0 Then
                                      Dim Def = LoadTable(Tb)
                                      If Def IsNot Nothing AndAlso Def.IdentityCol IsNot Nothing Then
                                          If Def.IdentityIsRowId Then
                                              Ident = Scalar("SELECT last_insert_rowid()", Nothing)
                                          Else
                                              Ident = Scalar("SELECT " & Quote(Def.IdentityCol.Name) & " FROM " & Quote(Def.Name) & " WHERE rowid = last_insert_rowid()", Nothing)
                                          End If
                                          LastIdentity = Ident
                                      End If
                                  End If
                              End Sub)
        If Ident IsNot Nothing Then ScopeIdentity = Ident
        AddAffected(C, N)
    End Sub

    Function SetList(C As RunContext, X As Translator, I As Integer, E As Integer, Qualifier As String) As List(Of KeyValuePair(Of String, String))
        Dim T = C.Toks
        Dim L As New List(Of KeyValuePair(Of String, String))
        For Each It In X.SplitCommas(I, E)
            Dim K = It(0)
            While K < It(1) AndAlso Not (T(K).Kind = TokKind.Op AndAlso {"=", "+=", "-=", "*=", "/=", "%="}.Contains(T(K).Text))
                K += 1
            End While
            If K >= It(1) Then Throw New SqlException("Incorrect syntax near 'SET'.", 102)
            Dim Col = T(K - 1).Text
            Dim Ex = X.Translate(K + 1, It(1))
            Dim Op = T(K).Text
            Dim Ref = If(Qualifier Is Nothing, Quote(Col), Quote(Qualifier) & "." & Quote(Col))
            If Op = "+=" Then
                Ex = "TSQL_PLUS(" & Ref & ", (" & Ex & "))"
            ElseIf Op <> "=" Then
                Ex = Ref & " " & Op.Substring(0, 1) & " (" & Ex & ")"
            End If
            L.Add(New KeyValuePair(Of String, String)(Col, Ex))
        Next
        Return L
    End Function

    Sub RunUpdate(C As RunContext, I As Integer, E As Integer)
        Dim T = C.Toks
        Dim K = I + 1
        Dim TopN As String = Nothing
        If K < E AndAlso T(K).Is_("TOP") Then
            Dim Tc = Tr(C).MatchParen(K + 1, E)
            TopN = Tr(C).Translate(K + 2, Tc)
            K = Tc + 1
        End If
        Dim Parts = ReadChain(C, K, E)
        Dim Target = Parts.Last()
        While K < E AndAlso Not T(K).Is_("SET")
            K += 1
        End While
        Dim SetAt = K
        Dim FromAt = FindTop(C, SetAt + 1, E, "FROM")
        Dim WhereAt = FindTop(C, SetAt + 1, E, "WHERE")
        Dim X = Tr(C)
        Dim Sql As String
        Dim UpdTable = Target
        If FromAt < 0 Then
            Dim ListEnd = If(WhereAt < 0, E, WhereAt)
            Dim Sets = SetList(C, X, SetAt + 1, ListEnd, Nothing)
            Dim Cond = If(WhereAt < 0, "", " " & X.Translate(WhereAt, E))
            If TopN IsNot Nothing Then Cond = " WHERE rowid IN (SELECT rowid FROM " & Quote(Target) & Cond & " LIMIT " & TopN & ")"
            ' UPDATE TOP without a FROM clause picks its rows by rowid with LIMIT. Both here and
            ' in SQL Server, which rows are updated is not defined by any ordering.
            Sql = "UPDATE " & Quote(Target) & " SET " & String.Join(", ", Sets.Select(Function(P) Quote(P.Key) & " = " & P.Value)) & Cond
        Else
            Dim Found As Boolean
            Dim Tb = ResolveAlias(C, FromAt + 1, E, Target, Found)
            UpdTable = Tb
            Dim Sets = SetList(C, X, SetAt + 1, FromAt, Target)
            Dim Inner As New StringBuilder("SELECT " & Quote(Target) & ".rowid AS __rid")
            For Q = 0 To Sets.Count - 1
                Inner.Append(", ").Append(Sets(Q).Value).Append(" AS __v").Append(Q)
            Next
            If Found Then
                Inner.Append(" ").Append(X.Translate(FromAt, E))
            Else
                Inner.Append(" FROM ").Append(Quote(Tb)).Append(", ").Append(X.Translate(FromAt + 1, E))
            End If
            If TopN IsNot Nothing Then Inner.Append(" LIMIT ").Append(TopN)
            ' The SET values are computed in a subquery keyed by rowid and then written through
            ' UPDATE … FROM. When a join matches one target row more than once, the row that is
            ' applied is not guaranteed, as in SQL Server.
            Sql = "UPDATE " & Quote(Tb) & " SET " & String.Join(", ", Sets.Select(Function(P, Q) Quote(P.Key) & " = __sub.__v" & Q)) &
                  " FROM (" & Inner.ToString() & ") AS __sub WHERE " & Quote(Tb) & ".rowid = __sub.__rid"
        End If
        BuildCatalogs(X)
        Dim N As Integer
        WithTriggers(UpdTable, "U", Sub() RunSqlite(Sql, X.Used, False, N))
        AddAffected(C, N)
    End Sub

    Sub RunDelete(C As RunContext, I As Integer, E As Integer)
        Dim T = C.Toks
        Dim K = I + 1
        Dim TopN As String = Nothing
        If K < E AndAlso T(K).Is_("TOP") Then
            Dim Tc = Tr(C).MatchParen(K + 1, E)
            TopN = Tr(C).Translate(K + 2, Tc)
            K = Tc + 1
        End If
        If K < E AndAlso T(K).Is_("FROM") Then K += 1
        Dim Parts = ReadChain(C, K, E)
        Dim Target = Parts.Last()
        Dim X = Tr(C)
        Dim FromAt = FindTop(C, K, E, "FROM")
        Dim Sql As String
        Dim DelTable = Target
        If FromAt < 0 Then
            Dim Rest = K
            If Rest < E AndAlso Not T(Rest).Is_("WHERE", "OUTPUT", "OPTION") Then
                If T(Rest).Is_("AS") Then Rest += 1
                Rest += 1
            End If
            Dim Alias1 = If(Rest > K, " AS " & Quote(T(Rest - 1).Text), "")
            If TopN IsNot Nothing Then
                ' DELETE TOP likewise chooses rows by rowid with LIMIT and no ordering. An OUTPUT
                ' or OPTION clause after the table is handed on to the translator rather than
                ' handled here as SQL Server handles it.
                Sql = "DELETE FROM " & Quote(Target) & " WHERE rowid IN (SELECT rowid FROM " & Quote(Target) & Alias1 & " " & X.Translate(Rest, E) & " LIMIT " & TopN & ")"
            Else
                Sql = "DELETE FROM " & Quote(Target) & Alias1 & " " & X.Translate(Rest, E)
            End If
        Else
            Dim Found As Boolean
            Dim Tb = ResolveAlias(C, FromAt + 1, E, Target, Found)
            DelTable = Tb
            ' With a FROM clause, the deleted rows are chosen by rowid from the joined query. A
            ' target that is not found in the FROM list is added as an extra cross-joined table,
            ' so every row matching the rest of the query is deleted.
            Sql = "DELETE FROM " & Quote(Tb) & " WHERE rowid IN (SELECT " & Quote(Target) & ".rowid " &
                  If(Found, X.Translate(FromAt, E), "FROM " & Quote(Tb) & ", " & X.Translate(FromAt + 1, E)) & If(TopN Is Nothing, "", " LIMIT " & TopN) & ")"
        End If
        BuildCatalogs(X)
        Dim N As Integer
        WithTriggers(DelTable, "D", Sub() RunSqlite(Sql, X.Used, False, N))
        AddAffected(C, N)
    End Sub
End Class
