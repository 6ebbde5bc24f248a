' Implements a custom SQL text editor control whose whole content lives in _Text, with every line
' break stored as a single CR. The selection is tracked as SelectionStart and SelectionLength
' offsets into that string, and rows and columns are worked out by walking Lines. Editing commands
' (cut, paste, find/replace, ISNULL wrapping, trigger or identity wrapping, variable substitution)
' build a new string, assign it to Text, then set the selection and call Refresh. The Text setter
' records undo snapshots and resizes the scrollbars. Undo and Redo move snapshots between two
' stacks and set _OnUndoRedo so that restoring a snapshot is not recorded again.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions
Imports Microsoft.Data.SqlClient
Imports SQPZFunctions

Partial Public Class PolyQuery
    Inherits UserControl

    ''' <summary>
    ''' Handler signatures for the control's events; in this file only SelectionChanged (raised by
    ''' the SelectionStart setter) and StInfos (status messages from search and replace) are raised.
    ''' </summary>
    Public Delegate Sub ALTEREventHandler(Type As String, ID As Integer, Title As String, InCurrentRTB As Boolean)
    Public Delegate Sub LbSelectedChangedEventHandler(SelectedText As String)
    Public Delegate Sub SelectionChangedEventHandler(Row As Integer, Column As Integer, SelectionStart As Integer)
    Public Delegate Sub StInfosEventHandler(Msg As String)

    ''' <summary>
    ''' Asks for a table in a PolyList built from SQL_GetTable, then wraps the selected text between
    ''' DISABLE/ENABLE TRIGGER ALL when Type is "Trigger", or between IDENTITY_INSERT ON/OFF
    ''' otherwise; any exception is swallowed and leaves the text as it was.
    ''' </summary>
    Private Sub OnOffSelect(Type As String)
        Try
            Dim Pl As New PolyList(Me)
            Pl.LoadData(SQL_GetTable(True, True))
            Pl.Pg.AdjustAllColumnsWidth(0)
            If Pl.ShowDialog() = DialogResult.OK Then
                Dim TA As String = TextBeforeSelection
                ' The length is taken before the joining CR is added, so the new selection starts
                ' on that CR. For example, "AB" before the selection and a 30-char NN give a
                ' selection starting at 2 with length 31, covering the CR and the whole wrapped
                ' block.
                Dim iTextLength As Integer = TA.Length
                If TA <> "" Then
                    TA &= vbCr
                End If
                Dim NN As String
                If Type = "Trigger" Then
                    NN = "ALTER TABLE " & Pl.Result & " DISABLE TRIGGER ALL" & vbCr
                Else
                    NN = "SET IDENTITY_INSERT " & Pl.Result & " ON" & vbCr
                End If
                ' SelectedText is still the original selection here, because Text has not been
                ' reassigned yet.
                NN &= SelectedText & vbCr
                If Type = "Trigger" Then
                    NN &= "ALTER TABLE " & Pl.Result & " ENABLE TRIGGER ALL"
                Else
                    NN &= "SET IDENTITY_INSERT " & Pl.Result & " OFF"
                End If
                TA &= NN
                If TextAfterSelection <> "" Then
                    TA &= vbCr & TextAfterSelection
                End If
                ' A single Text assignment means the whole wrap is undone in one step.
                Me.Text = TA
                Me.SelectionStart = iTextLength
                SelectionLength = NN.Length + 1
                Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TSIsolate_Click(sender As Object, e As EventArgs) Handles TSIsolate.Click
        Dim T As String = SelectedText
        ' Opens the selection as a new editor tab through Pqe.AddRtb, with a fixed title.
        Pqe.AddRtb(T, "Fragment de code", False, Nothing)
    End Sub


    Private Sub TsReplaceArobase_Click(sender As Object, e As EventArgs) Handles TsReplaceArobase.Click
        Dim Rs As String
        Dim AR As String = GetArobase()
        If AR <> "" Then
            ' The first five characters of GetArobase's result are skipped, and the rest is read
            ' as names separated by "|".
            AR = AR.Substring(5)
            Dim RA As New ReplaceArobase
            Dim TAr() As String = AR.Split("|")
            For Each S As String In TAr
                RA.Text = "Valeur pour la variable @" & S
                ' The same dialog is reused for every variable, so its input is reset before each
                ' prompt.
                RA.Pqy.Text = ""
                RA.Pqy.SelectionLength = 0
                RA.Pqy.SelectionStart = 0
                RA.Pqy.Focus()
                If RA.ShowDialog = DialogResult.OK Then
                    Rs = RA.Pqy.Text
                    If Rs <> "" Then
                        ' The \b boundary keeps @Id from matching inside @IdClient. The lambda
                        ' evaluator inserts Rs literally, so a "$" in the value is not read as a
                        ' substitution pattern.
                        Text = Regex.Replace(Text, "@" & S & "\b", Function(M) Rs)
                    End If
                Else
                    Exit For
                End If
            Next
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Rewrites a column reference as ISNULL(col, default) = default, with the default chosen from
    ''' the column's SQL type. Any failure, such as a word with no "." reaching GetTypeColumn or no
    ''' word found, is swallowed and leaves the text unchanged.
    ''' </summary>
    Private Sub TSIsnull_Click(sender As Object, e As EventArgs) Handles TSIsnull.Click
        Try
            Dim Word As String = Nothing
            Dim StartWord As Integer
            Dim EndWord As Integer
            If (SelectionLength = 0) Then
                ' With no selection, the scan goes backward from the caret, first skipping
                ' trailing spaces and then stopping at the first space or "(". For "WHERE t.Col"
                ' with the caret at 11, it stops at index 5 and Word becomes "t.Col".
                Dim StartSearchWithText As Boolean = False
                For i = SelectionStart - 1 To 0 Step -1
                    If (Text(i) <> " ") And Not StartSearchWithText Then
                        StartSearchWithText = True
                    End If
                    If ({" ", "("}.Contains(Text(i))) And StartSearchWithText Then
                        StartWord = i
                        EndWord = SelectionStart
                        Word = (Text.Substring(i + 1, SelectionStart - i - 1)).Trim
                        Exit For
                    End If
                Next
            Else
                Word = SelectedText
                ' StartWord is one before the selection, so the Substring(0, StartWord + 1) below
                ' keeps everything up to the selection start in both branches.
                StartWord = SelectionStart - 1
                EndWord = StartWord + SelectionLength
            End If

            Dim TypeCol As String = GetTypeColumn(Word)
            ' bit, decimal* and int* types get 0 and *char* types get ''; any other type name is
            ' inserted as returned.
            If TypeCol = "bit" Or (TypeCol Like "decimal*") Or (TypeCol Like "int*") Then
                TypeCol = "0"
            End If
            If TypeCol Like "*char*" Then
                TypeCol = "''"
            End If

            Text = Text.Substring(0, StartWord + 1) & "ISNULL(" & Word & ", " & TypeCol & ") = " & TypeCol & Text.Substring(EndWord)
            ' With the caret at the end of the word, the text after it grows by 7 + 2 + 4 + 2 ×
            ' the default's length: 15 for "0" and 17 for "''". The caret therefore lands just
            ' after the inserted expression.
            SelectionStart = SelectionStart + 15 + If(TypeCol = "''", 2, 0)
            SelectionLength = 0
            Refresh()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Splits "prefix.column", resolves the prefix with GetTable, and reads DATA_TYPE by wrapping
    ''' SQL_GetColumn as a subquery filtered on COLUMN_NAME. Single quotes in the name are doubled.
    ''' </summary>
    Private Function GetTypeColumn(Word As String) As String
        Dim Tbl As String = GetTable(Word.Split(".")(0))
        Dim Sql As String = "SELECT R.DATA_TYPE FROM (" & SQL_GetColumn(Tbl) & " AND COLUMN_NAME = '" & Word.Split(".")(1).Trim.Replace("'", "''") & "') R"
        Dim TBL2 = Pold.GetDataScalar(Sql, False, False, 30000)
        Return TBL2
    End Function

    Private Sub TSDepedency_Click(sender As Object, e As EventArgs) Handles TSDepedency.Click
        Dim S As String = SelectedText
        ShowDepedency(S)
    End Sub


    ''' <summary>
    ''' Creates the search window on first use and reuses it afterwards. When it is hidden, it is
    ''' placed near the control's top-right corner and shown; otherwise its search text is selected
    ''' and it takes focus.
    ''' </summary>
    Public Sub ViewSearch(Word As String)
        If SearchForm Is Nothing Then
            SearchForm = New SearchReplace
        End If
        SearchForm.TxtSearch.Text = Word

        If Not SearchForm.Visible Then
            SearchForm.Top = Top + 10
            SearchForm.Left = Left + Width - SearchForm.Width - 50
            SearchForm.Show(Me)
        Else
            SearchForm.TxtSearch.SelectAll()
            SearchForm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' After confirmation, saves the current text in OldSQL so Sr_CancelReplace can restore it,
    ''' then replaces from position 0. The count reported is Find's count of the replacement word in
    ''' the resulting text.
    ''' </summary>
    Private Sub Sr_Replace(Word As String, Replace As String) Handles SearchForm.Replace
        If PolyMessage(Appli.App.Traduction("Etes-vous certain de vouloir remplacer le mot ") & Word & Appli.App.Traduction(" par ") & Replace, Appli.App.Traduction("Recherche & Remplace"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            OldSQL = Text
            Dim Res As Integer = Find(Word, 0, Replace)
            If Res = 0 Then
                RaiseEvent StInfos("Aucune occurence du mot " & Word & " dans le document.")
            Else
                RaiseEvent StInfos(Res.ToString & " occurence" & If(Res = 1, "", "s") & " du mot " & Word & " ont été remplacée" & If(Res = 1, "", "s") & " dans le document.")
            End If
        End If
    End Sub


    Private Sub Sr_Underline(Word As String, NextOccur As Boolean) Handles SearchForm.Underline
        Try
            Dim CurrentIndex As Integer = SelectionStart
            ' Searches from the caret, or one past it for a next occurrence, when a
            ' case-insensitive match exists there; otherwise it wraps to 0. For example, with the
            ' caret at 50, NextOccur set and no match from 51 on, the search restarts at the top.
            Dim Res As Integer = Find(Word, If(Text.IndexOf(Word, CurrentIndex + If(NextOccur, 1, 0), StringComparison.InvariantCultureIgnoreCase) = -1, 0, SelectionStart + If(NextOccur, 1, 0)))
            If Res = 0 Then
                RaiseEvent StInfos("Aucune occurence du mot " & Word & " dans le document.")
            Else
                RaiseEvent StInfos(Res.ToString & " occurence" & If(Res = 1, "", "s") & " du mot " & Word & " trouvée" & If(Res = 1, "", "s") & " dans le document.")
            End If
        Catch
        End Try
    End Sub

    Private Sub Sr_ClearUnderline() Handles SearchForm.ClearUnderline
        ' An empty word makes Find clear the selection highlight and return 0.
        Find("", 0)
    End Sub

    Private Sub Sr_CancelReplace() Handles SearchForm.CancelReplace
        ' Restores only once, since OldSQL is emptied. Because it goes through Text, the restore
        ' is itself recorded as an undo step.
        If OldSQL <> "" Then
            Text = OldSQL
            OldSQL = ""
        End If
    End Sub

    Private Sub Sr_Closed(sender As Object, e As EventArgs) Handles SearchForm.Closed
        Sr_ClearUnderline()
    End Sub

    Private Sub Sr_FormClosed(sender As Object, e As FormClosedEventArgs) Handles SearchForm.FormClosed
        ' Dropping the reference makes ViewSearch build a fresh window next time.
        SearchForm = Nothing
    End Sub

    Public Sub Cut()
        If SelectedText <> "" Then
            ' Internal text uses bare CR, so line breaks are widened to CRLF for other
            ' applications.
            CopyToClipboard(SelectedText.Replace(vbCr, vbCrLf))
            Text = _Text.Substring(0, SelectionStart) & _Text.Substring(SelectionStart + _SelectionLength)
            _SelectionLength = 0
            Refresh()
        End If
    End Sub

    Public Sub Copy()
        If SelectedText <> "" Then
            CopyToClipboard(SelectedText.Replace(vbCr, vbCrLf))
        End If
    End Sub

    Public Sub Paste()
        ' Clipboard CRLF and LF-style breaks are folded to CR so offsets match _Text. The Tps
        ' timer and the _ViewTextCursor flag are suspended while the text changes.
        Dim S As String = My.Computer.Clipboard.GetText
        If S <> "" Then
            Tps.Stop()
            _ViewTextCursor = False
            S = S.Replace(vbCrLf, vbCr)
            Text = TextBeforeSelection & S & TextAfterSelection
            SelectionLength = 0
            ' The Text setter leaves SelectionStart alone, so adding S.Length puts the caret after
            ' the pasted text. For example, a caret at 4 and a paste of "ab"+CRLF+"cd" (5 chars
            ' after folding) give a caret at 9.
            SelectionStart = SelectionStart + S.Length
            _ViewTextCursor = True
            ShowSelectionStart()
            Tps.Start()
        End If
    End Sub

    ''' <summary>
    ''' Stores the search term in _Find. With a replacement, it first replaces and then searches for
    ''' the replacement instead. It selects the first case-insensitive match at or after StartSearch
    ''' and scrolls to it, then returns the number of case-insensitive matches in the whole text.
    ''' Regex.Escape makes characters such as "." or "(" match literally.
    ''' </summary>
    Public Function Find(Word As String, StartSearch As Integer, Optional ReplaceWord As String = Nothing) As Integer
        _Find = Word
        If ReplaceWord <> "" Then
            ' String.Replace here is case-sensitive, while the search and the count below ignore
            ' case.
            Text = Text.Substring(0, If(StartSearch = 0, 0, StartSearch - 1)) & Text.Substring(StartSearch).Replace(_Find, ReplaceWord)
            _Find = ReplaceWord
        End If
        Dim Index As Integer
        If _Find = "" Then
            SelectionLength = 0
        Else
            Index = Text.IndexOf(_Find, StartSearch, StringComparison.InvariantCultureIgnoreCase)
            If Index >= 0 Then
                SelectionStart = Index
                _SelectionStartMouseDown = Index
                SelectionLength = _Find.Length
            End If
        End If
        ShowSelectionStart()
        Refresh()

        Dim iRes As Integer
        If _Find = "" Then
            iRes = 0
        Else
            Dim Reg As New Regex(Regex.Escape(_Find), RegexOptions.IgnoreCase)
            Index = Reg.Matches(Text).Count
            iRes = Index
        End If
        Return iRes
    End Function


    Public Sub Undo()
        If UndoList.Count <> 0 Then
            ' The current state goes onto RedoList before the snapshot is restored. _OnUndoRedo
            ' stops the Text setter from pushing the restore back onto UndoList.
            Dim Info As TextChangeInfo = UndoList.Pop
            RedoList.Push(New TextChangeInfo(_Text, SelectionStart, SelectionLength, VS.Value, HS.Value))
            _OnUndoRedo = True
            Text = Info.Text
            SelectionStart = Info.SelectionStart
            SelectionLength = Info.SelectionLength
            VS.Value = Info.VSValue
            HS.Value = Info.HSValue
            If Pqe IsNot Nothing Then Pqe.TSRedoT.Enabled = True : Pqe.TSUndoT.Enabled = UndoList.Count > 0
            _OnUndoRedo = False
            Refresh()
        End If
    End Sub

    Public Sub Redo()
        If RedoList.Count <> 0 Then
            Dim Info As TextChangeInfo = RedoList.Pop
            ' Mirror of Undo: the current state is saved for Undo before the redo snapshot is
            ' applied.
            UndoList.Push(New TextChangeInfo(_Text, SelectionStart, SelectionLength, VS.Value, HS.Value))
            _OnUndoRedo = True
            Text = Info.Text
            SelectionStart = Info.SelectionStart
            SelectionLength = Info.SelectionLength
            VS.Value = Info.VSValue
            HS.Value = Info.HSValue
            If Pqe IsNot Nothing Then Pqe.TSUndoT.Enabled = True : Pqe.TSRedoT.Enabled = RedoList.Count > 0
            _OnUndoRedo = False
            Refresh()
        End If
    End Sub

    Public Sub SelectAll()
        ' Hides LB before selecting. The length is set first, and the later SelectionStart
        ' assignment does not change it.
        LB.Visible = False
        SelectionLength = Text.Length
        SelectionStart = 0
        Refresh()
    End Sub

    ''' <summary>
    ''' Scrolls just enough to keep the caret visible, horizontally by its tab-expanded column and
    ''' vertically by the row of the selection end.
    ''' </summary>
    Public Sub ShowSelectionStart()
        If Not (VS.Visible = False And HS.Visible = False) Then
            Dim Val As Integer = HS.Value
            Dim length As Integer
            Dim Current As Integer
            If SelectionLength < 10 Then
                length = SelectionLength
            Else
                length = 10
            End If
            Current = GetColumnWithTab(CurrentLine, GetColumnIndex(SelectionStart))
            ' Visible columns equal the text width over the char step, minus the vertical
            ' scrollbar in columns, minus up to 10 selected chars. For example, width 800, margin
            ' 40, step 8 and a 16-px bar give 95 - 2 = 93. A caret at column 120 from HS 0 then
            ' scrolls to 120 - 93 + 2 = 29.
            Dim iMax As Integer = (Width - _Marge) / _StepFont - (If(VS.Visible, VS.Width / _StepFont, 0)) - length
            If Current - Val > iMax Then
                Val += Current - Val - iMax + SelectionLength + 2
            ElseIf Val > Current Then
                Val = Current
            End If
            ' A target outside the scrollbar's range is ignored, so the position stays unchanged.
            If Val <> HS.Value And Val >= HS.Minimum And Val <= HS.Maximum Then
                HS.Value = Val
            End If

            Val = VS.Value
            Current = GetRowIndex(SelectionStart + SelectionLength)
            ' Visible rows equal the height over the line height, minus the rows hidden by the
            ' horizontal bar, minus one.
            iMax = Height / LineHeight - (If(HS.Visible = True, Math.Ceiling(HS.Height / LineHeight), 0)) - 1
            If Current - Val > iMax Then
                Val += Current - Val - iMax
            ElseIf Val > Current Then
                Val = Current
            End If
            If Val <> VS.Value And Val >= VS.Minimum And Val <= VS.Maximum Then
                VS.Value = Val
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same horizontal scrolling as ShowSelectionStart, applied to a given column and line, with no
    ''' allowance for selection length. A line number past the last line does nothing.
    ''' </summary>
    Public Sub ShowColumn(Column As Integer, LineNumber As Integer)
        Dim Val As Integer = HS.Value
        If LineNumber <= Lines.Length - 1 Then
            Column = GetColumnWithTab(Lines(LineNumber), Column)
            Dim iMax As Integer = (Width - _Marge - (If(VS.Visible, VS.Width, 0))) / _StepFont
            If Column - Val > iMax Then
                Val += Column - Val - iMax + 2
            ElseIf Val > Column Then
                Val = Column
            End If
            If Val <> HS.Value And Val >= HS.Minimum And Val <= HS.Maximum Then
                HS.Value = Val
            End If
        End If
    End Sub

    Public Property Text As String
        Set(value As String)
            ' While IsReadOnly is set, every assignment is ignored, which blocks all editing
            ' commands that go through Text. Nothing becomes "", and CRLF and LF are normalized to
            ' CR.
            If Not IsReadOnly Then
                If value = Nothing Then
                    value = ""
                End If
                value = value.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
                ' A snapshot of the previous state is pushed only for a real change outside
                ' undo/redo, so assigning the same text (as Zoom does) recalculates and repaints
                ' without an undo entry.
                If value <> _Text And Not _OnUndoRedo Then
                    UndoList.Push(New TextChangeInfo(_Text, SelectionStart, SelectionLength, VS.Value, HS.Value))
                    If Pqe IsNot Nothing Then
                        Pqe.TSUndoT.Enabled = True
                    End If
                End If
                _Text = value


                Dim maxLengthOfLine As Integer = 0
                For Each Line As String In Lines
                    If Line.Length > maxLengthOfLine Then maxLengthOfLine = Line.Length
                Next
                ' HS.Maximum is the longest line in raw characters and VS.Maximum is the last line
                ' index.
                HS.Maximum = maxLengthOfLine
                VS.Maximum = Lines.Count - 1
                Try
                    Dim D As Integer
                    ' Until a LineHeight is set, the page size falls back to 10 rows. Any failure
                    ' while setting LargeChange is ignored.
                    If LineHeight = 0 Then D = 10 Else D = Height / LineHeight - 1
                    VS.LargeChange = D
                Catch
                End Try
                Refresh()
            End If
        End Set
        Get
            Return _Text
        End Get
    End Property


    Public Property LineHeight As Single
        Set(value As Single)
            _LineHeight = value
        End Set
        Get
            Return _LineHeight
        End Get
    End Property

    Public Property Zoom As Single
        Set(value As Single)
            ' A zoom of 0 is treated as 1. Font, margin, char step and padding are rescaled from
            ' their base values, and the line height is measured on "A".
            If value = 0 Then
                value = 1
            End If
            _Zoom = value
            _Font = New Font(_FontName, _FontSize * _Zoom)
            _Marge = _BaseMarge * _Zoom
            _StepFont = _BaseStepFont * _Zoom
            _Padding = _BasePadding * _Zoom
            LineHeight = GetSizeString("A", _Font, 100, Sfc, Nothing).Height
            ' Reassigning the same text reruns the scrollbar sizing for the new metrics.
            Text = Text
        End Set
        Get
            Return _Zoom
        End Get
    End Property

    Public ReadOnly Property CurrentLineNumber As Integer
        Get
            Return FirstSelectedRow
        End Get
    End Property

    Public ReadOnly Property Lines As String()
        Get
            ' Empty text gives one empty line, and a trailing CR gives an empty last line.
            Return Text.Split(vbCr)
        End Get
    End Property

    Public ReadOnly Property CurrentLine As String
        Get
            Return Lines(CurrentLineNumber)
        End Get
    End Property

    Public ReadOnly Property LineCount
        Get
            ' Reports 0 for empty text, whereas Lines.Length would report 1.
            If Text = "" Then
                Return 0
            Else
                Return Lines.Length
            End If
        End Get
    End Property

    Public Property SelectionStart As Integer
        Set(value As Integer)
            ' Clamps to the range 0 to Text.Length. It then fills _IPar with {row, column} of the
            ' bracket at the caret and {row, column} of its partner, using -1 for the partner's
            ' side when no match exists.
            If value < 0 Then value = 0
            If value > Text.Length Then
                value = Text.Length
            End If
            _SelectionStart = value
            _ReturnSelectionStart = _SelectionStart
            _IPar = Nothing
            Dim Nb As Integer

            If Text.Length - 1 >= SelectionStart Then
                If Text.Substring(SelectionStart, 1) = "(" Then 'Parenthèse ouvrante
                    ' A "(" at the caret is matched by scanning forward with a depth count. For
                    ' "f(a(b))" with the caret at 1, the depth reaches 0 at index 6.
                    For i = SelectionStart To Text.Length - 1
                        If Text(i) = "(" Then
                            Nb += 1
                        ElseIf Text(i) = ")" Then
                            Nb -= 1
                        End If
                        If Nb = 0 Then
                            ' Me(row) is the default property GetFirstIndexOfLine, so subtracting
                            ' it turns an offset into a column.
                            _IPar = {Me.CurrentLineNumber, SelectionStart - Me(Me.CurrentLineNumber), GetRowIndex(i), i - Me(GetRowIndex(i))}
                            Exit For
                        End If
                    Next
                    If _IPar Is Nothing Then
                        _IPar = {Me.CurrentLineNumber, SelectionStart - Me(Me.CurrentLineNumber), -1, -1}
                    End If
                End If
            End If

            If SelectionStart >= 2 Then
                ' A ")" just before the caret is matched by scanning backward. If the caret also
                ' sits before a "(", this result replaces the forward one.
                If Text.Substring(SelectionStart - 1, 1) = ")" Then
                    For i = SelectionStart - 1 To 0 Step -1
                        If Text(i) = ")" Then
                            Nb += 1
                        ElseIf Text(i) = "(" Then
                            Nb -= 1
                        End If
                        If Nb = 0 Then
                            _IPar = {Me.CurrentLineNumber, SelectionStart - 1 - Me(Me.CurrentLineNumber), GetRowIndex(i), i - Me(GetRowIndex(i))}
                            Exit For
                        End If
                    Next
                    If _IPar Is Nothing Then
                        ' An unmatched ")" leaves the first pair at -1 and puts its own position
                        ' in the second pair.
                        _IPar = {-1, -1, Me.CurrentLineNumber, SelectionStart - 1 - Me(Me.CurrentLineNumber)}
                    End If
                End If
            End If
            RaiseEvent SelectionChanged(FirstSelectedRow, FirstSelectedColumn, _SelectionStart)
        End Set
        Get
            Return _SelectionStart
        End Get
    End Property

    Public Property SelectionLength As Integer
        Set(value As Integer)
            ' Clamps to the range 0 to Text.Length. A zero length resets _StartShift to -1 and
            ' _LengthShift to 0.
            _SelectionLength = value
            If _SelectionLength < 0 Then _SelectionLength = 0
            If _SelectionLength > Text.Length Then _SelectionLength = Text.Length


            If _SelectionLength = 0 Then
                _StartShift = -1
                _LengthShift = 0
            End If
        End Set
        Get
            If SelectionLength > Text.Length Then Return Text.Length
            Return _SelectionLength
        End Get
    End Property

    Default Public ReadOnly Property GetFirstIndexOfLine(LineNumber As Integer) As Integer
        Get
            If LineNumber < 0 Then LineNumber = 0
            If LineNumber > LineCount - 1 Then LineNumber = LineCount - 1
            Dim M As Integer = 0, i As Integer = 0
            For Each le In Lines
                If i >= LineNumber Then Exit For
                M += le.Length + 1 '1 for CR
                i += 1
            Next
            Return M
        End Get
    End Property

    Public ReadOnly Property TextBeforeSelection As String
        Get
            Return Text.Substring(0, SelectionStart)
        End Get
    End Property

    Public ReadOnly Property TextAfterSelection As String
        Get
            ' Returns "" once the selection end reaches the last char's index. For example, length
            ' 10 with start 3 and length 7 gives "", while start 9 with length 0 still returns the
            ' final character.
            If SelectionStart + SelectionLength > Text.Length - 1 Then Return ""
            Return Text.Substring(SelectionStart + _SelectionLength)
        End Get
    End Property

    Public Property SelectedText As String
        Set(value As String)
            ' Replaces the selection and then selects the inserted text, because the start is
            ' unchanged.
            Text = TextBeforeSelection & If(value = Nothing, "", value) & TextAfterSelection
            SelectionLength = value.Length
        End Set
        Get
            ' Reading can move SelectionStart back onto the last character, which also raises
            ' SelectionChanged. A selection running past the end is truncated.
            If SelectionStart > Text.Length - 1 Then
                SelectionStart = Text.Length - 1
            End If
            If SelectionStart + SelectionLength > Text.Length Then
                Return Text.Substring(SelectionStart, Text.Length - SelectionStart)
            End If
            Return Text.Substring(SelectionStart, SelectionLength)
        End Get
    End Property

    Public ReadOnly Property GetPointOfCurrentPosition As Point
        Get
            ' Pixel position of the selection start from its raw column and row, relative to the
            ' scroll offsets; tabs are not expanded here.
            Return New Point((FirstSelectedColumn - HS.Value) * _StepFont + _Marge, (FirstSelectedRow - VS.Value) * LineHeight)
        End Get
    End Property

    Public ReadOnly Property GetPointOfColumn(ColumnNumber As Integer) As Point
        Get
            ' A column scrolled off to the left is drawn at the margin.
            Return New Point(((If(ColumnNumber < HS.Value, 0, ColumnNumber - HS.Value)) * _StepFont) + _Marge, (FirstSelectedRow - VS.Value) * LineHeight)
        End Get
    End Property

    Private ReadOnly Property FirstSelectedRow As Integer
        Get
            Return GetRowIndex(SelectionStart)
        End Get
    End Property

    Private ReadOnly Property LastSelectedRow As Integer
        Get
            Return GetRowIndex(_SelectionStart + _SelectionLength)
        End Get
    End Property

    ''' <summary>
    ''' Walks the lines, adding length + 1 for each CR. An offset exactly after a CR belongs to the
    ''' next row: in "ab"+CR+"cd", offset 3 gives row 1 and offset 2 gives row 0. Offsets past the
    ''' end give 0.
    ''' </summary>
    Private Function GetRowIndex(Index As Integer) As Integer
        Dim i As Integer = 0
        Dim N As Integer = 0
        For Each le In Lines
            N += le.Length + 1 '1 for CR
            If N = Index Then
                Return i + 1 'On revoie le début de la ligne suivante
            ElseIf N >= Index Then
                Return i
            End If
            i += 1
        Next
        Return 0
    End Function

    Private ReadOnly Property FirstSelectedColumn As Integer
        Get
            Return GetColumnIndex(SelectionStart)
        End Get
    End Property

    Private ReadOnly Property LastSelectedColumn As Integer
        Get
            Return GetColumnIndex(SelectionStart + SelectionLength)
        End Get
    End Property

    ''' <summary>
    ''' Snapshots pushed by the Text setter, Undo and Redo. Each TextChangeInfo holds the text,
    ''' selection and both scroll values, so a restore also puts the view back.
    ''' </summary>
    Public ReadOnly Property UndoList As Stack(Of TextChangeInfo)
        Get
            Return _UndoList
        End Get
    End Property

    Public ReadOnly Property RedoList As Stack(Of TextChangeInfo)
        Get
            Return _RedoList
        End Get
    End Property

    Public Structure TextChangeInfo
        Public Text As String
        Public SelectionStart As Integer
        Public SelectionLength As Integer
        Public VSValue As Integer
        Public HSValue As Integer

        Public Sub New(_Text As String, _SelectionStart As Integer, _SelectionLength As Integer, _VSValue As Integer, _HSValue As Integer)
            Text = _Text
            SelectionStart = _SelectionStart
            SelectionLength = _SelectionLength
            VSValue = _VSValue
            HSValue = _HSValue
        End Sub
    End Structure

    ''' <summary>
    ''' Column of an offset within its line, using the same walk as GetRowIndex. In "ab"+CR+"cd",
    ''' offset 3 gives 0 and offset 4 gives 4 - 3 = 1.
    ''' </summary>
    Private Function GetColumnIndex(index As Integer) As Integer
        Dim i As Integer = 0
        For Each le In Lines
            i += le.Length + 1 '1 for CR
            If i = index Then Return 0
            If i > index Then
                Return index - (i - le.Length - 1)
            End If
        Next
        Return 0
    End Function

#Region "Special"

    Private Sub Ts_ScriptUpdate_Click(sender As Object, e As EventArgs) Handles Ts_ScriptUpdate.Click
        ' A one-row list acts as a confirmation. The resource suffix is "PR" when the database
        ' name starts with "SQPR" and "PX" otherwise, and the loaded script replaces the whole
        ' text as one undoable step.
        Dim Pl As New PolyList(Nothing)
        Pl.LoadData("SELECT 'Factur-x' Désignation")
        If Pl.ShowDialog() = DialogResult.OK Then
            Dim V As String = If(Pold.Database.StartsWith("SQPR", StringComparison.CurrentCultureIgnoreCase), "PR", "PX")

            Text = General.GetStringOfResource($"Factur_x_{V}.SQL")
            Refresh()
        End If
    End Sub

#End Region

    Public Property IsReadOnly As Boolean
        Set(value As Boolean)
            _IsReadOnly = value
        End Set
        Get
            Return _IsReadOnly
        End Get
    End Property

    Public Property IsXmlData As Boolean
        Set(value As Boolean)
            ' Reloads the special-character table through LoadSpecialChar and repaints.
            _IsXmlData = value
            LoadSpecialChar()
            Refresh()
        End Set
        Get
            Return _IsXmlData
        End Get
    End Property

    ''' <summary>
    ''' Holds a pair of delimiter strings together with the brush they are associated with.
    ''' </summary>
    Private Structure StOfSpecialChar
        Dim FirstChar As String
        Dim EndChar As String
        Dim ForeColor As SolidBrush

        Sub New(_FirstChar As String, _EndChar As String, _ForeColor As SolidBrush)
            FirstChar = _FirstChar
            EndChar = _EndChar
            ForeColor = _ForeColor
        End Sub
    End Structure

End Class
