' Stands in for SQL Server: stored procedures and scalar functions kept in the database and run by EXEC / dbo.f(…).

Friend Class ParamDef
    Public Name As String
    Public TypeDecl As String
    Public DefStart As Integer = -1
    Public DefEnd As Integer = -1
    Public IsOutput As Boolean
End Class

Friend Class ModuleInfo
    Public Name As String
    Public Kind As String
    Public Text As String
    Public Toks As List(Of Tok)
    Public Params As New List(Of ParamDef)
    Public ReturnsType As String
    Public BodyStart As Integer
    Public BodyEnd As Integer
    Public Parent As String
    Public Events As String = ""
    Public InsteadOf As Boolean

    Shared Function Parse(Def As String, S As Session) As ModuleInfo
        Dim M As New ModuleInfo With {.Text = Def, .Toks = Lexer.Lex(Def)}
        Dim T = M.Toks
        Dim N = T.Count
        Dim Tr As New Translator(Def, T, S)
        Dim K = 1
        If K + 1 < N AndAlso T(K).Is_("OR") AndAlso T(K + 1).Is_("ALTER") Then K += 2
        Dim Obj = T(K).Up
        K += 1
        M.Name = T(K).Text
        K += 1
        While K + 1 < N AndAlso T(K).IsOp(".")
            M.Name = T(K + 1).Text
            K += 2
        End While
        Select Case Obj
            Case "TRIGGER"
                M.Kind = "TR"
                If T(K).Is_("ON") Then
                    K += 1
                    M.Parent = T(K).Text
                    K += 1
                    While K + 1 < N AndAlso T(K).IsOp(".")
                        M.Parent = T(K + 1).Text
                        K += 2
                    End While
                End If
                Dim AsAt = K
                While AsAt < N AndAlso Not T(AsAt).Is_("AS")
                    If T(AsAt).Is_("INSTEAD") Then M.InsteadOf = True
                    If T(AsAt).Is_("INSERT") Then M.Events &= "I"
                    If T(AsAt).Is_("UPDATE") Then M.Events &= "U"
                    If T(AsAt).Is_("DELETE") Then M.Events &= "D"
                    AsAt += 1
                End While
                M.BodyStart = AsAt + 1
                M.BodyEnd = N
                Return M
            Case "VIEW"
                M.Kind = "V"
                Return M
        End Select
        ' Parameters
        Dim PEnd As Integer
        Dim PStart = K
        If K < N AndAlso T(K).IsOp("(") Then
            PEnd = Tr.MatchParen(K, N)
            PStart = K + 1
            K = PEnd + 1
        Else
            PEnd = K
            Dim D = 0
            While PEnd < N
                If T(PEnd).IsOp("(") Then D += 1
                If T(PEnd).IsOp(")") Then D -= 1
                If D = 0 AndAlso T(PEnd).Is_("AS", "WITH", "FOR", "RETURNS") Then Exit While
                PEnd += 1
            End While
            K = PEnd
        End If
        If PEnd > PStart Then
            For Each R In Tr.SplitCommas(PStart, PEnd)
                Dim A = R(0)
                If A >= R(1) OrElse T(A).Kind <> TokKind.Var Then Continue For
                Dim P As New ParamDef With {.Name = Engine.ParamKey(T(A).Text)}
                A += 1
                If A < R(1) AndAlso T(A).Is_("AS") Then A += 1
                Dim Ts = A
                While A < R(1) AndAlso Not T(A).IsOp("=") AndAlso Not T(A).Is_("OUTPUT", "OUT", "READONLY")
                    A += 1
                End While
                P.TypeDecl = Tr.Source(Ts, A)
                If A < R(1) AndAlso T(A).IsOp("=") Then
                    P.DefStart = A + 1
                    A += 1
                    While A < R(1) AndAlso Not T(A).Is_("OUTPUT", "OUT", "READONLY")
                        A += 1
                    End While
                    P.DefEnd = A
                End If
                If A < R(1) AndAlso T(A).Is_("OUTPUT", "OUT") Then P.IsOutput = True
                M.Params.Add(P)
            Next
        End If
        If Obj = "FUNCTION" Then
            M.Kind = "FN"
            If K < N AndAlso T(K).Is_("RETURNS") Then
                Dim Rs = K + 1
                Dim D = 0
                While K < N
                    If T(K).IsOp("(") Then D += 1
                    If T(K).IsOp(")") Then D -= 1
                    If D = 0 AndAlso T(K).Is_("AS", "WITH") AndAlso K > Rs Then Exit While
                    K += 1
                End While
                M.ReturnsType = Tr.Source(Rs, K)
                If T(Rs).Is_("TABLE") Then M.Kind = "IF"
                If T(Rs).Kind = TokKind.Var Then M.Kind = "TF"
            End If
        Else
            M.Kind = "P"
        End If
        While K < N AndAlso Not T(K).Is_("AS")
            K += 1
        End While
        K += 1
        M.BodyStart = K
        M.BodyEnd = N
        If M.Kind = "FN" AndAlso K < N AndAlso T(K).Is_("BEGIN") Then
            Dim C As New RunContext With {.Text = Def, .Toks = T}
            M.BodyStart = K + 1
            M.BodyEnd = S.BlockEnd(C, K, N)
        End If
        Return M
    End Function
