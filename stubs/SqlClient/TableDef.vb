' Stands in for SQL Server: model of a table (T-SQL columns, identity, defaults, keys) and its SQLite form.

Friend Class ColDef
    Public Name As String
    Public TypeDecl As String = "INT"
    Public NotNull As Boolean
    Public Identity As Boolean
    Public Seed As Long = 1
    Public Incr As Long = 1
    Public DefName As String
    Public DefExpr As String

    Public ReadOnly Property IsRowId As Boolean
        Get
            Return Identity AndAlso Incr = 1 AndAlso (TypeMap.BaseName(TypeDecl) = "int" OrElse TypeMap.BaseName(TypeDecl) = "integer")
        End Get
    End Property
End Class

Friend Class ConDef
    Public Kind As String
    Public Name As String
    Public Cols As New List(Of String)
    Public Expr As String
    Public RefTable As String
    Public RefCols As New List(Of String)
    Public OnDelete As String
    Public OnUpdate As String
End Class

Friend Class TableDef
    Public Name As String
    Public Columns As New List(Of ColDef)
    Public Constraints As New List(Of ConDef)

    Function Col(N As String) As ColDef
        Return Columns.FirstOrDefault(Function(C) C.Name.Equals(N, StringComparison.OrdinalIgnoreCase))
    End Function

    ReadOnly Property Pk As ConDef
        Get
            Return Constraints.FirstOrDefault(Function(C) C.Kind = "PK")
        End Get
    End Property

    Private Shared ReadOnly ColStops As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "IDENTITY", "NOT", "NULL", "CONSTRAINT", "DEFAULT", "PRIMARY", "UNIQUE", "REFERENCES", "CHECK", "COLLATE", "ROWGUIDCOL", "AUTOINCREMENT", "FOREIGN", "SPARSE", "FILESTREAM", "AS", "WITH"}

    ''' <summary>Parses the column and constraint list between the parentheses [I, J) of a CREATE TABLE.</summary>
    Shared Function Parse(Name As String, Text As String, T As List(Of Tok), I As Integer, J As Integer, S As Session) As TableDef
        Dim D As New TableDef With {.Name = Name}
        Dim Tr As New Translator(Text, T, S)
        For Each R In Tr.SplitCommas(I, J)
            D.ParseElement(Text, T, R(0), R(1), Tr)
        Next
        Return D
    End Function

    Private Shared Function NameList(T As List(Of Tok), ByRef K As Integer, J As Integer, Tr As Translator) As List(Of String)
        Dim L As New List(Of String)
        If K >= J OrElse Not T(K).IsOp("(") Then Return L
        Dim E = Tr.MatchParen(K, J)
        For Q = K + 1 To E - 1
            If T(Q).IsName AndAlso Not T(Q).Is_("ASC", "DESC") Then L.Add(T(Q).Text)
        Next
        K = E + 1
        Return L
    End Function

    Private Shared Function SkipOptions(T As List(Of Tok), K As Integer, J As Integer, Tr As Translator) As Integer
        While K < J
            If T(K).Is_("CLUSTERED", "NONCLUSTERED", "ASC", "DESC", "ROWGUIDCOL", "FOR", "REPLICATION") OrElse (T(K).Is_("NOT") AndAlso K + 1 < J AndAlso T(K + 1).Is_("FOR")) Then
                K += 1
            ElseIf T(K).Is_("WITH") AndAlso K + 1 < J AndAlso T(K + 1).IsOp("(") Then
                K = Tr.MatchParen(K + 1, J) + 1
            ElseIf T(K).Is_("WITH") AndAlso K + 1 < J AndAlso T(K + 1).Is_("FILLFACTOR") Then
                K += 4
            ElseIf T(K).Is_("ON") AndAlso K + 1 < J AndAlso Not T(K + 1).Is_("DELETE", "UPDATE") Then
                K += 2
                If K < J AndAlso T(K).IsOp("(") Then K = Tr.MatchParen(K, J) + 1
            Else
                Exit While
            End If
        End While
        Return K
    End Function

    Private Function ParseRefs(T As List(Of Tok), K As Integer, J As Integer, C As ConDef, Tr As Translator) As Integer
        ' REFERENCES [dbo.]T [(cols)] [ON DELETE x] [ON UPDATE x]
        K += 1
        C.RefTable = T(K).Text
        K += 1
        ' Only the last part of a dotted name is kept, so dbo.T and sales.T both reference T,
        ' whereas SQL Server resolves the schema.
        While K + 1 < J AndAlso T(K).IsOp(".")
            C.RefTable = T(K + 1).Text
            K += 2
        End While
        C.RefCols = NameList(T, K, J, Tr)
        While K + 1 < J AndAlso T(K).Is_("ON") AndAlso T(K + 1).Is_("DELETE", "UPDATE")
            Dim What = T(K + 1).Up
            K += 2
            Dim Act As String
            If T(K).Is_("NO") Then
                Act = "NO ACTION" : K += 2
            ElseIf T(K).Is_("SET") Then
                Act = "SET " & T(K + 1).Up : K += 2
            Else
                Act = T(K).Up : K += 1
            End If
            If What = "DELETE" Then C.OnDelete = Act Else C.OnUpdate = Act
        End While
        If K < J AndAlso T(K).Is_("NOT") Then K += 3
        Return K
    End Function

    Private Sub ParseElement(Text As String, T As List(Of Tok), I As Integer, J As Integer, Tr As Translator)
        If I >= J Then Return
        Dim K = I
        Dim CName As String = Nothing
        If T(K).Is_("CONSTRAINT") Then
            CName = T(K + 1).Text
            K += 2
        End If
        Dim Nx = If(K + 1 < J, T(K + 1), Nothing)
        Dim IsCon = CName IsNot Nothing OrElse (Nx IsNot Nothing AndAlso ((T(K).Is_("PRIMARY", "FOREIGN") AndAlso Nx.Is_("KEY")) OrElse (T(K).Is_("UNIQUE", "CHECK") AndAlso (Nx.IsOp("(") OrElse Nx.Is_("CLUSTERED", "NONCLUSTERED", "NOT")))))
        If IsCon Then
            Dim C As New ConDef With {.Name = CName}
            Select Case T(K).Up
                Case "PRIMARY"
                    C.Kind = "PK"
                    K = SkipOptions(T, K + 2, J, Tr)
                    C.Cols = NameList(T, K, J, Tr)
                Case "UNIQUE"
                    C.Kind = "UQ"
                    K = SkipOptions(T, K + 1, J, Tr)
                    C.Cols = NameList(T, K, J, Tr)
                Case "FOREIGN"
                    C.Kind = "F"
                    K += 2
                    C.Cols = NameList(T, K, J, Tr)
                    K = ParseRefs(T, K, J, C, Tr)
                Case "CHECK"
                    C.Kind = "C"
                    K += 1
                    If K < J AndAlso T(K).Is_("NOT") Then K += 3
                    Dim E = Tr.MatchParen(K, J)
                    C.Expr = Tr.Translate(K + 1, E)
            End Select
            Constraints.Add(C)
            Return
        End If
        Dim Cd As New ColDef With {.Name = T(K).Text}
        K += 1
        Dim TypeStart = K
        Dim TypeWords As New List(Of String)
        While K < J AndAlso T(K).Kind = TokKind.Word AndAlso Not ColStops.Contains(T(K).Text)
            TypeWords.Add(T(K).Text.ToUpperInvariant())
            K += 1
        End While
        If TypeWords.Count = 0 AndAlso K < J AndAlso T(K).Kind = TokKind.QIdent Then
            TypeWords.Add(T(K).Text.ToUpperInvariant())
            K += 1
        End If
        Dim TypeName = String.Join(" ", TypeWords)
        ' A column with no type words, such as the computed column "Total AS (Qty * Price)", gets
        ' SQL_VARIANT here, and its expression is passed over token by token and not kept, so no
        ' value is computed as SQL Server would.
        If TypeName = "" Then TypeName = "SQL_VARIANT"
        If K < J AndAlso T(K).IsOp("(") Then
            Dim E = Tr.MatchParen(K, J)
            Dim A As New StringBuilder()
            For Q = K + 1 To E - 1
                A.Append(T(Q).Text)
            Next
            Dim Arg = A.ToString().ToUpperInvariant()
            If Arg = "-1" Then Arg = "MAX"
            TypeName &= "(" & Arg & ")"
            K = E + 1
        End If
        If TypeName = "INTEGER" Then TypeName = "INT"
        If TypeName.StartsWith("INT IDENTITY") OrElse TypeName.Contains(" IDENTITY") Then
            Cd.Identity = True
            Cd.NotNull = True
            Dim P = TypeName.IndexOf(" IDENTITY")
            Dim Args = TypeMap.Sizes(TypeName.Substring(P))
            Dim ArgTxt = TypeName.Substring(P)
            If ArgTxt.Contains("(") Then
                Dim Nums = ArgTxt.Substring(ArgTxt.IndexOf("(") + 1).TrimEnd(")"c).Split(","c)
                Cd.Seed = CLng(Nums(0))
                If Nums.Length > 1 Then Cd.Incr = CLng(Nums(1))
            End If
            TypeName = TypeName.Substring(0, P)
        End If
        Cd.TypeDecl = TypeName
        Dim PendingName As String = Nothing
        While K < J
            Dim X = T(K)
            Select Case X.Up
                Case "IDENTITY"
                    Cd.Identity = True
                    Cd.NotNull = True
                    K += 1
                    If K < J AndAlso T(K).IsOp("(") Then
                        Dim E = Tr.MatchParen(K, J)
                        Dim Vals = Tr.SplitCommas(K + 1, E).Select(Function(R) CLng(String.Concat(T.Skip(R(0)).Take(R(1) - R(0)).Select(Function(Z) Z.Text)))).ToList()
                        If Vals.Count > 0 Then Cd.Seed = Vals(0)
                        If Vals.Count > 1 Then Cd.Incr = Vals(1)
                        K = E + 1
                    End If
                Case "NOT"
                    Cd.NotNull = True
                    K += 2
                Case "NULL"
                    If Not Cd.Identity Then Cd.NotNull = False
                    K += 1
                Case "CONSTRAINT"
                    PendingName = T(K + 1).Text
                    K += 2
                Case "DEFAULT"
                    K += 1
                    Dim E = K
                    If T(K).IsOp("(") Then
                        E = Tr.MatchParen(K, J) + 1
                    ElseIf T(K).IsOp("-") OrElse T(K).IsOp("+") Then
                        E = K + 2
                    ElseIf T(K).Kind = TokKind.Word AndAlso K + 1 < J AndAlso T(K + 1).IsOp("(") Then
                        E = Tr.MatchParen(K + 1, J) + 1
                    Else
                        E = K + 1
                    End If
                    Dim Ex = Tr.Translate(K, E).Replace(" COLLATE TSQL_CI", "")
                    If Not Ex.StartsWith("(") Then Ex = "(" & Ex & ")"
                    Cd.DefExpr = Ex
                    Cd.DefName = PendingName
                    PendingName = Nothing
                    K = E
                Case "PRIMARY"
                    Constraints.Add(New ConDef With {.Kind = "PK", .Name = PendingName, .Cols = New List(Of String) From {Cd.Name}})
                    PendingName = Nothing
                    Cd.NotNull = True
                    K = SkipOptions(T, K + 2, J, Tr)
                    If K < J AndAlso T(K).Is_("AUTOINCREMENT") Then
                        Cd.Identity = True
                        K += 1
                    End If
                Case "AUTOINCREMENT"
                    Cd.Identity = True
                    K += 1
                Case "UNIQUE"
                    Constraints.Add(New ConDef With {.Kind = "UQ", .Name = PendingName, .Cols = New List(Of String) From {Cd.Name}})
                    PendingName = Nothing
                    K = SkipOptions(T, K + 1, J, Tr)
                Case "REFERENCES"
                    Dim C As New ConDef With {.Kind = "F", .Name = PendingName, .Cols = New List(Of String) From {Cd.Name}}
                    PendingName = Nothing
                    K = ParseRefs(T, K, J, C, Tr)
                    If C.RefCols.Count = 0 Then C.RefCols.Add(Cd.Name)
                    Constraints.Add(C)
                Case "FOREIGN"
                    K += 2
                Case "CHECK"
                    Dim E = Tr.MatchParen(K + 1, J)
                    Constraints.Add(New ConDef With {.Kind = "C", .Name = PendingName, .Expr = Tr.Translate(K + 2, E)})
                    PendingName = Nothing
                    K = E + 1
                Case "COLLATE"
                    ' An explicit collation is skipped, so every text column gets the same TSQL_CI
                    ' collation from ToSqlite whatever collation it declares, where SQL Server
                    ' applies the declared one.
                    K += 2
                Case Else
                    K = SkipOptions(T, K, J, Tr)
                    If K < J AndAlso T(K) Is X Then K += 1
            End Select
        End While
        Columns.Add(Cd)
    End Sub

    ''' <summary>Gives every constraint a name as SQL Server does for unnamed ones.</summary>
    Sub NameConstraints()
        ' Names come only from table name, column names and a position counter, e.g.
        ' DF__Orders__Qty, or CK__Orders__3 for an unnamed check that is third in the constraint
        ' list, while SQL Server also appends a generated hexadecimal suffix to such names.
        For Each C In Columns
            If C.DefExpr IsNot Nothing AndAlso C.DefName Is Nothing Then C.DefName = "DF__" & Name & "__" & C.Name
        Next
        Dim N = 0
        For Each C In Constraints
            N += 1
            If C.Name Is Nothing Then
                Select Case C.Kind
                    Case "PK" : C.Name = "PK__" & Name
                    Case "UQ" : C.Name = "UQ__" & Name & "__" & String.Join("_", C.Cols)
                    Case "F" : C.Name = "FK__" & Name & "__" & String.Join("_", C.Cols) & "__" & C.RefTable
                    Case Else : C.Name = "CK__" & Name & "__" & N
                End Select
            End If
        Next
    End Sub

    Private Shared Function QList(L As IEnumerable(Of String)) As String
        Return "(" & String.Join(", ", L.Select(Function(X) Quote(X))) & ")"
    End Function

    ''' <summary>The SQLite CREATE TABLE for this table under the name N.</summary>
    Function ToSqlite(N As String) As String
        NameConstraints()
        Dim Sb As New StringBuilder("CREATE TABLE " & Quote(N) & " (")
        Dim P = Pk
        Dim RowIdCol As ColDef = Nothing
        If P IsNot Nothing AndAlso P.Cols.Count = 1 Then
            Dim C = Col(P.Cols(0))
            If C IsNot Nothing AndAlso C.IsRowId Then RowIdCol = C
        End If
        Dim Parts As New List(Of String)
        For Each C In Columns
            Dim L As New StringBuilder(Quote(C.Name) & " ")
            If C Is RowIdCol Then
                L.Append("INTEGER CONSTRAINT ").Append(Quote(P.Name)).Append(" PRIMARY KEY AUTOINCREMENT")
            Else
                L.Append(C.TypeDecl.Replace("(MAX)", "(-1)"))
                If C.Identity Then L.Append(" IDENTITY(").Append(C.Seed).Append(",").Append(C.Incr).Append(")")
                If TypeMap.IsText(C.TypeDecl) Then L.Append(" COLLATE TSQL_CI")
                If C.NotNull AndAlso Not C.Identity Then L.Append(" NOT NULL")
            End If
            If C.DefExpr IsNot Nothing Then L.Append(" CONSTRAINT ").Append(Quote(C.DefName)).Append(" DEFAULT ").Append(C.DefExpr)
            Parts.Add(L.ToString())
        Next
        For Each C In Constraints
            If C.Kind = "PK" AndAlso RowIdCol IsNot Nothing Then Continue For
            Select Case C.Kind
                Case "PK" : Parts.Add("CONSTRAINT " & Quote(C.Name) & " PRIMARY KEY " & QList(C.Cols))
                Case "UQ" : Parts.Add("CONSTRAINT " & Quote(C.Name) & " UNIQUE " & QList(C.Cols))
                Case "C" : Parts.Add("CONSTRAINT " & Quote(C.Name) & " CHECK (" & C.Expr & ")")
                Case "F"
                    Dim F = "CONSTRAINT " & Quote(C.Name) & " FOREIGN KEY " & QList(C.Cols) & " REFERENCES " & Quote(C.RefTable) & If(C.RefCols.Count > 0, " " & QList(C.RefCols), "")
                    If C.OnDelete IsNot Nothing Then F &= " ON DELETE " & C.OnDelete
                    If C.OnUpdate IsNot Nothing Then F &= " ON UPDATE " & C.OnUpdate
                    Parts.Add(F)
            End Select
        Next
        Sb.Append(String.Join(", ", Parts)).Append(")")
        Return Sb.ToString()
    End Function

    ''' <summary>Triggers that give identity values to identity columns that are not the row id.</summary>
    Function IdentityTriggers() As List(Of String)
        Dim L As New List(Of String)
        Dim P = Pk
        ' Each identity column other than the row id gets its own trigger, so two declared
        ' identity columns would both be filled, while SQL Server allows only one identity column
        ' per table.
        For Each C In Columns
            If Not C.Identity Then Continue For
            If P IsNot Nothing AndAlso P.Cols.Count = 1 AndAlso P.Cols(0).Equals(C.Name, StringComparison.OrdinalIgnoreCase) AndAlso C.IsRowId Then Continue For
            ' The next value is MAX + Incr over the rows present, or Seed when none has a value;
            ' SQL Server keeps the last value issued instead, so after inserting 1, 2, 3 and
            ' deleting 3 the next row gets 3 here but 4 there, and with IDENTITY(0,-1) the second
            ' row gets 0 - 1 = -1 and the third again MAX(0,-1) - 1 = -1, where SQL Server gives
            ' -2.
            L.Add("CREATE TRIGGER " & Quote("__identity_" & Name & "_" & C.Name) & " AFTER INSERT ON " & Quote(Name) & " FOR EACH ROW WHEN NEW." & Quote(C.Name) & " IS NULL BEGIN UPDATE " & Quote(Name) & " SET " & Quote(C.Name) &
                  " = (SELECT IFNULL(MAX(" & Quote(C.Name) & ") + " & C.Incr & ", " & C.Seed & ") FROM " & Quote(Name) & ") WHERE rowid = NEW.rowid; END")
        Next
        Return L
    End Function

    ''' <summary>Triggers that store what is written to date, bit and uniqueidentifier columns in one form, as SQL Server converts it.</summary>
    Function DateTriggers() As List(Of String)
        Dim L As New List(Of String)
        For Each C In Columns
            Dim Ty = TypeMap.NetType(C.TypeDecl)
            Dim Norm As String
            If Ty Is GetType(Date) Then
                Norm = "TSQL_DATENORM(NEW." & Quote(C.Name) & ", " & If(TypeMap.BaseName(C.TypeDecl) = "date", 1, 0) & ")"
            ElseIf Ty Is GetType(Boolean) OrElse Ty Is GetType(Guid) Then
                Norm = "TSQL_VALUENORM(NEW." & Quote(C.Name) & ", " & QuoteStr(TypeMap.BaseName(C.TypeDecl)) & ")"
            Else
                Continue For
            End If
            Dim Body = " FOR EACH ROW WHEN NEW." & Quote(C.Name) & " IS NOT NULL AND NEW." & Quote(C.Name) & " IS NOT " & Norm & " BEGIN UPDATE " & Quote(Name) & " SET " & Quote(C.Name) & " = " & Norm & " WHERE rowid = NEW.rowid; END"
            L.Add("CREATE TRIGGER " & Quote("__datenorm_" & Name & "_" & C.Name & "_i") & " AFTER INSERT ON " & Quote(Name) & Body)
            L.Add("CREATE TRIGGER " & Quote("__datenorm_" & Name & "_" & C.Name & "_u") & " AFTER UPDATE OF " & Quote(C.Name) & " ON " & Quote(Name) & Body)
        Next
        Return L
    End Function

    ReadOnly Property IdentityCol As ColDef
        Get
            Return Columns.FirstOrDefault(Function(C) C.Identity)
        End Get
    End Property

    ReadOnly Property IdentityIsRowId As Boolean
        Get
            Dim P = Pk
            Dim C = IdentityCol
            Return C IsNot Nothing AndAlso P IsNot Nothing AndAlso P.Cols.Count = 1 AndAlso P.Cols(0).Equals(C.Name, StringComparison.OrdinalIgnoreCase) AndAlso C.IsRowId
        End Get
    End Property
End Class
