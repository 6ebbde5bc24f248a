' Applies the entry chosen in the suggestion list LB to the editor text, and handles the context
' menu. ValidList reshapes LB.Result according to LB.Tag (columns, tables, procedures, functions,
' SQL words, config names, auto lists) and may query the database through Pold for object IDs or
' parameter names. It splices the result in at StartIndexList + StartIndexListDecal, then hands
' off to Parenthese, Multiple, LoadList or AnalyseLastWord, which can open the next list. The Tps
' timer is stopped while the text is rewritten and restarted on each exit path after that point.
' Cmnu_Opening enables menu items from the selection and a SysObjects lookup, and
' MoveIntoParenthese and CatchWordMenu work out caret or word positions from raw text scans.
Option Explicit On

Imports System.ComponentModel
Imports SQPZFunctions

Partial Public Class PolyQuery
    Inherits System.Windows.Forms.UserControl

#Region "Liste de proposition"

    ''' <summary>
    ''' Called when a key confirms the list; KeyData decides both whether the list is accepted and
    ''' which character, if any, is typed after the inserted text.
    ''' </summary>
    Private Sub ValidList(KeyData As Keys)

        Dim LastLine As String = CurrentLine
        Dim KeyChar As String = GetAsciiCharacter(KeyData)
        ' NbTab counts the tab characters in the current line (number of split parts minus one);
        ' it is used later to indent each extra inserted line.
        Dim NbTab As Short = CType(LastLine.ToString.Split(ControlChars.Tab).Length - 1, Short)

        ' 17= Ctrl 
        If KeyData = Keys.ControlKey And IsLastWord("}", -1) = False Then Exit Sub
        ' Like the Ctrl check above, = only confirms the list when IsLastWord reports "}";
        ' otherwise the sub exits before LB is hidden, so the list stays open.
        If KeyData = Keys.Oemplus And IsLastWord("}", -1) = False Then Exit Sub

        ' Enter and Tab only confirm the choice; they are not inserted after it.
        If KeyData = Keys.Enter Or KeyData = Keys.Enter Or KeyData = Keys.Tab Then KeyChar = String.Empty

        LB.Visible = False

        ' All line breaks are reduced to a single CR so the multi-line branch below can split on
        ' one character.
        Dim NewText As String = LB.Result.Replace(vbCrLf, Chr(13)).Replace(vbLf, Chr(13))

        Dim Sel1, Sel2 As Integer
        Dim CurrentChar As String

        ' Si la liste est une liste de colonne et contient plusieurs valeurs
        If NewText.Contains(ControlChars.Cr) Then
            Dim Trouve() As String = NewText.Split(ControlChars.Cr)
            ' Cpt is the column where the list started within the current line, found by
            ' subtracting Me(CurrentLineNumber) from the absolute replacement start.
            Dim Cpt As Short = CType(StartIndexList + StartIndexListDecal - Me(CurrentLineNumber), Short)
            Dim SepBeforeColumn As Short = CType(LastLine.Substring(0, Cpt).Split(ControlChars.Tab).Length - 1, Short)
            ' Each tab before that column is widened to _VbTabSpace characters. With _VbTabSpace =
            ' 4, an offset of 10 and one tab before it, Cpt = 13, dbl1 = 3, and each extra line is
            ' prefixed with 3 tabs and 1 space so it lines up under the first item.
            Cpt += CType(SepBeforeColumn * (_VbTabSpace - 1), Short)
            Dim dbl1 As Short = CType(System.Math.Floor(Cpt / _VbTabSpace), Short)
            NewText = Trouve(0).TrimEnd & ControlChars.Cr
            For i As Short = 1 To CType(Trouve.Length - 1, Short)
                NewText &= New String(ControlChars.Tab, dbl1) & New String(Chr(32), CType(Cpt - (dbl1 * _VbTabSpace), Short)) & Trouve(i).TrimEnd.Replace(ControlChars.Cr, "") & ControlChars.Cr
            Next
            ' Drops the CR left after the last item.
            NewText = NewText.Substring(0, NewText.Length - 1)
        End If

        ' Stops the timer and hides the caret during the rewrite; Tps.Start at each later exit
        ' undoes this.
        Tps.Stop()
        _ViewTextCursor = False

        Refresh()

        ' With nothing chosen, only the confirming key is inserted at the caret (a line feed is
        ' skipped) and the caret moves past it.
        If NewText = "" Then
            If KeyChar <> ControlChars.Lf Then NewText &= KeyChar
            Text = Text.Substring(0, SelectionStart) & NewText & TextAfterSelection
            SelectionStart += KeyChar.Length
            Tps.Start()
            Exit Sub
        Else

            ' Lines after the first get NbTab tabs in front, so a multi-line result keeps the
            ' indentation of the current line.
            If NbTab > 0 Then
                Dim SeparatorString As String = ""
                Dim Splitstring() As String = NewText.Split(ControlChars.Lf)
                For Each m As String In Splitstring
                    If SeparatorString = "" Then
                        SeparatorString = m & ControlChars.Lf
                    Else
                        SeparatorString &= vbTab.PadLeft(NbTab, vbTab) & m & ControlChars.Lf
                    End If

                Next

                If SeparatorString <> "" Then NewText = SeparatorString.Substring(0, SeparatorString.Length - 1)
            End If

            ' 1. recherche si le phraseur existe dans la base polymorphe
            Dim ExecutePhraseur As Boolean = True
            ' Looks the chosen name up in sysobjects; a positive ID means it names an existing
            ' database object. Quotes are doubled so the name stays inside the SQL literal.
            Dim IdPhraseur As Integer = CType(Pold.GetDataScalar("SELECT ID FROM dbo.sysobjects WHERE NAME = '" + NewText.Replace("'", "''") + "'", False, False, 30000), Integer)

            ' rapport d'erreur concernant un phraseur
            If IdPhraseur > 0 And (LastLine.ToUpper.StartsWith("ALTER VIEW ") Or
                                   LastLine.ToUpper.StartsWith("ALTER PROCEDURE ") Or
                                   LastLine.ToUpper.StartsWith("ALTER FUNCTION ") Or
                                   LastLine.ToUpper.StartsWith("ALTER TRIGGER ")) Then

                ' On an ALTER VIEW/PROCEDURE/FUNCTION/TRIGGER line, an existing object is reported
                ' through the ALTER event and no text is inserted.
                RaiseEvent ALTER("ALTER", IdPhraseur, NewText, True)

            Else

                ' For the SQL word list the replacement starts one character earlier, so that
                ' character is replaced along with the typed word.
                If LB.Tag = "SQLWordList" Then StartIndexList -= 1

                Dim Separator As String = ", "

                If IsLastWord(".", -1) Then
                    Try
                        ' When the word before the caret ends with ".", the alias prefix is reused
                        ' for every extra selected item. For "SELECT a." this gives the separator
                        ' ", a."; if no space is found, the Substring call throws and ", " is
                        ' kept.
                        Separator = Text.Substring(Text.Replace(ControlChars.Cr, Chr(32)).Replace(ControlChars.Lf, Chr(32)).Replace(ControlChars.Tab, Chr(32)).Substring(0, StartIndexList).LastIndexOf(Chr(32)))
                        Separator = "," & If({vbCr, vbLf, vbTab}.Contains(Separator.Substring(0, 1)), Chr(32), "") & Separator.Substring(0, Separator.IndexOf(".")) & "."
                        Separator = Separator.Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, "").Replace(ControlChars.Tab, "")

                    Catch

                    End Try
                End If

                ' A "|" in the result means several entries were selected in the list.
                If NewText.Contains("|") Then

                    If LB.Tag = "COL" Or LB.Tag = "T" Then
                        Dim m As String = ""
                        For Each MtchCol As String In NewText.Split("|")
                            If MtchCol.Contains(Chr(32)) Then
                                m &= "[" & MtchCol & "]"
                            Else
                                m &= MtchCol
                            End If
                            m &= Separator
                        Next
                        ' Cuts the result just after the last comma. For "a|b" with ", " this
                        ' builds "a, b, " and keeps "a, b,".
                        NewText = m.Substring(0, m.LastIndexOf(",") + 1)
                        ' Clearing ExecutePhraseur sends the KeyChar step below to the branch that
                        ' doubles quotes.
                        ExecutePhraseur = False
                    ElseIf LB.Tag = "UPDATE(" Then
                        Dim m As String = ""
                        For Each MtchCol As String In NewText.Split("|")
                            If MtchCol.Contains(Chr(32)) Then
                                m &= "[" & MtchCol & "]"
                            Else
                                m &= MtchCol
                            End If
                            m &= ") OR UPDATE("
                        Next
                        ' For "a|b" this builds "a) OR UPDATE(b) OR UPDATE(" and cuts it to "a) OR
                        ' UPDATE(b"; the ")" appended further down closes the last call.
                        NewText = m.Substring(0, m.LastIndexOf("OR UPDATE(") - 2)
                    ElseIf LB.Tag = "__Link__" Then
                        NewText = NewText.Replace("|", vbCrLf)
                    Else
                        ' Other multi-selections are simply joined with the separator.
                        NewText = NewText.Replace("|", Separator)
                    End If

                ElseIf (LB.Tag = "COL" Or LB.Tag = "T") AndAlso (NewText.Contains(" ") Or
                            NewText.Contains("°") Or
                            NewText.Contains("-") Or
                            NewText.Contains("\") Or
                            NewText.Contains("/") Or
                            NewText.Contains("*") Or
                            NewText.Contains("$") Or
                            NewText.Contains("€") Or
                            NewText.Contains("&") Or
                            NewText.Contains("@") Or
                            NewText.Contains("'") Or
                            NewText.Contains("?") Or
                            NewText.Contains(".")) Then

                    ' A single column or table name holding a space or one of these symbols is
                    ' wrapped in brackets so it stays one identifier.
                    NewText = "[" & NewText & "]"

                End If

                If LB.Tag = "SQLWordList" Then

                    ' FnSQL supplies an argument template for known functions. Sel2 is the
                    ' position just after the inserted "(", and Sel1 the length of the first
                    ' argument, which is selected afterwards.
                    If FnSQL.Contains(NewText) Then
                        Dim Add As String = "(" + FnSQL(NewText)
                        Sel2 = StartIndexList + StartIndexListDecal + NewText.Length + 1

                        If Add = "()" Then
                            Sel1 = 0
                        Else
                            If Add.IndexOf(",") = -1 Then
                                ' For the template "(expr)" IndexOf(")") is 5, so Sel1 = 4, the
                                ' length of "expr"; for "(a, b)" IndexOf(",") is 2, so Sel1 = 1.
                                Sel1 = Add.ToString.Substring(1, Add.IndexOf(")")).Length - 1
                            Else
                                Sel1 = Add.ToString.Substring(1, Add.IndexOf(",")).Length - 1
                            End If
                        End If

                        NewText &= Add

                    End If

                ElseIf LB.Tag = "#" Then

                    NewText &= "#"

                ElseIf LB.Tag = "UPDATE(" Then

                    NewText &= ")"

                ElseIf KeyData <> Keys.OemPeriod And KeyData <> (Keys.Shift Or Keys.OemPeriod) And KeyData <> Keys.Oemplus And KeyData <> Keys.ControlKey Then

                    ' Walks back from the caret. An unclosed "{" gets its "}" added, plus a
                    ' closing quote when the brace was opened right after a quote.
                    For Selc As Integer = SelectionStart - 1 To 0 Step -1 ' on boucle sur le TEXTE globale

                        CurrentChar = Text.Substring(Selc, 1)

                        If CurrentChar = "{" And Not NewText.EndsWith(":") Then
                            NewText &= "}"

                            If Selc > 0 Then
                                If Text.Substring(Selc - 1, 1) = "'" Then NewText &= "'"
                            End If
                            Exit For
                        Else

                            ' The scan stops at separator characters other than "." and space, or
                            ' at a quote, "]" or "}", so it only looks at the current token.
                            If (Sep.Contains(CType(CurrentChar, Char)) And CurrentChar <> "." And CurrentChar <> Chr(32)) Or CurrentChar = "'" Or CurrentChar = "]" Or CurrentChar = "}" Then
                                Exit For
                            End If
                        End If

                    Next
                End If

                ' dans le cas d'une fonction(), mettre une parenthèse
                If LB.Tag = "SQLWordList" And Sel2 = 0 Then
                    ' _MagentaList is pipe-delimited, so the name is wrapped in pipes to match
                    ' whole entries; those functions get "()" unless the name is USER.
                    If _MagentaList.Contains("|" + NewText.ToUpper + "|") And NewText.ToUpper <> "USER" Then NewText &= "()"
                End If

                ' colonne de procédure
                If LB.Tag = "PR" Or LB.Tag = "FN" Then

                    ' Procedures are followed by a space and functions by "(", and Sel2 marks
                    ' where the parameter list starts.
                    NewText &= If(LB.Tag = "PR", Chr(32), "(")
                    Sel2 = StartIndexList + StartIndexListDecal + NewText.Length
                    ' For these config helpers only an opening quote is added, and AnalyseLastWord
                    ' takes over from inside it.
                    If {"getconfig(", "getparameter(", "setconfig "}.Contains(NewText.ToLower) Then

                        NewText &= "'"
                        Text = Text.Substring(0, StartIndexList + StartIndexListDecal) & NewText & TextAfterSelection
                        SelectionStart = StartIndexList + StartIndexListDecal + NewText.Length
                        AnalyseLastWord(KeyData)
                        Tps.Start()
                        Exit Sub
                    End If

                    ' Lists the routine's named parameters so they can be typed in as "p1, p2";
                    ' Sel1 gets the length of the first so that it ends up selected.
                    Dim Dt As DataTable = Pold.GetDataQuery("SELECT PARAMETER_NAME FROM INFORMATION_SCHEMA.PARAMETERS WHERE SPECIFIC_NAME = '" + LB.Result.ToString.Replace("'", "''") + "' AND ISNULL(PARAMETER_NAME,'') <> ''", Nothing, False, False, True, Nothing, 30000, False, False)
                    If Not Dt Is Nothing Then
                        For Each Row As DataRow In Dt.Rows
                            NewText += Row(0) + ", "
                            If Sel1 = 0 Then Sel1 = Row(0).ToString.Length
                        Next
                        NewText = NewText.Trim
                        ' Removes the comma left by the last ", " once Trim has removed its space.
                        NewText = NewText.Remove(NewText.Length - 1, 1)
                        If LB.Tag = "FN" Then NewText &= ")"
                    End If

                End If

                NewText.IndexOfAny(Sep)

                With NewText

                    ' For these style tokens the confirming key is dropped.
                    If {"BackColor__", "ForeColor__", "Hidden__", "__Hidden__Group__", "ReadOnly__", "ProgressBar__", "__Flashing"}.Contains(.ToString) Then KeyChar = ""

                    ' In the usual case the confirming key is appended, except after a result
                    ' ending in ":".
                    If Not {"Config", "Parameter", "SetConfig"}.Contains(CStr(LB.Tag)) And LB.Tag.ToString.StartsWith("__AutoList__") = False And ExecutePhraseur = True Then
                        NewText &= If(.EndsWith(":"), "", KeyChar)
                    ElseIf {"Config", "Parameter", "SetConfig"}.Contains(CStr(LB.Tag)) Then
                        ' Config-type lists close the quoted argument, adding ")" as well unless
                        ' the tag is SetConfig.
                        NewText = .Replace("'", "''") & "'" & If(LB.Tag = "SetConfig", "", ")") & KeyChar
                    Else

                        If LB.Tag.ToString.StartsWith("__AutoList__") Then
                            NewText = NewText.Replace(", ", ",")
                            ' The tag text after its 12-character "__AutoList__" prefix is
                            ' appended as a suffix; "a, b" with suffix "')" becomes "a','b')".
                            NewText = NewText.Replace(",", "','") & CStr(LB.Tag).Substring(12) & KeyChar
                        Else
                            NewText = .Replace("'", "''") & KeyChar
                        End If

                    End If

                End With

                NewText = NewText.Replace(ControlChars.Lf, "")
                Try

                    ' When the text after the caret already begins with the last three (or two)
                    ' characters of the result, they are dropped so they are not doubled. A result
                    ' shorter than three characters makes Substring throw, and the catch leaves it
                    ' unchanged.
                    If TextAfterSelection.StartsWith(NewText.Substring(NewText.Length - 3)) Then
                        NewText = NewText.Substring(0, NewText.Length - 3)
                    ElseIf TextAfterSelection.StartsWith(NewText.Substring(NewText.Length - 2)) Then
                        NewText = NewText.Substring(0, NewText.Length - 2)
                    ElseIf TextAfterSelection.StartsWith(NewText.Substring(NewText.Length - 1)) Then
                    End If

                Catch

                End Try

                ' After INSERT a "(" is added, and the column list of the chosen table is opened
                ' below.
                If IsLastWord("INSERT ", StartIndexList + StartIndexListDecal) Then NewText &= "("

                ' Replaces everything from the replacement start up to the selection with the new
                ' text.
                Text = Text.Substring(0, StartIndexList + StartIndexListDecal) & NewText & TextAfterSelection

                If IsLastWord("INSERT ", StartIndexList + StartIndexListDecal) Then
                    SelectionStart = StartIndexList + NewText.Length
                    LoadList(Appli.App.Xelt("xQueryColumn"), SQL_GetColumn(LB.Result), "COL", Nothing)
                ElseIf (KeyData = Keys.OemPeriod Or KeyData = Keys.Decimal) AndAlso IsLastWord("{" + LB.Result + ".", -1) Then
                    SelectionStart = StartIndexList + NewText.Length
                    LoadList(Appli.App.Xelt("xQueryColumn"), SQL_GetColumn(LB.Result), "COL", Nothing)
                Else

                    ' A preset argument length means the first argument or parameter is left
                    ' selected at Sel2 so typing overwrites it.
                    If Sel1 > 0 Then
                        SelectionStart = Sel2
                        AnalyseLastWord(KeyData)
                        SelectionLength = Sel1
                    Else

                        SelectionStart = StartIndexList + StartIndexListDecal + NewText.Length

                        ' Each typed "(" or "." can chain into the next list: INSERT columns via
                        ' Parenthese, or the columns of the word before the dot.
                        If KeyChar = "(" Then Parenthese(LastLine)

                        If KeyChar = "." Then LoadList(Appli.App.Xelt("xQueryColumn"), SQL_GetColumn(NewText.Substring(0, NewText.Length - 1)), "COL", Nothing)

                        ' The caret is saved before Multiple and MoveSelectionStart run.
                        _ReturnSelectionStart = SelectionStart
                        Multiple(KeyChar, LastLine)

                        MoveSelectionStart(0)

                        ' "SYS_LISTE = " is 12 characters, so this deletes the first of the two
                        ' quotes and puts the caret right before the one left.
                        Dim Cpt As Integer = NewText.ToString.ToUpper.IndexOf("SYS_LISTE = ''")
                        If Cpt > 0 Then
                            Text = Text.Substring(0, StartIndexList + Cpt + 12) & Text.Substring(StartIndexList + Cpt + 13)
                            SelectionStart = StartIndexList + Cpt + 12

                        End If

                        If CurrentLine.StartsWith("CREATE TRIGGER Specif_NomTable") = True Then
                            ' Characters 22 to 29 of the text are "NomTable" in "CREATE TRIGGER
                            ' Specif_NomTable", and they are replaced by the chosen name; the
                            ' offsets assume this line starts the text.
                            Text = Text.Substring(0, 22) & LB.Result & Text.Substring(30)
                        End If

                        If LB.Result.StartsWith("CREATE TRIGGER") = True Then
                            ' Lgr is the length of the snippet's first line; the last nine
                            ' characters of that line are removed and the caret is left where they
                            ' were.
                            Dim Lgr As Integer = Len(LB.Result.Replace(ControlChars.Cr, ControlChars.Lf).Split(ControlChars.Lf)(0))
                            Text = Text.Substring(0, Lgr - 9) + Text.Substring(Lgr)
                            SelectionStart = Lgr - 9
                        End If

                        ' A bare FROM gets a SELECT line above it, in the same case as the text;
                        ' offset 13 is the end of the text when FROM had one trailing character.
                        If Text.ToUpper.Trim = "FROM" Then
                            Text = (If(Text.ToLower = Text, "select ", "SELECT ")) + ControlChars.Cr + Text
                            SelectionStart = 13
                        End If

                        AnalyseLastWord(KeyData)
                    End If

                End If

            End If

        End If

        Tps.Start()

    End Sub


    ''' <summary>
    ''' Opens the column list for the table named on an "INSERT &lt;table&gt;(" line.
    ''' </summary>
    Private Sub Parenthese(Line As String)

        If Line.StartsWith("INSERT ") AndAlso (IsLastWord("(", -1) Or IsLastWord(" ", -1)) Then

            Dim Table As String = Line.Replace("INSERT ", "").Trim()

            ' Removes the just-typed last character, and anything from an inner "(" on: "INSERT
            ' Clients(" gives "Clients".
            Table = Table.Substring(0, Table.Length - 1)
            If Table.IndexOf("(") > 0 Then
                Table = Table.Substring(0, Table.IndexOf("("))
            End If

            LoadList(Appli.App.Xelt("xQueryColumn"), SQL_GetColumn(Table), "COL", Nothing)

        End If


    End Sub


    ''' <summary>
    ''' Picks which list to open from the word before the caret, the typed character c and the line.
    ''' </summary>
    Private Sub Multiple(c As String, Line As String)

        ' Si charchement de la liste des table DROP/ALTER 
        If IsLastWord("ALTER TABLE ", -1) Or IsLastWord("DROP TABLE ", -1) Then
            LoadList(Nothing, SQL_GetTable(True, True), "T", Nothing)

            ' Si charchement de la liste des vues DROP/ALTER 
        ElseIf IsLastWord("ALTER VIEW ", -1) Or IsLastWord("DROP VIEW ", -1) Then
            ' Only sysobjects rows with Category 0 are listed, here views; the same rule applies
            ' to procedures, functions and triggers.
            LoadList(Nothing, "SELECT NAME FROM dbo.sysobjects WHERE XTYPE = 'V' AND Category = 0 ORDER BY 1", "V", Nothing)

            ' Si charchement de la liste des procedures DROP/ALTER 
        ElseIf IsLastWord("ALTER PROCEDURE ", -1) Or IsLastWord("DROP PROCEDURE ", -1) Then
            LoadList(Nothing, "SELECT NAME FROM dbo.sysobjects WHERE XTYPE = 'P' AND Category = 0 ORDER BY 1", "PR", Nothing)

            ' Si charchement de la liste des FONCTION DROP/ALTER 
        ElseIf IsLastWord("ALTER FUNCTION ", -1) Or IsLastWord("DROP FUNCTION ", -1) Then
            LoadList(Nothing, "SELECT NAME FROM dbo.sysobjects WHERE XTYPE IN ('FN','TF','IF') AND Category = 0 ORDER BY 1", "FN", Nothing)

            ' Si charchement de la liste des TRIGGERS DROP/ALTER 
        ElseIf IsLastWord("ALTER TRIGGER ", -1) Or IsLastWord("DROP TRIGGER ", -1) Then
            LoadList(Nothing, "SELECT NAME FROM dbo.sysobjects WHERE XTYPE = 'TR' AND Category = 0 ORDER BY 1", "TG", Nothing)

            ' Si charcement de la liste des opérateur sql
        ElseIf c = "?" Then
            LoadList(Nothing, _DtSQLWordList, "SQLWordList", Nothing)

        ElseIf Line.StartsWith("ALTER TABLE ") And IsLastWord("ALTER COLUMN ", -1) Then

            ' When GetTable finds no table, GetVariable supplies the name.
            Dim TableName As String = GetTable(Nothing)
            If TableName = "" Then TableName = GetVariable()
            LoadList(Appli.App.Xelt("xQueryColumn"), SQL_GetColumn(TableName), "COL", Nothing)

        End If

    End Sub

    ''' <summary>
    ''' Moves the caret to the next argument of the call it is in. It returns True when it moved and
    ''' False when the caret is on "(" or no closing parenthesis is found.
    ''' </summary>
    Private Function MoveIntoParenthese() As Boolean

        Try
            If Text(SelectionStart) = "(" Then Return False

            Dim PrOuvertes As Short = 0

            ' Walking backwards, each ")" raises the depth and each "(" lowers it, so the first
            ' "(" reached at depth 0 opens the enclosing call.
            For ie As Integer = SelectionStart - 1 To 0 Step -1

                If Text(ie) = ")" Then
                    PrOuvertes += 1
                End If

                If Text(ie) = "(" Then
                    If PrOuvertes = 0 Then
                        ' The forward scan gives up at a line break, ";" or "/", so it never
                        ' crosses into another statement.
                        For i As Integer = ie + 1 To Text.Length - 1
                            If {vbCr, _
                                 vbLf, _
                                 ";", _
                                 "/"}.Contains(CStr(Text(i))) Then Return False
                            If Text(i) = "(" Then PrOuvertes += 1

                            If Text(i) = ")" Then
                                If PrOuvertes = 0 Then
                                    ' The text between the caret and ")" is split on commas. In
                                    ' "f(a|, b)" it is ", b", so "b" is selected; with no comma
                                    ' the caret goes just past ")".
                                    Dim trouve() As String = Text.Substring(SelectionStart, i - SelectionStart).Split(",")
                                    If trouve.Length <= 1 Then ' fonction avec le 1 er param
                                        SelectionStart = i + 1
                                        SelectionLength = 0
                                        Return True
                                    Else
                                        trouve(1) = trouve(1).Trim
                                        SelectionStart = Text.IndexOf(trouve(1), SelectionStart + 1)
                                        SelectionLength = trouve(1).Length
                                        Return True
                                    End If
                                End If
                                PrOuvertes -= 1
                            End If
                        Next
                    Else
                        PrOuvertes -= 1
                    End If
                End If

            Next

        Catch

        End Try

        ' Index errors, such as a caret at the end of the text, are caught and end here with
        ' False.
        Return False
    End Function

