' Keyboard editing for a control that keeps its own Text and selection and edits them directly on
' each key. Keys go to one of two handlers: one for while LB is shown and one for while it is
' hidden. The first moves through LB.Pg records, commits with ValidList, or rebuilds the filter
' from the text between StartIndexList and the caret. The second moves the caret, edits and
' indents text, runs clipboard and undo commands, and grows a Shift selection from the anchor
' _StartShift (-1 when unset) and the signed _LengthShift, which ExecShift turns into
' SelectionStart and SelectionLength. Typed characters come from GetAsciiCharacter, and KeyPress
' replays a stored key together with its character.
Partial Public Class PolyQuery
    Inherits UserControl

    ''' <summary>
    ''' Returns False when the key yields no character. Otherwise it returns True, and any exception
    ''' inside the Try is swallowed and still gives True.
    ''' </summary>
    Private Function KeyDownLBVisible(ByVal KeyData As Keys) As Boolean
        Try
            Select Case KeyData
                Case Keys.Escape
                    LB.Visible = False : Tp.Hide(Me)
                Case Keys.Left
                    LB.Visible = False : Tp.Hide(Me)
                    ' LB is hidden before the caret moves back, so stepping left out of the
                    ' filtered word ends the lookup.
                    MoveSelectionStart(-1)
                Case Keys.Up
                    LB.Pg.PreviousRecord()
                Case Keys.Down
                    LB.Pg.NextRecord()
                Case Keys.PageUp
                    LB.Pg.PreviousPageRecord()
                Case Keys.PageDown
                    LB.Pg.NextPageRecord()
                Case Keys.Back, Keys.ShiftKey + Keys.Back, Keys.Shift + Keys.Back
                    ' Backspace removes the character left of the caret. If the caret then lands
                    ' before StartIndexList, LB is hidden. Otherwise the filter is rebuilt.
                    ' Example: StartIndexList 10 and caret 13 become caret 12 and the filter
                    ' Text(10..11).
                    If SelectionStart > 0 Then
                        Text = TextBeforeSelection.Substring(0, TextBeforeSelection.Length - 1) & TextAfterSelection
                        SelectionStart -= 1
                        If SelectionStart < StartIndexList Then
                            LB.Visible = False
                        Else
                            SetFilter(Text.Substring(StartIndexList, SelectionStart - StartIndexList))
                        End If
                    End If
                Case Keys.Delete, Keys.ShiftKey + Keys.Delete, Keys.Shift + Keys.Delete
                    If Text.Length > 0 Then
                        ' With nothing selected, _SelectionLength is forced to 1 so that the
                        ' rebuild from TextBeforeSelection and TextAfterSelection spans one
                        ' character after the caret.
                        If _SelectionLength = 0 Then _SelectionLength = 1
                        Text = TextBeforeSelection & TextAfterSelection
                        SetFilter(Text.Substring(StartIndexList, SelectionStart - StartIndexList))
                    End If
                Case Keys.Space, Keys.Shift + Keys.Space
                    Try
                        ' A space stays part of the filter, through the jump to InsertCharacter,
                        ' when some first-column value of LB.Pg.CurrentDt starts with the typed
                        ' word followed by a space. Quotes are doubled and '*' becomes '%' for the
                        ' row filter expression. Example: "ORDER" with a row "ORDER BY" keeps
                        ' typing. Errors from Select are ignored, and the key falls through to
                        ' commit.
                        If LB.Pg.CurrentDt.Select(LB.Pg.CurrentDt.Columns(0).ColumnName & " LIKE '" & Text.Substring(StartIndexList, SelectionStart - StartIndexList).Replace("'", "''").Replace("*", "%") & " %'").Length > 0 Then GoTo InsertCharacter
                    Catch : End Try
                    If GetAsciiCharacter(KeyData) = vbNullChar Then Return False
                    ValidList(KeyData)
                Case Keys.Tab, Keys.Enter, Keys.Decimal, Keys.ShiftKey + Keys.Decimal, Keys.Oemplus, Keys.Oemcomma, Keys.OemPeriod, Keys.OemOpenBrackets, Keys.OemCloseBrackets, Keys.Shift + Keys.Decimal, Keys.Shift + Keys.OemPeriod
                    ' These keys commit the current item through ValidList. Tab commits even
                    ' though it yields no character.
                    If GetAsciiCharacter(KeyData) = vbNullChar AndAlso KeyData <> Keys.Tab Then Return False
                    ValidList(KeyData)
                Case Keys.Control + Keys.Alt + Keys.D0
                    LB.Visible = False : Tp.Hide(Me)
                    ' Ctrl+Alt+0 hides LB, inserts "@" at the caret and reloads LB from GetArobase
                    ' with kind "X".
                    Text = TextBeforeSelection & "@" & TextAfterSelection
                    MoveSelectionStart(1)
                    LoadList(Nothing, GetArobase(), "X", Nothing)
                Case Keys.Control + Keys.V
                    LB.Visible = False : Tp.Hide(Me)
                    TSPaste_Click(Nothing, Nothing)
                Case Keys.Control + Keys.Alt + Keys.D4
                    LB.Visible = False : Tp.Hide(Me)
                    ' Ctrl+Alt+4 does the same with "{" and the SQL_GetAccodance list.
                    Text = TextBeforeSelection & "{" & TextAfterSelection
                    MoveSelectionStart(1)
                    LoadList(Nothing, SQL_GetAccodance(), "X", Nothing)
                Case Else
