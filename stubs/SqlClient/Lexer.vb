' Stands in for SQL Server: splits T-SQL text into tokens for the stand-in's translator.

Friend Enum TokKind
    Word
    QIdent
    Str
    Num
    Var
    Op
    Blob
End Enum

Friend Class Tok
    Public Kind As TokKind
    Public Text As String
    Public Pos As Integer
    Public EndPos As Integer
    Public Line As Integer

    Public ReadOnly Property Up As String
        Get
            Return If(Kind = TokKind.Word, Text.ToUpperInvariant(), "")
        End Get
    End Property

    Public Function Is_(ParamArray Words As String()) As Boolean
        If Kind <> TokKind.Word Then Return False
        Dim U = Text.ToUpperInvariant()
        For Each W In Words
            If U = W Then Return True
        Next
        Return False
    End Function

    Public Function IsOp(S As String) As Boolean
        Return Kind = TokKind.Op AndAlso Text = S
    End Function

    ''' <summary>Identifier text (word or bracketed name).</summary>
    Public ReadOnly Property IsName As Boolean
        Get
            Return Kind = TokKind.Word OrElse Kind = TokKind.QIdent
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

Friend Module Lexer

    Private Function IsIdStart(C As Char) As Boolean
        Return Char.IsLetter(C) OrElse C = "_"c OrElse C = "#"c
    End Function

    Private Function IsIdPart(C As Char) As Boolean
        Return Char.IsLetterOrDigit(C) OrElse C = "_"c OrElse C = "#"c OrElse C = "$"c OrElse C = "@"c
    End Function

    Function Lex(S As String) As List(Of Tok)
        Dim L As New List(Of Tok)
        Dim I = 0, N = S.Length, Line = 1
        While I < N
            Dim C = S(I)
            If C = vbLf Then Line += 1
            If Char.IsWhiteSpace(C) Then
                I += 1
                Continue While
            End If
            Dim Start = I
            Dim T As New Tok With {.Pos = Start, .Line = Line}
            If C = "-"c AndAlso I + 1 < N AndAlso S(I + 1) = "-"c Then
                While I < N AndAlso S(I) <> vbLf
                    I += 1
                End While
                Continue While
            End If
            If C = "/"c AndAlso I + 1 < N AndAlso S(I + 1) = "*"c Then
                Dim Depth = 0
                While I < N
                    If S(I) = "/"c AndAlso I + 1 < N AndAlso S(I + 1) = "*"c Then
                        Depth += 1 : I += 2
                    ElseIf S(I) = "*"c AndAlso I + 1 < N AndAlso S(I + 1) = "/"c Then
                        Depth -= 1 : I += 2
                        If Depth = 0 Then Exit While
                    Else
                        If S(I) = vbLf Then Line += 1
                        I += 1
                    End If
                End While
                Continue While
            End If
            ' An N prefix is dropped, so N'x' and 'x' give the same Str token, unlike SQL Server,
            ' where the prefix makes the literal nvarchar instead of varchar.
            If (C = "N"c OrElse C = "n"c) AndAlso I + 1 < N AndAlso S(I + 1) = "'"c Then
                I += 1
                C = "'"c
            End If
            If C = "'"c Then
                Dim Sb As New StringBuilder()
                I += 1
                While True
                    If I >= N Then Throw New SqlException("Unclosed quotation mark after the character string '" & Sb.ToString() & "'.", 105)
                    If S(I) = "'"c Then
                        If I + 1 < N AndAlso S(I + 1) = "'"c Then
                            Sb.Append("'"c) : I += 2
                        Else
                            I += 1 : Exit While
                        End If
                    Else
                        If S(I) = vbLf Then Line += 1
                        Sb.Append(S(I)) : I += 1
                    End If
                End While
                T.Kind = TokKind.Str : T.Text = Sb.ToString()
            ElseIf C = "["c Then
                Dim Sb As New StringBuilder()
                I += 1
                While True
                    If I >= N Then Throw New SqlException("Unclosed quotation mark after the character string '" & Sb.ToString() & "'.", 105)
                    If S(I) = "]"c Then
                        If I + 1 < N AndAlso S(I + 1) = "]"c Then
                            Sb.Append("]"c) : I += 2
                        Else
                            I += 1 : Exit While
                        End If
                    Else
                        Sb.Append(S(I)) : I += 1
                    End If
                End While
                T.Kind = TokKind.QIdent : T.Text = Sb.ToString()
            ElseIf C = """"c Then
                Dim Sb As New StringBuilder()
                I += 1
                While I < N
                    If S(I) = """"c Then
                        If I + 1 < N AndAlso S(I + 1) = """"c Then
                            Sb.Append(""""c) : I += 2
                        Else
                            I += 1 : Exit While
                        End If
                    Else
                        Sb.Append(S(I)) : I += 1
                    End If
                End While
                T.Kind = TokKind.QIdent : T.Text = Sb.ToString()
            ElseIf C = "0"c AndAlso I + 1 < N AndAlso (S(I + 1) = "x"c OrElse S(I + 1) = "X"c) Then
                I += 2
                While I < N AndAlso Uri.IsHexDigit(S(I))
                    I += 1
                End While
                T.Kind = TokKind.Blob : T.Text = S.Substring(Start + 2, I - Start - 2)
            ElseIf Char.IsDigit(C) OrElse (C = "."c AndAlso I + 1 < N AndAlso Char.IsDigit(S(I + 1))) Then
                While I < N AndAlso (Char.IsDigit(S(I)) OrElse S(I) = "."c)
                    I += 1
                End While
                If I < N AndAlso (S(I) = "e"c OrElse S(I) = "E"c) AndAlso I + 1 < N AndAlso (Char.IsDigit(S(I + 1)) OrElse ((S(I + 1) = "-"c OrElse S(I + 1) = "+"c) AndAlso I + 2 < N AndAlso Char.IsDigit(S(I + 2)))) Then
                    I += 2
                    While I < N AndAlso Char.IsDigit(S(I))
                        I += 1
                    End While
                End If
                T.Kind = TokKind.Num : T.Text = S.Substring(Start, I - Start)
            ElseIf C = "@"c Then
                I += 1
                While I < N AndAlso IsIdPart(S(I))
                    I += 1
                End While
                T.Kind = TokKind.Var : T.Text = S.Substring(Start, I - Start)
            ElseIf IsIdStart(C) Then
                While I < N AndAlso IsIdPart(S(I))
                    I += 1
                End While
                T.Kind = TokKind.Word : T.Text = S.Substring(Start, I - Start)
            Else
                Dim Two = If(I + 1 < N, S.Substring(I, 2), "")
                Select Case Two
                    Case "<=", ">=", "<>", "!=", "+=", "-=", "*=", "/=", "%=", "!<", "!>", "::", "||"
                        T.Text = Two : I += 2
                    Case Else
                        T.Text = C.ToString() : I += 1
                End Select
                T.Kind = TokKind.Op
            End If
            T.EndPos = I
            L.Add(T)
        End While
        Return L
    End Function

    ''' <summary>Splits a script into batches on lines that hold only GO.</summary>
    Function SplitBatches(S As String) As List(Of String)
        Dim R As New List(Of String)
        Dim Sb As New StringBuilder()
        For Each Ln In S.Replace(vbCrLf, vbLf).Split(ChrW(10))
            Dim T = Ln.Trim()
            ' A line such as GO 5 ends the batch here, and the batch is added only once, unlike
            ' the SQL Server tools, where a count after GO runs the batch that many times.
            If T.Equals("GO", StringComparison.OrdinalIgnoreCase) OrElse T.ToUpperInvariant().StartsWith("GO ") OrElse T.ToUpperInvariant() = "GO;" Then
                If Sb.ToString().Trim() <> "" Then R.Add(Sb.ToString())
                Sb.Clear()
            Else
                Sb.Append(Ln).Append(vbLf)
            End If
        Next
        If Sb.ToString().Trim() <> "" Then R.Add(Sb.ToString())
        Return R
    End Function

    ''' <summary>An SQLite identifier; brackets, so that SQLite never reads it as a string literal.</summary>
    Function Quote(Name As String) As String
        If Not Name.Contains("]") Then Return "[" & Name & "]"
        Return """" & Name.Replace("""", """""") & """"
    End Function

    Function QuoteStr(S As String) As String
        Return "'" & S.Replace("'", "''") & "'"
    End Function

    Function Bracket(Name As String) As String
        Return "[" & Name.Replace("]", "]]") & "]"
    End Function
End Module