#End Region


    ''' <summary>
    ''' Cut, copy, alias and dependency need a selection. Modify and Open are only enabled when the
    ''' selected text names a SysObjects row of a suitable type.
    ''' </summary>
    Private Sub Cmnu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Cmnu.Opening
        TSCut.Enabled = SelectedText.Length > 0
        TSCopy.Enabled = TSCut.Enabled
        TSPaste.Enabled = My.Computer.Clipboard.ContainsText
        TSAddAlias.Enabled = TSCut.Enabled
        TSDepedency.Enabled = TSCut.Enabled
        TSModify.Enabled = False
        TSOpen.Enabled = False

        TSUndo.Enabled = UndoList.Count > 0
        TSRedo.Enabled = RedoList.Count > 0

        Dim Dt As DataTable = Pold.GetDataQuery("SELECT REPLACE(LOWER(xtype),' ',''), id FROM SysObjects WHERE name ='" & SelectedText.Replace("'", "''") & "'", "", False, False, True, Nothing, 30000, False, False)
        If Not Dt Is Nothing Then
            ' Routines, triggers and views can be modified; tables and views can be opened.
            TSModify.Enabled = {"p", "fn", "tr", "tf", "v"}.Contains(CStr(Dt.Rows(0).Item(0)))

            TSOpen.Enabled = {"u", "v"}.Contains(CStr(Dt.Rows(0).Item(0)))

            ' Both items share the tag "xtype#name#id" built from the lookup row.
            TSModify.Tag = Dt.Rows(0).Item(0) + "#" + SelectedText + "#" + Dt.Rows(0).Item(1).ToString
            TSOpen.Tag = TSModify.Tag

        End If

    End Sub

    Private Sub TSCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSCut.Click
        Cut()
    End Sub

    Private Sub TSCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSCopy.Click
        Copy()
    End Sub

    Private Sub TSPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSPaste.Click
        Paste()
    End Sub

    Private Sub TSUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSUndo.Click
        Undo()
    End Sub

    Private Sub TSRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSRedo.Click
        Redo()
    End Sub

    Private Sub TSSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSSearch.Click
        ViewSearch(SelectedText)
    End Sub