' Reached from Case Else and from the Space case. The character extends the filter by one.
InsertCharacter:
                    Dim str As String = GetAsciiCharacter(KeyData)
                    If str <> vbNullChar Then
                        Text = TextBeforeSelection & str & TextAfterSelection
                        MoveSelectionStart(1)
                        SetFilter(Text.Substring(StartIndexList, SelectionStart - StartIndexList))
                    Else
                        Return False
                    End If

            End Select
        Catch
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Returns False for keys that give no character, or when TabInProcOrFunc claims Tab, and True
    ''' otherwise. There is no Try here, so exceptions reach the caller.
    ''' </summary>
    Private Function KeyDownLBNotVisible(ByVal KeyData As Keys) As Boolean
        Select Case KeyData
            Case Keys.Escape
                Tp.Hide(Me)
            Case Keys.Left
                MoveSelectionStart(-1)
                AnalyseLastWord(KeyData)

            Case Keys.Control + Keys.Left
                MoveSelectionStart(-GetLengthPreviousWord())
            Case Keys.Right
                ' The argument is computed before MoveSelectionStart clears the selection.
                ' Example: SelectionStart 5 with SelectionLength 3 gives caret 9.
                MoveSelectionStart(1 + SelectionLength)
            Case Keys.Control + Keys.Right
                MoveSelectionStart(GetLengthNextWord())
            Case Keys.End
                ' The expression reduces to CurrentLine.Length - FirstSelectedColumn. Example:
                ' column 4 on a 10-character line moves 6 forward to the line end.
                MoveSelectionStart(SelectionStart - FirstSelectedColumn + CurrentLine.Length - SelectionStart)
            Case Keys.Control + Keys.End
                MoveSelectionStart(Text.Length - SelectionStart)
            Case Keys.Home
                MoveSelectionStart(-FirstSelectedColumn)
            Case Keys.Control + Keys.Home
                MoveSelectionStart(-SelectionStart)

            Case Keys.Up
                ' The target column is LastMouseUpColumn, clamped to the previous line's length.
                ' If the current column already exceeds that length, the caret goes to that line's
                ' end. Example: length 5, LastMouseUpColumn 8 and column 3 give column 5.
                If FirstSelectedRow >= 1 Then
                    Dim LastLength As Integer = Lines(FirstSelectedRow - 1).Length
                    ' Me(row) is used as the character offset where that row begins.
                    Dim LineStart As Integer = Me(FirstSelectedRow - 1)
                    If FirstSelectedColumn > LastLength Then
                        SelectionStart = LineStart + LastLength
                    Else
                        SelectionStart = LineStart + If(LastMouseUpColumn > LastLength, LastLength, LastMouseUpColumn)
                    End If

                    SelectionLength = 0
                    ShowSelectionStart()
                End If
            Case Keys.Down
                ' This mirrors Up for the next row and only acts when a next row exists.
                If FirstSelectedRow < Lines.Count - 1 Then
                    Dim LastLength As Integer = Lines(FirstSelectedRow + 1).Length
                    Dim LineStart As Integer = Me(FirstSelectedRow + 1)
                    If FirstSelectedColumn > LastLength Then
                        SelectionStart = LineStart + LastLength
                    Else
                        SelectionStart = LineStart + If(LastMouseUpColumn > LastLength, LastLength, LastMouseUpColumn)
                    End If

                    SelectionLength = 0
                    ShowSelectionStart()
                End If
            Case Keys.PageUp
                ' Moves back by Height / LineHeight - 1 rows and keeps the column. Example: Height
                ' 300 and LineHeight 15 move 19 rows.
                SelectionStart = Me(CInt(CurrentLineNumber - Me.Height / LineHeight + 1)) + FirstSelectedColumn
                SelectionLength = 0
                If VS.Visible Then VS.Value = CurrentLineNumber
            Case Keys.PageDown
                SelectionStart = Me(CInt(CurrentLineNumber + Me.Height / LineHeight - 1)) + FirstSelectedColumn
                SelectionLength = 0
                ShowSelectionStart()
                If VS.Visible Then VS.Value = CurrentLineNumber
            Case Keys.Back, Keys.Shift + Keys.Back
                ' With no selection, one character before the caret is dropped. With a selection,
                ' TextBeforeSelection is kept whole and the selected text is left out of the
                ' rebuild. At the start of the text, nothing precedes the caret.
                Text = (If(TextBeforeSelection = "", "", TextBeforeSelection.Substring(0, TextBeforeSelection.Length - (If(SelectionLength = 0, 1, 0))))) & TextAfterSelection
                ' Only the single-character delete moves the caret. With a selection,
                ' SelectionStart already sits at the start of the removed text.
                If SelectionLength = 0 Then MoveSelectionStart(-1) Else SelectionLength = 0
                AnalyseLastWord(KeyData)

            Case Keys.Delete, Keys.ShiftKey + Keys.Delete
                If Text.Length > 0 Then
                    If _SelectionLength = 0 Then _SelectionLength = 1
                    Text = TextBeforeSelection & TextAfterSelection
                    SelectionLength = 0
                End If
            Case Keys.Shift + Keys.Delete
                ' With no selection, Shift+Delete removes the whole current line. On the last
                ' line, when that is not the first, it cuts from the character before the line
                ' start, taking the separator with it, and the caret goes to the new end.
                ' Otherwise it cuts from this line's start to the next line's start.
                If SelectionLength = 0 Then
                    If CurrentLineNumber = Lines.Length - 1 And CurrentLineNumber > 0 Then
                        Text = Text.Substring(0, Me(CurrentLineNumber) - 1)
                        SelectionStart = Text.Length
                    Else
                        Text = Text.Substring(0, Me(CurrentLineNumber)) & Text.Substring(Me(CurrentLineNumber + 1))
                    End If
                Else
                    If _SelectionLength = 0 Then _SelectionLength = 1
                    Text = TextBeforeSelection & TextAfterSelection
                    SelectionLength = 0
                End If
            Case Keys.Control + Keys.Q
                ' Ctrl+Q loads LB with the table list under kind "T".
                LoadList(Nothing, GlobalFunctions.SQL_GetTable(False, True), "T", Nothing)
            Case Keys.Control + Keys.X
                Cut()
            Case Keys.Control + Keys.C
                Copy()
            Case Keys.Control + Keys.V
                Paste()
            Case Keys.Control + Keys.Z
                Undo()
            Case Keys.Control + Keys.Y
                Redo()
            Case Keys.Control + Keys.F
                ViewSearch(SelectedText)
            Case Keys.Control + Keys.R
                TsReplaceArobase_Click(Nothing, Nothing)
            Case Keys.Tab
                If TabInProcOrFunc() Then Return False
                ' A True from MoveIntoParenthese ends Tab handling.
                If MoveIntoParenthese() Then Return True
                Dim strTest As String = SelectedText

                ' With no selection, a tab is inserted. With a selection, each vbCr-separated line
                ' gets a leading tab, and _SelectionLength grows by one per line so the selection
                ' still covers the indented block. Example: two lines of length 11 in all become
                ' length 13.
                If strTest = "" Then
                    Text = TextBeforeSelection & vbTab & TextAfterSelection
                    SelectionStart += 1
                Else
                    Dim NewText As String = ""
                    Dim NewTextAfter As String = TextAfterSelection
                    For Each LeftString As String In strTest.Split(vbCr)
                        NewText &= vbTab & LeftString
                        _SelectionLength += 1
                        NewText &= vbCr
                    Next
                    ' Drops the vbCr appended after the last piece.
                    If NewText.Length > 0 Then NewText = NewText.Substring(0, NewText.Length - 1)
                    Text = TextBeforeSelection & NewText & NewTextAfter
                    SelectionLength = _SelectionLength
                End If
            Case Keys.Shift + Keys.Tab
                Dim strTest As String = SelectedText
                ' With no selection, only a tab directly before the caret is removed. With a
                ' selection, one leading tab is stripped from each line and the selection length
                ' is reset to the rebuilt text's length.
                If strTest = "" Then
                    If TextBeforeSelection.EndsWith(vbTab) Then
                        Text = TextBeforeSelection.Substring(0, TextBeforeSelection.Length - 1) & TextAfterSelection
                        MoveSelectionStart(-1)
                    End If
                Else
                    Dim NewText As String = ""
                    Dim NewTextAfter As String = TextAfterSelection
                    For Each LeftString As String In strTest.Split(vbCr)
                        NewText &= (If(LeftString.StartsWith(vbTab), LeftString.Substring(1), LeftString))
                        NewText &= vbCr
                    Next
                    If NewText.Length > 0 Then NewText = NewText.Substring(0, NewText.Length - 1)
                    Text = TextBeforeSelection & NewText & NewTextAfter
                    SelectionLength = NewText.Length
                End If
            Case Keys.Shift + Keys.Left
                ' Each Shift movement changes _LengthShift and then applies it through ExecShift.
                ' When the selection starts before the anchor, VS.Value is capped at
                ' CurrentLineNumber. Otherwise it is lowered to LastSelectedRow when that row is
                ' above it.
                _LengthShift -= 1 : ExecShift()
                If SelectionStart < _StartShift Then
                    If VS.Value > CurrentLineNumber Then VS.Value = CurrentLineNumber
                Else
                    If LastSelectedRow < VS.Value Then VS.Value = LastSelectedRow
                End If
            Case Keys.Shift + Keys.Right
                _LengthShift += 1 : ExecShift()
                If SelectionStart < _StartShift Then
                    If VS.Value > CurrentLineNumber Then VS.Value = CurrentLineNumber
                Else
                    ' VS.Value grows by one once LastSelectedRow passes VS.Value + LinePerPage() -
                    ' 1.
                    If VS.Value + LinePerPage() - 1 < LastSelectedRow Then VS.Value += 1
                End If
            Case Keys.Shift + Keys.Up
                ' GetLengthLineShift returns the signed offset to the same column one row up.
                _LengthShift += GetLengthLineShift(-1) : ExecShift()
                If SelectionStart < _StartShift Then
                    If VS.Value > CurrentLineNumber Then VS.Value = CurrentLineNumber
                Else
                    If LastSelectedRow < VS.Value Then VS.Value = LastSelectedRow
                End If
            Case Keys.Shift + Keys.Down
                _LengthShift += GetLengthLineShift(+1) : ExecShift()
                If SelectionStart < _StartShift Then
                    If VS.Value > CurrentLineNumber Then VS.Value = CurrentLineNumber
                Else
                    If VS.Value + LinePerPage() < LastSelectedRow Then VS.Value += 1
                End If
            Case Keys.Shift + Keys.PageUp
                _LengthShift += GetLengthLineShift(-LinePerPage()) : ExecShift()
                If SelectionStart < _StartShift Then
                    If VS.Value > CurrentLineNumber Then VS.Value = CurrentLineNumber
                Else
                    If VS.Value - LinePerPage() <= LastSelectedRow Then VS.Value = If(LastSelectedRow = 0, 0, LastSelectedRow - 1)
                End If
            Case Keys.Shift + Keys.PageDown
                _LengthShift += GetLengthLineShift(LinePerPage()) : ExecShift()
                If SelectionStart < _StartShift Then
                    If VS.Value > CurrentLineNumber Then VS.Value = CurrentLineNumber
                Else
                    If VS.Value + LinePerPage() <= LastSelectedRow Then VS.Value = LastSelectedRow - 1
                End If
            Case Keys.Shift + Keys.Home
                ' GetLengthLineShift(0) returns the moving end's column, so subtracting it moves
                ' that end to its line start.
                _LengthShift -= GetLengthLineShift(0) : ExecShift()
            Case Keys.Shift + Keys.End
                ' 999999999 asks GetLengthLineShift for the distance to the end of the line.
                _LengthShift += GetLengthLineShift(999999999) : ExecShift()
            Case Keys.Control + Keys.Shift + Keys.Home
                ' The anchor is SelectionStart when no Shift selection is in progress. A length of
                ' minus the anchor selects back to offset 0.
                _LengthShift = -(If(_StartShift = -1, SelectionStart, _StartShift)) : ExecShift() : VS.Value = 0
            Case Keys.Control + Keys.Shift + Keys.End
                _LengthShift = Text.Length - (If(_StartShift = -1, SelectionStart, _StartShift)) : ExecShift()
                ' VS.Value becomes VS.Maximum - LinePerPage() + 1, or 0 when the maximum is below
                ' LinePerPage().
                VS.Value = If(VS.Maximum - LinePerPage() < 0, 0, VS.Maximum - LinePerPage() + 1)
            Case Keys.Control + Keys.Shift + Keys.Left
                _LengthShift -= GetLengthPreviousWord() : ExecShift()
                If SelectionStart < _StartShift Then
                    If VS.Value > CurrentLineNumber Then VS.Value = CurrentLineNumber
                Else
                    If LastSelectedRow < VS.Value Then VS.Value = LastSelectedRow
                End If

            Case Keys.Control + Keys.Shift + Keys.Right
                _LengthShift += GetLengthNextWord() : ExecShift()
                If SelectionStart < _StartShift Then
                    If VS.Value > CurrentLineNumber Then VS.Value = CurrentLineNumber
                Else
                    If VS.Value + LinePerPage() - 1 < LastSelectedRow Then VS.Value += 1
                End If
            Case Else

                ' One specific KeyData value is mapped to the euro sign. Every other key goes
                ' through GetAsciiCharacter.
                Dim strTest1 As String = If(CInt(KeyData) = 393285, "€", GetAsciiCharacter(KeyData))
                If strTest1 <> vbNullChar Then
                    Text = TextBeforeSelection & strTest1 & TextAfterSelection
                    MoveSelectionStart(1)

                    AnalyseLastWord(KeyData)
                    ' After each typed character, TestOpenColorList may open the keyword list on
                    ' the current word.
                    TestOpenColorList()

                Else
                    Return False
                End If
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Opens LB with _DtSQLWordList when the word before the caret has at least 3 characters and
    ''' starts with a letter A to Z. The caret must also not follow an odd count of "'", "{" or "[",
    ''' and some WORD must start with the typed word. The filter then starts at the word's start.
    ''' Example: "SEL" ending at caret 10 gives StartIndexList 7 and the filter "SEL".
    ''' </summary>
    Private Sub TestOpenColorList()
        If TestLineContainsTiret() Then Exit Sub
        Dim i As Integer = GetLengthPreviousWord()

        If i < 3 OrElse SelectionStart - i < 0 Then Exit Sub
        Dim strWord As String = Text.Substring(SelectionStart - i, i)
        ' Codes 65 to 90 are the uppercase letters A to Z.
        If Asc(strWord.ToUpper.Substring(0, 1)) < 65 Or Asc(strWord.ToUpper.Substring(0, 1)) > 90 Then Exit Sub 'vérifie si le 1er est caractère doit être une lettre
        If GlobalFunctions.GetWordOccurenceInText(Text.Substring(0, SelectionStart), "'") Mod 2 = 1 Then Exit Sub
        If GlobalFunctions.GetWordOccurenceInText(Text.Substring(0, SelectionStart), "{") Mod 2 = 1 Then Exit Sub
        If GlobalFunctions.GetWordOccurenceInText(Text.Substring(0, SelectionStart), "[") Mod 2 = 1 Then Exit Sub
        If _DtSQLWordList.Select("WORD LIKE '" & strWord.Replace("'", "''") & "%'").Length <= 0 Then Exit Sub 'vérifie si le début du mot existe dans la table des mots clés
        LoadList(Nothing, _DtSQLWordList, "SQLW", Nothing)
        StartIndexList = SelectionStart - i
        SetFilter(Text.Substring(StartIndexList, SelectionStart - StartIndexList))
    End Sub
    Private Function TabInProcOrFunc() As Boolean
        Return False
    End Function
    Private Function GetLengthNextWord() As Integer
        If SelectionStart + SelectionLength >= Text.Length - 1 Then
            Return 0
        Else
            Dim C As Char = Text.Substring(SelectionStart + SelectionLength, 1)
            Dim CC As Char
            Dim ResultLength As Integer = 0
            Dim IsLetterOrdigit As Boolean = ({CStr("@"), CStr("_")}).Contains(CStr(C)) OrElse Char.IsLetterOrDigit(C)
            For I As Integer = SelectionStart + SelectionLength To Text.Length - 1
                CC = Text(I)
                If ({CStr("_")}.Contains(CStr(CC))) Then
                ElseIf CStr(C) = "@" Then
                    C = Chr(0)
                ElseIf (IsLetterOrdigit And Not Char.IsLetterOrDigit(CC)) Or (Not IsLetterOrdigit And Char.IsLetterOrDigit(CC)) Or CStr(CC) = "@" Then
                    Return ResultLength
                End If
                ResultLength += 1
            Next
            Return ResultLength
        End If
    End Function
    ''' <summary>
    ''' Scans back from the character before the end of the selection. "@" and "_" never stop the
    ''' scan. Example: "ab cd" with the caret at 5 returns 2. The result is 0 at offset 0 and always
    ''' 1 at offset 1.
    ''' </summary>
    Private Function GetLengthPreviousWord() As Integer
        If SelectionStart < 1 Then
            Return 0
        ElseIf SelectionStart = 1 Then
            Return 1
        Else
            Dim C As Char = Text.Substring(SelectionStart + SelectionLength - 1, 1)
            Dim ResultLength As Integer = 0
            Dim IsLetterOrdigit As Boolean = ({CStr("@"), CStr("_")}).Contains(CStr(C)) OrElse Char.IsLetterOrDigit(C)
            For I As Integer = SelectionStart + SelectionLength - 1 To 0 Step -1

                C = Text(I)
                If {CStr("@"), CStr("_")}.Contains(CStr(C)) Then
                ElseIf (IsLetterOrdigit And Not Char.IsLetterOrDigit(C)) Or (Not IsLetterOrdigit And Char.IsLetterOrDigit(C)) Then
                    Return ResultLength
                End If
                ResultLength += 1

            Next
            Return ResultLength
        End If
    End Function
    ''' <summary>
    ''' Returns the signed offset that moves the selection's moving end (anchor plus _LengthShift)
    ''' by NbLine rows at the same column, with the row clamped to the text. 0 gives the column, and
    ''' 999999999 gives the distance to the line end.
    ''' </summary>
    Private Function GetLengthLineShift(ByVal NbLine As Integer) As Integer
        If _StartShift = -1 Then _StartShift = SelectionStart
        Dim IndexSelectionStart As Integer = _StartShift + _LengthShift
        Dim RowNumberIndex As Integer = GetRowIndex(IndexSelectionStart)
        If NbLine = 999999999 Then
            Return Me(RowNumberIndex) + Lines(RowNumberIndex).Length - IndexSelectionStart
        Else
            Dim ColumnNumberIndex As Integer = IndexSelectionStart - Me(RowNumberIndex)
            If NbLine = 0 Then Return ColumnNumberIndex
            RowNumberIndex += NbLine
            If RowNumberIndex < 0 Then RowNumberIndex = 0
            If RowNumberIndex > Lines.Count - 1 Then RowNumberIndex = Lines.Count - 1
            ' A column past the target row's last index clamps to that row's length. Example:
            ' column 7 on a row of length 4 gives column 4.
            Dim NewIndexSelectionStart As Integer = (If(Lines(RowNumberIndex).Length - 1 < ColumnNumberIndex, Lines(RowNumberIndex).Length, ColumnNumberIndex)) + Me(RowNumberIndex)
            ' When the target equals the current position, it is nudged one character in the
            ' movement's direction so each key press changes the selection.
            If NewIndexSelectionStart = IndexSelectionStart AndAlso NbLine < 0 Then
                NewIndexSelectionStart -= 1
            ElseIf NewIndexSelectionStart = IndexSelectionStart Then
                NewIndexSelectionStart += 1
            End If

            Return NewIndexSelectionStart - IndexSelectionStart
        End If
    End Function