End Class

Partial Friend Class Session
    Friend ReadOnly ModuleCache As New Dictionary(Of String, ModuleInfo)(StringComparer.OrdinalIgnoreCase)

    Function GetModuleRow(Name As String) As DataRow
        Dim Dt = Query("SELECT name, type, definition, parent, createdate, modifydate FROM __modules WHERE name = @p0", Name)
        If Dt.Rows.Count = 0 Then Return Nothing
        Return Dt.Rows(0)
    End Function

    Function GetModule(Name As String) As ModuleInfo
        Dim M As ModuleInfo = Nothing
        If ModuleCache.TryGetValue(Name, M) Then Return M
        Dim R = GetModuleRow(Name)
        If R Is Nothing Then Return Nothing
        M = ModuleInfo.Parse(CStr(R(2)), Me)
        ModuleCache(Name) = M
        Return M
    End Function

    Function IsFunction(Name As String) As Boolean
        Dim M = GetModule(Name)
        Return M IsNot Nothing AndAlso M.Kind = "FN"
    End Function

    ''' <summary>Binds arguments to a module's parameters in a new scope (defaults evaluated in the module's text).</summary>
    Private Function BindParams(M As ModuleInfo, Positional As List(Of Object), Named As Dictionary(Of String, Object)) As Scope
        Dim Sc As New Scope()
        Dim MC As New RunContext With {.Text = M.Text, .Toks = M.Toks, .Result = New ExecResult()}
        ' Only declared parameters are visited, so extra positional arguments and named arguments
        ' that match no parameter are dropped silently, whereas SQL Server rejects a call with too
        ' many arguments or with a name that is not one of the parameters.
        For Q = 0 To M.Params.Count - 1
            Dim P = M.Params(Q)
            Dim V As New VarSlot With {.Name = P.Name, .TypeDecl = P.TypeDecl}
            Dim Val As Object = Nothing
            Dim Given = False
            If Named IsNot Nothing AndAlso Named.ContainsKey(P.Name) Then
                Val = Named(P.Name)
                Given = True
            ElseIf Q < Positional.Count Then
                Val = Positional(Q)
                Given = True
            End If
            If Given AndAlso Val Is DefaultMarker Then Given = False
            If Not Given Then
                If P.DefStart < 0 Then
                    ' An OUTPUT parameter with no default that the caller leaves out starts as
                    ' NULL here, while SQL Server raises the not-supplied error for it just as for
                    ' any other parameter without a default.
                    If P.IsOutput Then
                        Val = DBNull.Value
                    Else
                        Throw New SqlException("Procedure or function '" & M.Name & "' expects parameter '@" & P.Name & "', which was not supplied.", 201)
                    End If
                Else
                    Dim Saved = CurrentScope
                    CurrentScope = New Scope()
                    Try
                        Val = Eval(MC, P.DefStart, P.DefEnd)
                    Finally
                        CurrentScope = Saved
                    End Try
                End If
            End If
            Sc.Vars(P.Name) = V
            Assign(V, Val)
        Next
        Return Sc
    End Function

    Public Shared ReadOnly DefaultMarker As New Object()

    ''' <summary>Runs a scalar function with argument values (called from SQLite while a statement runs).</summary>
    Function CallFunction(Name As String, Args As Object()) As Object
        Dim M = GetModule(Name)
        If M Is Nothing OrElse M.Kind <> "FN" Then Throw New SqlException("Cannot find either column ""dbo"" or the user-defined function or aggregate ""dbo." & Name & """, or the name is ambiguous.", 4121)
        ' Arguments missing at the end are filled from the parameters' defaults, unlike SQL
        ' Server, where a scalar function call must pass every argument and uses the DEFAULT
        ' keyword to take a default.
        Dim Sc = BindParams(M, Args.ToList(), Nothing)
        Dim Saved = CurrentScope
        Dim SavedNoCount = NoCount
        CurrentScope = Sc
        Try
            Dim C As New RunContext With {.Text = M.Text, .Toks = M.Toks, .Result = New ExecResult()}
            RunBlock(C, M.BodyStart, M.BodyEnd)
            Dim V = C.ReturnValue
            If M.ReturnsType IsNot Nothing AndAlso Not TypeOf V Is DBNull Then
                Dim Cv = TypeMap.FromStorage(V, TypeMap.NetType(M.ReturnsType))
                If Cv IsNot Nothing Then V = Cv
            End If
            Return TypeMap.ToStorage(V)
        Finally
            EndScope(Sc)
            CurrentScope = Saved
            NoCount = SavedNoCount
        End Try
    End Function

    Sub RunExec(C As RunContext, I As Integer, E As Integer)
        Dim T = C.Toks
        Dim K = I + 1
        Dim RetVar As VarSlot = Nothing
        If K + 1 < E AndAlso T(K).Kind = TokKind.Var AndAlso T(K + 1).IsOp("=") Then
            RetVar = FindVar(T(K).Text)
            If RetVar Is Nothing Then Throw New SqlException("Must declare the scalar variable """ & T(K).Text & """.", 137)
            K += 2
        End If
        If K < E AndAlso T(K).IsOp("(") Then
            ' EXEC ('dynamic sql')
            Dim Close = Tr(C).MatchParen(K, E)
            RunDynamic(C, Convert.ToString(Eval(C, K + 1, Close)), New Scope())
            Return
        End If
        If K < E AndAlso T(K).Kind = TokKind.Var Then
            ' EXEC @procname
            Dim V = FindVar(T(K).Text)
            If V Is Nothing Then Throw New SqlException("Must declare the scalar variable """ & T(K).Text & """.", 137)
            Throw New SqlException("EXEC @variable is not supported by the SQL Server stand-in.", 102)
        End If
        Dim Name = ReadChain(C, K, E).Last()
        ' Arguments
        Dim Positional As New List(Of Object)
        Dim Named As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim Outputs As New Dictionary(Of String, VarSlot)(StringComparer.OrdinalIgnoreCase)
        Dim ArgTexts As New List(Of Integer())
        If K < E Then
            For Each R In Tr(C).SplitCommas(K, E)
                Dim A = R(0), B = R(1)
                If A >= B Then Continue For
                Dim PName As String = Nothing
                If B - A >= 3 AndAlso T(A).Kind = TokKind.Var AndAlso T(A + 1).IsOp("=") Then
                    PName = Engine.ParamKey(T(A).Text)
                    A += 2
                End If
                Dim IsOut = False
                If B - 1 > A AndAlso T(B - 1).Is_("OUTPUT", "OUT") Then
                    IsOut = True
                    B -= 1
                End If
                Dim Val As Object
                If B = A + 1 AndAlso T(A).Is_("DEFAULT") Then
                    Val = DefaultMarker
                ElseIf B = A + 1 AndAlso T(A).Kind = TokKind.Word AndAlso Not T(A).Is_("NULL") Then
                    Val = T(A).Text
                ElseIf B = A + 1 AndAlso T(A).Kind = TokKind.QIdent Then
                    Val = T(A).Text
                Else
                    Val = Eval(C, A, B)
                End If
                If IsOut AndAlso T(A).Kind = TokKind.Var Then
                    Dim OutV = FindVar(T(A).Text)
                    If OutV IsNot Nothing Then Outputs(If(PName, "#" & Positional.Count)) = OutV
                End If
                If PName Is Nothing Then
                    Positional.Add(Val)
                Else
                    Named(PName) = Val
                End If
            Next
        End If
        Select Case Name.ToLowerInvariant()
            Case "sp_executesql"
                Dim Sc As New Scope()
                For Each P In Named
                    Sc.Vars(P.Key) = New VarSlot With {.Name = P.Key, .Value = If(P.Value Is DefaultMarker, DBNull.Value, P.Value)}
                Next
                If Positional.Count > 1 Then
                    ' positional values after the definition string follow the declared order
                    Dim Defs = Convert.ToString(Positional(1)).Split(","c)
                    For Q = 2 To Positional.Count - 1
                        If Q - 2 < Defs.Length Then
                            Dim Nm = Engine.ParamKey(Defs(Q - 2).Trim().Split(" "c)(0))
                            Sc.Vars(Nm) = New VarSlot With {.Name = Nm, .Value = Positional(Q)}
                        End If
                    Next
                End If
                ' OUTPUT arguments gathered above are never copied back for sp_executesql, since
                ' this branch returns before the copy-back step, whereas SQL Server writes them
                ' back to the caller's variables.
                RunDynamic(C, Convert.ToString(Positional(0)), Sc)
                Return
            Case "sp_rename"
                Dim Obj = Convert.ToString(Positional(0)), NewName = Convert.ToString(Positional(1))
                Dim Kind = If(Positional.Count > 2, Convert.ToString(Positional(2)).ToUpperInvariant(), "OBJECT")
                ' Any type other than COLUMN, INDEX included, is carried out as a table rename,
                ' whereas SQL Server renames the index or other object that the type names.
                If Kind = "COLUMN" Then
                    Dim P = Obj.Split("."c)
                    NonQuery("ALTER TABLE " & Quote(P(P.Length - 2).Trim("["c, "]"c)) & " RENAME COLUMN " & Quote(P.Last().Trim("["c, "]"c)) & " TO " & Quote(NewName))
                Else
                    NonQuery("ALTER TABLE " & Quote(Obj.Split("."c).Last().Trim("["c, "]"c)) & " RENAME TO " & Quote(NewName))
                End If
                TableCache.Clear()
                Return
            Case "sp_addrolemember", "sp_droprolemember"
                Dim AlterRole = "ALTER ROLE [" & Convert.ToString(Positional(0)).Replace("]", "]]") & "] " & If(Name.ToLowerInvariant() = "sp_addrolemember", "ADD", "DROP") & " MEMBER [" & Convert.ToString(Positional(1)).Replace("]", "]]") & "]"
                RunDynamic(C, AlterRole, New Scope())
                Return
            Case "sp_helptext"
                Dim Row = GetModuleRow(Convert.ToString(Positional(0)).Split("."c).Last())
                If Row Is Nothing Then Throw New SqlException("The object '" & Convert.ToString(Positional(0)) & "' does not exist in database '" & DatabaseName & "' or is invalid for this operation.", 15009)
                Dim Dt As New DataTable()
                Dt.Columns.Add("Text", GetType(String))
                For Each Ln In CStr(Row(2)).Replace(vbCrLf, vbLf).Split(ChrW(10))
                    Dt.Rows.Add(Ln & vbCrLf)
                Next
                C.Result.Tables.Add(Dt)
                Return
        End Select
        Dim M = GetModule(Name)
        If M Is Nothing OrElse M.Kind <> "P" Then Throw New SqlException("Could not find stored procedure '" & Name & "'.", 2812)
        Dim Scope1 = BindParams(M, Positional, Named)
        Dim Saved = CurrentScope
        Dim SavedNoCount = NoCount
        CurrentScope = Scope1
        Dim PC As New RunContext With {.Text = M.Text, .Toks = M.Toks, .Result = C.Result, .KeyInfo = C.KeyInfo}
        Try
            RunBlock(PC, M.BodyStart, M.BodyEnd)
        Finally
            EndScope(Scope1)
            CurrentScope = Saved
            NoCount = SavedNoCount
        End Try
        For Each O In Outputs
            Dim P As ParamDef = Nothing
            If O.Key.StartsWith("#") Then
                Dim Ix = CInt(O.Key.Substring(1))
                If Ix < M.Params.Count Then P = M.Params(Ix)
            Else
                P = M.Params.FirstOrDefault(Function(X) X.Name.Equals(O.Key, StringComparison.OrdinalIgnoreCase))
            End If
            ' An argument marked OUTPUT for a parameter that is not declared OUTPUT is skipped
            ' with no error, where SQL Server raises an error for such a call.
            If P IsNot Nothing AndAlso P.IsOutput Then Assign(O.Value, Scope1.Vars(P.Name).Value)
        Next
        If RetVar IsNot Nothing Then Assign(RetVar, If(TypeOf PC.ReturnValue Is DBNull, 0, PC.ReturnValue))
    End Sub

    Sub RunDynamic(C As RunContext, Sql As String, Sc As Scope)
        Dim Saved = CurrentScope
        Dim SavedNoCount = NoCount
        CurrentScope = Sc
        Try
            Dim D As New RunContext With {.Text = Sql, .Toks = Lexer.Lex(Sql), .Result = C.Result, .KeyInfo = C.KeyInfo}
            RunBlock(D, 0, D.Toks.Count)
        Finally
            EndScope(Sc)
            CurrentScope = Saved
            NoCount = SavedNoCount
        End Try
    End Sub
End Class