#Region "TSAddAlias_Click"

    ''' <summary>
    ''' Prefixes the alias to the selection and to each item after ", ": "a, b" with alias t becomes
    ''' "t.a, t.b". An empty answer changes nothing.
    ''' </summary>
    Private Sub TSAddAlias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSAddAlias.Click
        Dim a As String = PolyInputBox("Alias à ajouter à la sélection", "Polymorphe 3.0", Nothing, "", False)
        If a <> "" Then SelectedText = a & "." & SelectedText.Replace(", ", ", " & a & ".")
    End Sub

#End Region

    ''' <summary>
    ''' Returns the selected text, or else the word around the caret made of letters, digits and
    ''' underscores.
    ''' </summary>
    Public Function CatchWordMenu() As String
        Dim Char_First As Integer
        Dim Char_Last As Integer
        Try
            If SelectionLength = 0 Then
                ' Char_First stays 0 when no boundary is found before the caret.
                For q As Integer = SelectionStart To 0 Step -1
                    If Not Char.IsLetterOrDigit(Text(q)) And Text(q).ToString <> "_" Then
                        Char_First = q + 1
                        Exit For
                    End If
                Next

                Try
                    For q As Integer = Char_First To Text.Length - 1
                        If Not Char.IsLetterOrDigit(Text(q)) And Text(q).ToString <> "_" Then
                            Char_Last = q
                            Exit For
                        End If
                    Next

                Catch

                End Try

            Else
                Char_First = SelectionStart
                Char_Last = Char_First + SelectionLength
            End If


            ' Char_Last stays 0 when no boundary follows, and the negative length then makes
            ' Substring throw; this and any index error return "".
            Return Text.Substring(Char_First, Char_Last - Char_First)
        Catch
            Return ""
        End Try
    End Function

    Private Sub TSEnDisTrig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSEnDisTrig.Click
        OnOffSelect("Trigger")
    End Sub

    Private Sub TSIdentity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSIdentity.Click
        OnOffSelect("Identity")

    End Sub

End Class