#Region "Tool"


    ''' <summary>
    ''' Sets the anchor on first use. A negative length is clamped to minus the anchor so the start
    ''' never drops below 0, and SelectionStart is always the lower end. Example: anchor 10 with
    ''' length -4 gives start 6 and length 4. Length -15 gives start 0 and length 10.
    ''' </summary>
    Private Sub ExecShift()
        If _StartShift = -1 Then _StartShift = SelectionStart
        If _LengthShift < 0 Then
            If Math.Abs(_LengthShift) > _StartShift Then _LengthShift = _StartShift * -1
            SelectionStart = _StartShift + _LengthShift
        Else
            SelectionStart = _StartShift
        End If

        SelectionLength = Math.Abs(_LengthShift)
        ' The column passed to ShowColumn is that of the moving end: the start when the selection
        ' extends backward, the end otherwise.
        ShowColumn(GetColumnIndex(SelectionStart + (If(_LengthShift < 0, 0, SelectionLength))), LastSelectedRow)
    End Sub

    Private Sub MoveSelectionStart(ByVal x As Integer)
        ' Clearing the selection first makes this a plain caret move. Callers compute x before it
        ' runs.
        SelectionLength = 0
        SelectionStart += x
        ShowSelectionStart()
    End Sub

    Private Function LinePerPage() As Integer
        ' Rows visible, excluding HS.Height when HS is visible. The Double result rounds on
        ' conversion to Integer. Example: 310 / 15 gives 21.
        Return (Me.Height - (If(HS.Visible, HS.Height, 0))) / LineHeight
    End Function

    ''' <summary>
    ''' user32 ToAscii does not exist under Mono: the character is then the one the key press carries.
    ''' </summary>
    Private Function GetAsciiCharacter(KeyData As Keys) As Char
        Dim C As Char = GlobalPolymorphe.GetAsciiCharacter(KeyData)
        ' _KeyChar is set only while KeyPress replays a key, so outside that replay the fallback
        ' adds nothing.
        Return If(C <> vbNullChar, C, _KeyChar)
    End Function

    ''' <summary>
    ''' Key waiting to be replayed by KeyPress. It is reset to Keys.None after every KeyPress.
    ''' </summary>
    Private _KeyData As Keys
    ''' <summary>
    ''' Character from the current KeyPress event, available to GetAsciiCharacter during the replay
    ''' call.
    ''' </summary>
    Private _KeyChar As Char
    Private Sub PolyQuery_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' A key that ProcessCmdKey left for want of its character (no user32 under Mono) runs again with it.
        If _KeyData <> Keys.None AndAlso (e.KeyChar = vbCr OrElse Not Char.IsControl(e.KeyChar)) Then
            ' Set, used and cleared around the one ProcessCmdKey call, so no later key sees this
            ' character.
            _KeyChar = e.KeyChar
            e.Handled = ProcessCmdKey(Nothing, _KeyData)
            _KeyChar = Nothing
        End If
        ' Cleared on every KeyPress, so a stored key is replayed at most once.
        _KeyData = Keys.None
    End Sub

    ' Every character is the editor's, so none is taken as a mnemonic of the editor form's tool bar.
    Protected Overrides Function IsInputChar(charCode As Char) As Boolean
        Return True
    End Function

#End Region

End Class
