' Stands in for SQL Server: AFTER triggers (statement level, with the inserted and deleted tables) fired after INSERT, UPDATE and DELETE.

Friend Class TriggerRow
    Public Kind As String
    Public RowId As Object
    Public Old As Object()
End Class

Partial Friend Class Session
    Private ReadOnly PendingRows As New Dictionary(Of String, List(Of TriggerRow))(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly PseudoTables As New Stack(Of Dictionary(Of String, String))
    Private TriggerDepth As Integer

    Sub RecordTriggerRow(Table As String, Kind As String, RowId As Object, Old As Object())
        Dim L As List(Of TriggerRow) = Nothing
        If Not PendingRows.TryGetValue(Table, L) Then
            L = New List(Of TriggerRow)
            PendingRows(Table) = L
        End If
        L.Add(New TriggerRow With {.Kind = Kind, .RowId = RowId, .Old = Old})
    End Sub

    ''' <summary>The triggers kept for a table (AFTER/FOR ones).</summary>
    Function TableTriggers(Table As String) As List(Of ModuleInfo)
        Dim L As New List(Of ModuleInfo)
        ' Triggers fire in order of creation date, then name, whereas SQL Server leaves the order
        ' of several AFTER triggers undefined apart from the first and last ones set with
        ' sp_settriggerorder.
        For Each R As DataRow In Query("SELECT name FROM __modules WHERE type = 'TR' AND parent = @p0 ORDER BY createdate, name", Table).Rows
            Dim M = GetModule(CStr(R(0)))
            If M IsNot Nothing AndAlso Not M.InsteadOf Then L.Add(M)
        Next
        Return L
    End Function

    ''' <summary>SQLite row triggers that note the rows a statement changes, for the T-SQL triggers of the table.</summary>
    Sub EnsureTriggerCollectors(Table As String)
        Dim D = LoadTable(Table)
        If D Is Nothing Then Return
        For Each Sfx In {"I", "U", "D"}
            NonQuery("DROP TRIGGER IF EXISTS " & Quote("__collect_" & D.Name & "_" & Sfx))
        Next
        If TableTriggers(D.Name).Count = 0 Then Return
        Dim OldCols = String.Join("", D.Columns.Select(Function(C) ", OLD." & Quote(C.Name)))
        Dim Tb = QuoteStr(D.Name)
        NonQuery("CREATE TRIGGER " & Quote("__collect_" & D.Name & "_I") & " AFTER INSERT ON " & Quote(D.Name) & " FOR EACH ROW BEGIN SELECT TSQL_TRIGROW(" & Tb & ", 'I', NEW.rowid); END")
        NonQuery("CREATE TRIGGER " & Quote("__collect_" & D.Name & "_U") & " AFTER UPDATE ON " & Quote(D.Name) & " FOR EACH ROW BEGIN SELECT TSQL_TRIGROW(" & Tb & ", 'U', NEW.rowid" & OldCols & "); END")
        NonQuery("CREATE TRIGGER " & Quote("__collect_" & D.Name & "_D") & " AFTER DELETE ON " & Quote(D.Name) & " FOR EACH ROW BEGIN SELECT TSQL_TRIGROW(" & Tb & ", 'D', OLD.rowid" & OldCols & "); END")
    End Sub

    ''' <summary>Runs the DML statement Run, then the table's triggers for its kind (I, U or D); an error undoes both.</summary>
    Sub WithTriggers(Table As String, Kind As String, Run As Action)
        Dim Mods = TableTriggers(Table).Where(Function(M) M.Events.Contains(Kind)).ToList()
        If Mods.Count = 0 Then
            Run()
            PendingRows.Remove(Table)
            Return
        End If
        If TriggerDepth >= 32 Then Throw New SqlException("Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).", 217)
        Dim Sp = "__trg" & TriggerDepth
        NonQuery("SAVEPOINT " & Sp)
        Try
            PendingRows.Remove(Table)
            Run()
            Dim Rows As List(Of TriggerRow) = Nothing
            PendingRows.TryGetValue(Table, Rows)
            PendingRows.Remove(Table)
            Fire(Table, Kind, Mods, If(Rows, New List(Of TriggerRow)).Where(Function(R) R.Kind = Kind).ToList())
            NonQuery("RELEASE " & Sp)
        Catch
            NonQuery("ROLLBACK TO " & Sp)
            NonQuery("RELEASE " & Sp)
            Throw
        End Try
    End Sub

    Private Sub Fire(Table As String, Kind As String, Mods As List(Of ModuleInfo), Rows As List(Of TriggerRow))
        Dim D = LoadTable(Table)
        Dim Ins = "__inserted_" & TriggerDepth, Del = "__deleted_" & TriggerDepth
        Dim Cols = String.Join(", ", D.Columns.Select(Function(C) Quote(C.Name)))
        ' first row per row id (the later updates come from the stand-in's own identity and date triggers)
        Dim Seen As New HashSet(Of String)
        Rows = Rows.Where(Function(R) Seen.Add(Convert.ToString(R.RowId))).ToList()
        NonQuery("DROP TABLE IF EXISTS temp." & Quote(Ins))
        NonQuery("DROP TABLE IF EXISTS temp." & Quote(Del))
        NonQuery("CREATE TEMP TABLE " & Quote(Ins) & " AS SELECT " & Cols & " FROM " & Quote(D.Name) & " WHERE 0")
        NonQuery("CREATE TEMP TABLE " & Quote(Del) & " AS SELECT " & Cols & " FROM " & Quote(D.Name) & " WHERE 0")
        If Kind <> "D" Then
            For Each R In Rows
                NonQuery("INSERT INTO temp." & Quote(Ins) & " SELECT " & Cols & " FROM " & Quote(D.Name) & " WHERE rowid = @p0", R.RowId)
            Next
        End If
        If Kind <> "I" Then
            Dim Ps = String.Join(", ", Enumerable.Range(0, D.Columns.Count).Select(Function(Q) "@p" & Q))
            For Each R In Rows
                NonQuery("INSERT INTO temp." & Quote(Del) & " VALUES (" & Ps & ")", R.Old.Take(D.Columns.Count).ToArray())
            Next
        End If
        Dim Map As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"inserted", Ins}, {"deleted", Del}}
        PseudoTables.Push(Map)
        TriggerDepth += 1
        Dim SavedScope = CurrentScope
        Dim SavedCount = RowCount
        Dim SavedNoCount = NoCount
        Try
            For Each M In Mods
                CurrentScope = New Scope()
                Dim C As New RunContext With {.Text = M.Text, .Toks = M.Toks, .Result = New ExecResult()}
                Try
                    RunBlock(C, M.BodyStart, M.BodyEnd)
                Finally
                    EndScope(CurrentScope)
                End Try
            Next
        Finally
            CurrentScope = SavedScope
            RowCount = SavedCount
            NoCount = SavedNoCount
            TriggerDepth -= 1
            PseudoTables.Pop()
            NonQuery("DROP TABLE IF EXISTS temp." & Quote(Ins))
            NonQuery("DROP TABLE IF EXISTS temp." & Quote(Del))
        End Try
    End Sub
End Class
