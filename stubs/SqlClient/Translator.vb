' Stands in for SQL Server: translates T-SQL expressions and DML statements into SQLite's dialect.

Friend Enum OutKind
    Atom
    Str
    Num
    Keyword
    Op
    Open
    Close
    Comma
End Enum

Friend Structure OutTok
    Public Kind As OutKind
    Public Text As String
    Public Raw As String
    Sub New(K As OutKind, T As String)
        Kind = K
        Text = T
    End Sub
End Structure

Friend Class Translator
    Private ReadOnly T As List(Of Tok)
    Private ReadOnly S As Session
    Private ReadOnly Src As String
    Public ReadOnly Catalogs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Used As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    Public Subst As Dictionary(Of String, String)

    Function VarRef(Name As String) As String
        Dim Sv As String = Nothing
        If Subst IsNot Nothing AndAlso Subst.TryGetValue(Engine.ParamKey(Name), Sv) Then Return Sv
        Dim Sys = S.SystemVar(Name)
        If Sys IsNot Nothing Then Return Sys
        Dim V = S.FindVar(Name)
        If V Is Nothing Then Throw New SqlException("Must declare the scalar variable """ & Name & """.", 137)
        If V.TableName IsNot Nothing Then Return Quote(V.TableName)
        Used.Add(V.Name)
        Return Session.ParamName(V.Name.ToUpperInvariant())
    End Function

    Private Shared ReadOnly Keywords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "IN", "IS", "LIKE", "GLOB", "BETWEEN", "EXISTS", "WHEN", "THEN", "ELSE", "END", "AS",
        "ON", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER", "FULL", "CROSS", "GROUP", "BY", "ORDER", "HAVING", "UNION", "ALL", "EXCEPT", "INTERSECT",
        "DISTINCT", "INSERT", "INTO", "VALUES", "UPDATE", "SET", "DELETE", "LIMIT", "OFFSET", "ASC", "DESC", "ESCAPE", "COLLATE", "DEFAULT",
        "PRIMARY", "KEY", "REFERENCES", "WITH", "OVER", "PARTITION", "CASE", "RETURNING", "CREATE", "TABLE", "VIEW", "INDEX", "UNIQUE", "DROP",
        "IF", "TEMP", "ROWS", "RANGE", "PRECEDING", "FOLLOWING", "UNBOUNDED", "CURRENT", "ROW", "NATURAL", "USING", "REPLACE", "IGNORE", "CONFLICT", "DO", "NOTHING", "FILTER", "WITHIN"}

    Sub New(Text As String, Toks As List(Of Tok), Sess As Session)
        Src = Text
        T = Toks
        S = Sess
    End Sub

    Private Function At(I As Integer, J As Integer) As Tok
        If I < J AndAlso I < T.Count Then Return T(I)
        Return Nothing
    End Function

    ''' <summary>Index of the parenthesis that closes the one at I.</summary>
    Function MatchParen(I As Integer, J As Integer) As Integer
        Dim D = 0
        For K = I To J - 1
            If T(K).Kind = TokKind.Op Then
                If T(K).Text = "(" Then
                    D += 1
                ElseIf T(K).Text = ")" Then
                    D -= 1
                    If D = 0 Then Return K
                End If
            End If
        Next
        Throw New SqlException("Incorrect syntax near '('.", 102)
    End Function

    ''' <summary>Splits [I, J) at commas of depth 0.</summary>
    Function SplitCommas(I As Integer, J As Integer) As List(Of Integer())
        Dim R As New List(Of Integer())
        Dim D = 0, Start = I
        For K = I To J - 1
            Dim X = T(K)
            If X.Kind = TokKind.Op Then
                If X.Text = "(" Then
                    D += 1
                ElseIf X.Text = ")" Then
                    D -= 1
                ElseIf X.Text = "," AndAlso D = 0 Then
                    R.Add({Start, K})
                    Start = K + 1
                End If
            End If
        Next
        If J > Start OrElse R.Count > 0 Then R.Add({Start, J})
        Return R
    End Function

    Function Source(I As Integer, J As Integer) As String
        If J <= I Then Return ""
        Return Src.Substring(T(I).Pos, T(J - 1).EndPos - T(I).Pos)
    End Function

    ''' <summary>Translates the tokens [I, J) into SQLite SQL.</summary>
    Function Translate(I As Integer, J As Integer) As String
        Dim O As New List(Of OutTok)
        Emit(I, J, O)
        Return Render(O, 0, O.Count)
    End Function

    Private Class Frame
        Public Limit As String
        Public TopAt As Integer = -1
        Public XmlWrap As Boolean
        Public CompoundOpen As Boolean
    End Class

    Private Sub Emit(I As Integer, J As Integer, O As List(Of OutTok))
        Dim Frames As New Stack(Of Frame)
        Frames.Push(New Frame())
        Dim K = I
        Dim LastName As String = Nothing
        While K < J
            Dim X = T(K)
            Select Case X.Kind
                Case TokKind.Str
                    Dim Lt = If(O.Count > 0, O(O.Count - 1), New OutTok(OutKind.Keyword, ""))
                    Dim Col = ComparedColumn(O)
                    If Col IsNot Nothing AndAlso S.IsDateColumn(Col) Then
                        O.Add(New OutTok(OutKind.Str, QuoteStr(CStr(Functions.NormDate(X.Text, False)))) With {.Raw = X.Text})
                        K += 1
                        Continue While
                    End If
                    If Lt.Kind = OutKind.Atom OrElse Lt.Kind = OutKind.Str OrElse Lt.Kind = OutKind.Num OrElse Lt.Kind = OutKind.Close OrElse (Lt.Kind = OutKind.Keyword AndAlso Lt.Text.Equals("AS", StringComparison.OrdinalIgnoreCase)) Then
                        O.Add(New OutTok(OutKind.Keyword, Quote(X.Text)))
                    Else
                        O.Add(New OutTok(OutKind.Str, QuoteStr(X.Text) & " COLLATE TSQL_CI") With {.Raw = X.Text})
                    End If
                    K += 1
                Case TokKind.Num
                    O.Add(New OutTok(OutKind.Num, X.Text))
                    K += 1
                Case TokKind.Blob
                    O.Add(New OutTok(OutKind.Atom, "X'" & If(X.Text.Length Mod 2 = 1, "0", "") & X.Text & "'"))
                    K += 1
                Case TokKind.Var
                    O.Add(New OutTok(OutKind.Atom, VarRef(X.Text)))
                    K += 1
                Case TokKind.Op
                    Select Case X.Text
                        Case "("
                            O.Add(New OutTok(OutKind.Open, "("))
                            Frames.Push(New Frame())
                        Case ")"
                            If Frames.Count > 1 Then CloseFrame(Frames.Pop(), O)
                            O.Add(New OutTok(OutKind.Close, ")"))
                        Case ","
                            If Frames.Peek().CompoundOpen Then
                                O.Add(New OutTok(OutKind.Close, ")"))
                                Frames.Peek().CompoundOpen = False
                            End If
                            O.Add(New OutTok(OutKind.Comma, ","))
                        Case ";"
                        Case "."
                            ' In this stub an xml .value(...) or .query(...) call after a closing
                            ' parenthesis is dropped with all its arguments, so the expression
                            ' before it is used unchanged, whereas SQL Server evaluates the XQuery
                            ' and converts the result to the given type.
                            If O.Count > 0 AndAlso O(O.Count - 1).Kind = OutKind.Close AndAlso At(K + 2, J) IsNot Nothing AndAlso At(K + 1, J).Is_("VALUE", "QUERY") AndAlso At(K + 2, J).IsOp("(") Then
                                K = MatchParen(K + 2, J)
                            Else
                                O.Add(New OutTok(OutKind.Op, X.Text))
                            End If
                        Case "!<"
                            O.Add(New OutTok(OutKind.Op, ">="))
                        Case "!>"
                            O.Add(New OutTok(OutKind.Op, "<="))
                        Case "+=", "-=", "*=", "/=", "%="
                            O.Add(New OutTok(OutKind.Op, "="))
                            O.Add(New OutTok(OutKind.Atom, If(LastName, "NULL")))
                            O.Add(New OutTok(OutKind.Op, X.Text.Substring(0, 1)))
                            O.Add(New OutTok(OutKind.Open, "("))
                            Frames.Peek().CompoundOpen = True
                        Case Else
                            O.Add(New OutTok(OutKind.Op, X.Text))
                    End Select
                    K += 1
                Case Else
                    K = EmitName(K, J, O, Frames, LastName)
            End Select
        End While
        While Frames.Count > 0
            CloseFrame(Frames.Pop(), O)
        End While
    End Sub

    Private Shared ReadOnly Cmp As New HashSet(Of String) From {"=", "<", ">", "<=", ">=", "<>", "!="}

    ''' <summary>Column name that the next literal is compared with ("col =", "col BETWEEN", "col BETWEEN 'x' AND"), or Nothing.</summary>
    Private Function ComparedColumn(O As List(Of OutTok)) As String
        Dim N = O.Count
        If N >= 2 AndAlso O(N - 2).Kind = OutKind.Atom AndAlso ((O(N - 1).Kind = OutKind.Op AndAlso Cmp.Contains(O(N - 1).Text)) OrElse (O(N - 1).Kind = OutKind.Keyword AndAlso O(N - 1).Text.Equals("BETWEEN", StringComparison.OrdinalIgnoreCase))) Then Return ColName(O(N - 2).Text)
        If N >= 4 AndAlso O(N - 4).Kind = OutKind.Atom AndAlso O(N - 3).Kind = OutKind.Keyword AndAlso O(N - 3).Text.Equals("BETWEEN", StringComparison.OrdinalIgnoreCase) AndAlso O(N - 2).Kind = OutKind.Str AndAlso O(N - 1).Text.Equals("AND", StringComparison.OrdinalIgnoreCase) Then Return ColName(O(N - 4).Text)
        Return Nothing
    End Function

    Private Shared Function ColName(Atom As String) As String
        If Atom.EndsWith(")") Then Return Nothing
        Dim P = Atom.Split("."c).Last()
        Return P.Trim("["c, "]"c, """"c)
    End Function

    Private Sub CloseFrame(F As Frame, O As List(Of OutTok))
        If F.CompoundOpen Then O.Add(New OutTok(OutKind.Close, ")"))
        F.CompoundOpen = False
        If F.Limit IsNot Nothing Then
            O.Add(New OutTok(OutKind.Keyword, "LIMIT"))
            O.Add(New OutTok(OutKind.Atom, F.Limit))
            F.Limit = Nothing
        End If
        If F.XmlWrap Then O.Add(New OutTok(OutKind.Close, ")"))
        F.XmlWrap = False
    End Sub

    ''' <summary>Index in O of the last keyword W at the current parenthesis level, or -1.</summary>
    Private Shared Function LastAtLevel(O As List(Of OutTok), W As String) As Integer
        Dim D = 0
        For I = O.Count - 1 To 0 Step -1
            If O(I).Kind = OutKind.Close Then D += 1
            If O(I).Kind = OutKind.Open Then
                If D = 0 Then Return -1
                D -= 1
            End If
            If D = 0 AndAlso O(I).Kind = OutKind.Keyword AndAlso O(I).Text.Equals(W, StringComparison.OrdinalIgnoreCase) Then Return I
        Next
        Return -1
    End Function

    Private Function NextIsOpen(K As Integer, J As Integer) As Boolean
        Dim N = At(K, J)
        Return N IsNot Nothing AndAlso N.IsOp("(")
    End Function

    ''' <summary>Function call arguments [start, end) of the call whose "(" is at P.</summary>
    Private Function Args(P As Integer, J As Integer, ByRef Close As Integer) As List(Of Integer())
        Close = MatchParen(P, J)
        If Close = P + 1 Then Return New List(Of Integer())
        Return SplitCommas(P + 1, Close)
    End Function

    Private Function EmitName(K As Integer, J As Integer, O As List(Of OutTok), Frames As Stack(Of Frame), ByRef LastName As String) As Integer
        Dim X = T(K)
        Dim U = X.Up
        Dim Cl As Integer
        If X.Kind = TokKind.Word AndAlso Not (K + 1 < J AndAlso T(K + 1).IsOp(".")) Then
            Select Case U
                Case "TOP"
                    Dim N = K + 1
                    Dim Lim As String
                    If NextIsOpen(N, J) Then
                        Dim E = MatchParen(N, J)
                        Lim = "(" & Translate(N + 1, E) & ")"
                        N = E + 1
                    Else
                        Lim = T(N).Text
                        N += 1
                    End If
                    ' TOP n PERCENT is read here as n rows: the PERCENT word is skipped and n
                    ' becomes the LIMIT, whereas SQL Server returns that percentage of the rows.
                    If At(N, J) IsNot Nothing AndAlso At(N, J).Is_("PERCENT") Then N += 1
                    ' WITH TIES is skipped here, so rows that tie with the last row inside the
                    ' limit are not returned, unlike SQL Server, which adds them.
                    If At(N, J) IsNot Nothing AndAlso At(N, J).Is_("WITH") AndAlso At(N + 1, J) IsNot Nothing AndAlso At(N + 1, J).Is_("TIES") Then N += 2
                    Frames.Peek().Limit = Lim
                    Frames.Peek().TopAt = O.FindLastIndex(Function(Z) Z.Kind = OutKind.Keyword AndAlso Z.Text.Equals("SELECT", StringComparison.OrdinalIgnoreCase))
                    Return N
                Case "USER", "CURRENT_USER", "SESSION_USER"
                    If Not NextIsOpen(K + 1, J) Then
                        O.Add(New OutTok(OutKind.Atom, "USER_NAME()"))
                        Return K + 1
                    End If
                Case "SYSTEM_USER"
                    O.Add(New OutTok(OutKind.Atom, "SUSER_SNAME()"))
                    Return K + 1
                Case "CURRENT_TIMESTAMP"
                    O.Add(New OutTok(OutKind.Atom, "GETDATE()"))
                    Return K + 1
                Case "ISNULL", "LEFT", "RIGHT", "STRING_AGG", "SCOPE_IDENTITY", "DB_NAME", "CONVERT", "TRY_CONVERT", "CAST", "TRY_CAST", "DATEADD", "DATEDIFF", "DATEPART", "DATENAME", "UPPER", "LOWER", "FLOOR", "CEILING", "POWER", "SQRT", "LOG", "EXP", "PI", "SIGN"
                    If NextIsOpen(K + 1, J) Then
                        Dim A = Args(K + 1, J, Cl)
                        Dim Sb As New StringBuilder()
                        Select Case U
                            Case "ISNULL" : Sb.Append("IFNULL(").Append(ArgList(A)).Append(")")
                            Case "LEFT", "RIGHT", "UPPER", "LOWER", "FLOOR", "CEILING", "POWER", "SQRT", "LOG", "EXP", "PI", "SIGN" : Sb.Append("TSQL_").Append(U).Append("(").Append(ArgList(A)).Append(")")
                            Case "STRING_AGG" : Sb.Append("group_concat(").Append(ArgList(A)).Append(")")
                            Case "SCOPE_IDENTITY" : Sb.Append(If(S.ScopeIdentity Is Nothing OrElse TypeOf S.ScopeIdentity Is DBNull, "NULL", S.ScopeIdentity.ToString()))
                            Case "DB_NAME" : Sb.Append(QuoteStr(S.DatabaseName))
                            Case "CONVERT", "TRY_CONVERT"
                                Sb.Append("TSQL_CONVERT(").Append(QuoteStr(Source(A(0)(0), A(0)(1)))).Append(", ").Append(Translate(A(1)(0), A(1)(1)))
                                Sb.Append(", ").Append(If(A.Count > 2, Translate(A(2)(0), A(2)(1)), "NULL")).Append(", ").Append(If(U = "CONVERT", "0", "1")).Append(")")
                            Case "CAST", "TRY_CAST"
                                Dim AsAt = -1, D = 0
                                For Q = K + 2 To Cl - 1
                                    If T(Q).IsOp("(") Then D += 1
                                    If T(Q).IsOp(")") Then D -= 1
                                    If D = 0 AndAlso T(Q).Is_("AS") Then AsAt = Q
                                Next
                                If AsAt < 0 Then Throw New SqlException("Incorrect syntax near 'CAST'.", 102)
                                Sb.Append("TSQL_CONVERT(").Append(QuoteStr(Source(AsAt + 1, Cl))).Append(", ").Append(Translate(K + 2, AsAt)).Append(", NULL, ").Append(If(U = "CAST", "0", "1")).Append(")")
                            Case Else
                                Sb.Append("TSQL_").Append(U).Append("(").Append(QuoteStr(T(A(0)(0)).Text.ToLowerInvariant()))
                                For Each R In A.Skip(1)
                                    Sb.Append(", ").Append(Translate(R(0), R(1)))
                                Next
                                Sb.Append(")")
                        End Select
                        O.Add(New OutTok(OutKind.Atom, Sb.ToString()))
                        Return Cl + 1
                    End If
                Case "WITH"
                    ' A WITH (...) hint list that follows other output is skipped whole, so table
                    ' hints have no effect in this stub, whereas SQL Server applies them.
                    If NextIsOpen(K + 1, J) AndAlso O.Count > 0 Then
                        Return MatchParen(K + 1, J) + 1
                    End If
                Case "FOR"
                    ' Both FOR XML PATH and FOR XML RAW give the rows' values joined with no
                    ' separator and no markup in this stub, with any PATH argument and TYPE or
                    ' ELEMENTS skipped, whereas SQL Server builds XML elements for RAW and for a
                    ' named PATH row element.
                    If At(K + 2, J) IsNot Nothing AndAlso At(K + 1, J).Is_("XML") AndAlso At(K + 2, J).Is_("PATH", "RAW") Then
                        ' FOR XML PATH(''): the rows' text joined into one value
                        Dim N = K + 3
                        If NextIsOpen(N, J) Then N = MatchParen(N, J) + 1
                        While N + 1 < J AndAlso T(N).IsOp(",") AndAlso T(N + 1).Is_("TYPE", "ELEMENTS")
                            N += 2
                        End While
                        Dim Sel = LastAtLevel(O, "SELECT")
                        If Sel >= 0 Then
                            Dim Frm = -1, D = 0
                            For Q = Sel + 1 To O.Count - 1
                                If O(Q).Kind = OutKind.Open Then D += 1
                                If O(Q).Kind = OutKind.Close Then D -= 1
                                If D = 0 AndAlso O(Q).Kind = OutKind.Keyword AndAlso O(Q).Text.Equals("FROM", StringComparison.OrdinalIgnoreCase) Then
                                    Frm = Q
                                    Exit For
                                End If
                            Next
                            If Frm < 0 Then Frm = O.Count
                            If Frm >= 2 AndAlso O(Frm - 2).Kind = OutKind.Keyword AndAlso O(Frm - 2).Text.Equals("AS", StringComparison.OrdinalIgnoreCase) Then
                                O(Frm - 1) = New OutTok(OutKind.Atom, "[__x]")
                            Else
                                O.InsertRange(Frm, {New OutTok(OutKind.Keyword, "AS"), New OutTok(OutKind.Atom, "[__x]")})
                            End If
                            O.InsertRange(Sel, {New OutTok(OutKind.Keyword, "SELECT"), New OutTok(OutKind.Atom, "group_concat([__x], '')"), New OutTok(OutKind.Keyword, "FROM"), New OutTok(OutKind.Open, "(")})
                            If Frames.Peek().TopAt >= Sel Then Frames.Peek().TopAt += 4
                            Frames.Peek().XmlWrap = True
                        End If
                        Return N
                    End If
                ' A COLLATE clause is dropped with its collation name, so it has no effect here,
                ' whereas SQL Server uses that collation for the comparison or sort.
                Case "COLLATE"
                    Return K + 2
                ' OPTION (...) query hints are skipped whole in this stub, whereas SQL Server
                ' applies them to the query.
                Case "OPTION"
                    If NextIsOpen(K + 1, J) Then Return MatchParen(K + 1, J) + 1
                ' A bare NOLOCK word is dropped here with no effect on reads, whereas SQL Server
                ' reads without shared locks under it.
                Case "NOLOCK"
                    Return K + 1
            End Select
            If (U = "UNION" OrElse U = "EXCEPT" OrElse U = "INTERSECT") AndAlso Frames.Peek().Limit IsNot Nothing AndAlso Frames.Peek().TopAt >= 0 Then
                ' TOP of the first SELECT of a compound applies to that SELECT only
                Dim F = Frames.Peek()
                O.InsertRange(F.TopAt, {New OutTok(OutKind.Keyword, "SELECT"), New OutTok(OutKind.Op, "*"), New OutTok(OutKind.Keyword, "FROM"), New OutTok(OutKind.Open, "(")})
                O.Add(New OutTok(OutKind.Keyword, "LIMIT"))
                O.Add(New OutTok(OutKind.Atom, F.Limit))
                O.Add(New OutTok(OutKind.Close, ")"))
                F.Limit = Nothing
                F.TopAt = -1
            End If
            If Keywords.Contains(U) Then
                O.Add(New OutTok(OutKind.Keyword, X.Text))
                Return K + 1
            End If
        End If
        ' Name chain a.b.c
        Dim Parts As New List(Of Tok)
        Parts.Add(X)
        Dim N2 = K + 1
        While N2 < J AndAlso T(N2).IsOp(".")
            If N2 + 1 < J AndAlso (T(N2 + 1).IsName OrElse T(N2 + 1).IsOp("*")) Then
                Parts.Add(T(N2 + 1))
                N2 += 2
            ElseIf N2 + 1 < J AndAlso T(N2 + 1).IsOp(".") Then
                Parts.Add(New Tok With {.Kind = TokKind.QIdent, .Text = ""})
                N2 += 1
            Else
                Exit While
            End If
        End While
        Dim Names = Parts.Select(Function(P) P.Text).ToList()
        If NextIsOpen(N2, J) Then
            Dim Fn = Names.Last()
            If (Names.Count > 1 OrElse X.Kind = TokKind.QIdent) AndAlso S.IsFunction(Fn) Then
                Dim A = Args(N2, J, Cl)
                O.Add(New OutTok(OutKind.Atom, "TSQL_UDF(" & QuoteStr(Fn) & If(A.Count > 0, ", " & ArgList(A), "") & ")"))
                Return Cl + 1
            End If
            Dim Md = If(Names.Count > 1 OrElse X.Kind = TokKind.QIdent, S.GetModule(Fn), Nothing)
            If Md IsNot Nothing AndAlso Md.Kind = "IF" Then
                ' inline table-valued function: its SELECT with the arguments in place of the parameters
                Dim A = Args(N2, J, Cl)
                Dim Inner As New Translator(Md.Text, Md.Toks, S) With {.Subst = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)}
                For Q = 0 To Md.Params.Count - 1
                    Dim P = Md.Params(Q)
                    If Q < A.Count AndAlso Not (A(Q)(1) = A(Q)(0) + 1 AndAlso T(A(Q)(0)).Is_("DEFAULT")) Then
                        Inner.Subst(P.Name) = "(" & Translate(A(Q)(0), A(Q)(1)) & ")"
                    ElseIf P.DefStart >= 0 Then
                        Inner.Subst(P.Name) = "(" & Inner.Translate(P.DefStart, P.DefEnd) & ")"
                    Else
                        Throw New SqlException("An insufficient number of arguments were supplied for the procedure or function " & Fn & ".", 313)
                    End If
                Next
                Dim Bs = Md.BodyStart, Be = Md.BodyEnd
                If Bs < Be AndAlso Md.Toks(Bs).Is_("RETURN") Then Bs += 1
                Dim Body = Inner.Translate(Bs, Be).Trim()
                If Not Body.StartsWith("(") Then Body = "(" & Body & ")"
                Used.UnionWith(Inner.Used)
                Catalogs.UnionWith(Inner.Catalogs)
                O.Add(New OutTok(OutKind.Atom, Body))
                Return Cl + 1
            End If
            If Names.Count = 1 AndAlso X.Kind = TokKind.Word Then
                O.Add(New OutTok(OutKind.Atom, X.Text))
                Return N2
            End If
        End If
        Dim Cat = Catalog.Resolve(Names)
        If Cat IsNot Nothing Then
            Catalogs.Add(Cat)
            O.Add(New OutTok(OutKind.Atom, Quote(Catalog.TableName(Cat))))
            LastName = Nothing
            Return N2
        End If
        If S.PseudoTables.Count > 0 AndAlso (Parts.Count = 1 OrElse Parts.Count = 2) Then
            Dim Pt As String = Nothing
            If S.PseudoTables.Peek().TryGetValue(Parts(0).Text, Pt) AndAlso Not (Parts.Count = 1 AndAlso NextIsOpen(N2, J)) Then
                Parts(0) = New Tok With {.Kind = TokKind.QIdent, .Text = Pt}
            End If
        End If
        ' Drop server, database and schema parts; a server part naming another server of the stand-in reads its database, attached under an alias
        Dim Keep As New List(Of Tok)(Parts)
        Dim Linked = If(Parts.Count = 4, S.AttachLinked(Parts(0).Text, Parts(1).Text), Nothing)
        If Linked IsNot Nothing Then Keep = New List(Of Tok) From {New Tok With {.Kind = TokKind.QIdent, .Text = Linked}, Parts(3)}
        Dim Cut = -1
        For Q = 0 To Keep.Count - 2
            If Keep(Q).Text = "" OrElse Keep(Q).Text.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then Cut = Q
        Next
        If Cut < 0 AndAlso Keep.Count > 2 Then Cut = Keep.Count - 3
        If Cut >= 0 Then Keep.RemoveRange(0, Cut + 1)
        If O.Count >= 2 AndAlso O(O.Count - 2).Kind = OutKind.Str AndAlso O(O.Count - 2).Raw IsNot Nothing AndAlso O(O.Count - 1).Kind = OutKind.Op AndAlso Cmp.Contains(O(O.Count - 1).Text) AndAlso S.IsDateColumn(Keep.Last().Text) Then
            O(O.Count - 2) = New OutTok(OutKind.Str, QuoteStr(CStr(Functions.NormDate(O(O.Count - 2).Raw, False))))
        End If
        Dim Txt = String.Join(".", Keep.Select(Function(P) If(P.Kind = TokKind.QIdent OrElse P.Text.StartsWith("#") OrElse Keywords.Contains(P.Text), Quote(P.Text), P.Text)))
        O.Add(New OutTok(OutKind.Atom, Txt))
        LastName = Txt
        Return N2
    End Function

    Private Function ArgList(A As List(Of Integer())) As String
        Return String.Join(", ", A.Select(Function(R) Translate(R(0), R(1))))
    End Function

    ' ----- Rendering with "+" resolved (string concatenation or addition) -----

    Private Function IsOperand(Tk As OutTok) As Boolean
        Return Tk.Kind = OutKind.Atom OrElse Tk.Kind = OutKind.Str OrElse Tk.Kind = OutKind.Num
    End Function

    Private Shared ReadOnly BinOps As New HashSet(Of String) From {"+", "-", "*", "/", "%", "&", "|", "^", "||"}

    Function Render(O As List(Of OutTok), I As Integer, J As Integer) As String
        ' First fold groups, function calls and CASE..END into atoms.
        Dim Items As New List(Of OutTok)
        Dim K = I
        While K < J
            Dim X = O(K)
            If X.Kind = OutKind.Open Then
                Dim D = 0, E = K
                For E = K To J - 1
                    If O(E).Kind = OutKind.Open Then D += 1
                    If O(E).Kind = OutKind.Close Then D -= 1
                    If D = 0 Then Exit For
                Next
                If E >= J Then E = J - 1
                Dim Inner = "(" & Render(O, K + 1, E) & ")"
                If Items.Count > 0 AndAlso Items.Last().Kind = OutKind.Atom AndAlso Not Items.Last().Text.EndsWith(")") Then
                    Dim L = Items.Last()
                    Items(Items.Count - 1) = New OutTok(OutKind.Atom, L.Text & Inner)
                ElseIf Items.Count > 0 AndAlso Items.Last().Kind = OutKind.Keyword AndAlso (Items.Last().Text.Equals("REPLACE", StringComparison.OrdinalIgnoreCase) OrElse Items.Last().Text.Equals("LEFT", StringComparison.OrdinalIgnoreCase) OrElse Items.Last().Text.Equals("RIGHT", StringComparison.OrdinalIgnoreCase)) Then
                    Dim L = Items.Last()
                    Items(Items.Count - 1) = New OutTok(OutKind.Atom, L.Text & Inner)
                Else
                    Items.Add(New OutTok(OutKind.Atom, Inner))
                End If
                K = E + 1
            ElseIf X.Kind = OutKind.Keyword AndAlso X.Text.Equals("CASE", StringComparison.OrdinalIgnoreCase) Then
                Dim D = 0, E = K
                For E = K To J - 1
                    If O(E).Kind = OutKind.Keyword AndAlso O(E).Text.Equals("CASE", StringComparison.OrdinalIgnoreCase) Then D += 1
                    If O(E).Kind = OutKind.Keyword AndAlso O(E).Text.Equals("END", StringComparison.OrdinalIgnoreCase) Then D -= 1
                    If D = 0 Then Exit For
                Next
                If E >= J Then E = J - 1
                Items.Add(New OutTok(OutKind.Atom, "CASE " & Render(O, K + 1, E) & " END"))
                K = E + 1
            Else
                Items.Add(X)
                K += 1
            End If
        End While
        ' Then resolve arithmetic chains.
        Dim Sb As New StringBuilder()
        K = 0
        While K < Items.Count
            Dim Prev = If(K > 0, Items(K - 1), New OutTok(OutKind.Keyword, ""))
            Dim StartsOperand = IsOperand(Items(K)) OrElse (Items(K).Kind = OutKind.Op AndAlso (Items(K).Text = "-" OrElse Items(K).Text = "+" OrElse Items(K).Text = "~") AndAlso K + 1 < Items.Count AndAlso Not IsOperand(Prev))
            If Not StartsOperand Then
                Sb.Append(Items(K).Text).Append(" ")
                K += 1
                Continue While
            End If
            ' Collect a chain: operand (binop operand)*
            Dim Terms As New List(Of String)
            Dim Ops As New List(Of String)
            Dim Kinds As New List(Of OutKind)
            Dim Cur As New StringBuilder()
            Dim CurKind As OutKind = OutKind.Atom
            Dim Expect = True
            While K < Items.Count
                Dim X = Items(K)
                If Expect Then
                    If X.Kind = OutKind.Op AndAlso (X.Text = "-" OrElse X.Text = "+" OrElse X.Text = "~") Then
                        Cur.Append(X.Text)
                        CurKind = OutKind.Atom
                        K += 1
                        Continue While
                    End If
                    If Not IsOperand(X) Then Exit While
                    If Cur.Length = 0 Then CurKind = X.Kind Else CurKind = OutKind.Atom
                    Cur.Append(X.Text)
                    Expect = False
                    K += 1
                Else
                    If X.Kind = OutKind.Op AndAlso BinOps.Contains(X.Text) AndAlso K + 1 < Items.Count Then
                        If X.Text = "*" OrElse X.Text = "/" OrElse X.Text = "%" Then
                            Cur.Append(" ").Append(X.Text).Append(" ")
                            CurKind = OutKind.Atom
                        Else
                            Terms.Add(Cur.ToString()) : Kinds.Add(CurKind) : Ops.Add(X.Text)
                            Cur.Clear()
                        End If
                        Expect = True
                        K += 1
                    Else
                        Exit While
                    End If
                End If
            End While
            Terms.Add(Cur.ToString()) : Kinds.Add(CurKind)
            Dim Acc = Terms(0)
            Dim AccKind = Kinds(0)
            For Q = 0 To Ops.Count - 1
                If Q + 1 >= Terms.Count Then
                    Acc &= " " & Ops(Q)
                    Exit For
                End If
                Dim Rt = Terms(Q + 1), RtKind = Kinds(Q + 1)
                If Ops(Q) = "+" Then
                    If AccKind = OutKind.Str AndAlso RtKind = OutKind.Str Then
                        Acc = Acc & " || " & Rt
                        AccKind = OutKind.Str
                    ElseIf AccKind = OutKind.Num AndAlso RtKind = OutKind.Num Then
                        Acc = Acc & " + " & Rt
                    Else
                        Acc = "TSQL_PLUS(" & Acc & ", " & Rt & ")"
                        AccKind = If(AccKind = OutKind.Str OrElse RtKind = OutKind.Str, OutKind.Str, OutKind.Atom)
                        If AccKind = OutKind.Str Then AccKind = OutKind.Atom
                    End If
                Else
                    Acc = Acc & " " & Ops(Q) & " " & Rt
                    AccKind = OutKind.Atom
                End If
            Next
            Sb.Append(Acc).Append(" ")
        End While
        Return Sb.ToString().TrimEnd()
    End Function
End Class
