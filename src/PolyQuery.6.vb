' Paints a custom SQL text editor and supports its dropdown list. Painting clears the surface and
' shifts it by the horizontal scroll bar. It marks the parenthesis pair around the caret, then for
' each visible row draws find matches, bracket markers, the selection, coloured words and the
' caret. It ends with the fixed line-number margin. Colouring is carried in the fields _IsRemark,
' _EndLineIsGreen and _SpecialEndChar, which the character scan sets and DrawWord reads, so words
' must be drawn in scan order. The other members build catalog or column queries, resolve aliases
' from the query text, and show results in the LB popup near the caret.
Imports SQPZFunctions.General
Imports SQPZFunctions.PolyQuery.PolyQuery
Partial Public Class PolyQuery

    Inherits System.Windows.Forms.UserControl

    Private Sub PolyRTF_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Dim iFirstChar, i, ColumnNumber, bindex As Integer
        Dim xpos As Single
        Dim c As Char
        Dim sword As String
        Dim g As Graphics = e.Graphics
        Dim ix, Length As Integer
        Dim Debutrem As Boolean
        _IsRemark = False
        Call SearchPar()
        _SpecialEndChar = ""
        g.Clear(BackColor)
        ' Everything until ResetTransform is shifted left by HS.Value columns; the margin is
        ' painted afterwards so it stays fixed over scrolled text.
        g.TranslateTransform(-HS.Value * _StepFont, 0)


        ' GetPointOfCar gives unscrolled coordinates without the margin, so the margin is added
        ' and the vertical scroll (VS.Value rows) is subtracted here.
        If ParStart > -1 And ParStop > -1 Then
            Dim pt = GetPointOfCar(ParStart)
            Using ParBrush As New SolidBrush(Color.GreenYellow)
                g.FillRectangle(ParBrush, New RectangleF(pt.X + _Marge, pt.Y - (VS.Value * LineHeight), _StepFont, LineHeight))
                pt = GetPointOfCar(ParStop)
                g.FillRectangle(ParBrush, New RectangleF(pt.X + _Marge, pt.Y - (VS.Value * LineHeight), _StepFont, LineHeight))
            End Using
        End If


        ' iFirstChar is the row index of sline; rows above VS.Value are still counted so the index
        ' stays aligned with Lines.
        For Each sline As String In Lines
            If iFirstChar >= VS.Value Then
                _EndLineIsGreen = False
                ' Matching is case-insensitive, and the next search starts at bindex + 1, so
                ' overlapping matches each get a rectangle: "aa" in "aaa" marks columns 0 and 1.
                If _Find <> "" Then
                    bindex = 0
                    bindex = sline.ToUpper.IndexOf(_Find.ToUpper, bindex)
                    Dim x As Single

                    While bindex >= 0
                        x = GetColumnWithTab(sline, bindex) * _StepFont + _Marge
                        g.FillRectangle(PYellow, New Rectangle(x, (iFirstChar - VS.Value) * LineHeight, _Find.Length * _StepFont, LineHeight))
                        bindex = sline.ToUpper.IndexOf(_Find.ToUpper, bindex + 1)
                    End While
                End If
                ' _IPar holds two (row, character index) pairs, and each position is marked in
                ' orange when it falls on this row.
                If Not _IPar Is Nothing Then
                    If _IPar(0) = iFirstChar Then
                        g.FillRectangle(POrange, New Rectangle(GetColumnWithTab(sline, _IPar(1)) * _StepFont + _Marge, (iFirstChar - VS.Value) * LineHeight, _StepFont, LineHeight))
                    End If
                    If _IPar(2) = iFirstChar Then
                        g.FillRectangle(POrange, New Rectangle(GetColumnWithTab(sline, _IPar(3)) * _StepFont + _Marge, (iFirstChar - VS.Value) * LineHeight, _StepFont, LineHeight))
                    End If
                End If

                xpos = _Marge
                sword = ""
                ' A multi-row selection has four cases. For example, from row 3 column 2 to row 5
                ' column 4, row 3 fills from column 2 to the line end, row 4 fills whole, and row
                ' 5 fills columns 0 to 4; a single-row selection spans first to last column.
                If (_SelectionLength > 0 AndAlso iFirstChar >= FirstSelectedRow And iFirstChar <= LastSelectedRow) Then
                    If iFirstChar = FirstSelectedRow Then
                        bindex = GetColumnWithTab(sline, FirstSelectedColumn)

                        If iFirstChar = LastSelectedRow Then
                            Length = GetColumnWithTab(sline, LastSelectedColumn) - bindex
                        Else
                            Length = GetLengthLineWithTab(sline) - bindex
                        End If
                    Else
                        If iFirstChar = LastSelectedRow Then
                            bindex = 0
                            Length = GetColumnWithTab(sline, LastSelectedColumn)
                        Else
                            bindex = 0
                            Length = GetLengthLineWithTab(sline)
                        End If
                    End If
                    If Length > 0 Then
                        g.FillRectangle(PSelection, _Marge + bindex * _StepFont, (iFirstChar - VS.Value) * LineHeight, (Length * _StepFont), LineHeight)
                    End If
                End If


                ' Letters, digits and _ build up the current word; any other character first
                ' updates the comment and delimiter state, then flushes the word and draws the
                ' character. The state set by that character therefore also colours the word just
                ' before it.
                For ix = 0 To sline.Length - 1
                    c = sline(ix)
                    If Debutrem Then
                        Debutrem = False
                        _IsRemark = False
                    End If
                    If c = "/" Then
                        If ix < sline.Length - 1 AndAlso sline(ix + 1) = "*" Then
                            _IsRemark = True
                        End If
                        If ix > 0 AndAlso sline(ix - 1) = "*" Then
                            Debutrem = True
                        End If
                    End If
                    If Char.IsLetterOrDigit(c) Or c = "_" Then
                        sword &= c
                    Else
                        ' A "-" followed by "-" turns the rest of the row green.
                        If c = "-" And ix < sline.Length - 2 And Not _EndLineIsGreen Then
                            _EndLineIsGreen = sline(ix + 1) = "-"
                        End If

                        Dim Exist As Boolean = True
                        ' A delimiter span opens only on ' ( [ { #, only when no span is open and
                        ' outside comments. Exist = False keeps the opening character from closing
                        ' its own span when start and end are the same: in 'abc' the first quote
                        ' opens and only the second closes.
                        If _SpecialEndChar = "" And Not "'([{#".IndexOf(c) = -1 And Not _EndLineIsGreen And Not _IsRemark Then
                            For Each odr In _SpecialChar
                                If (odr.FirstChar = c) Then
                                    _SpecialEndChar = odr.EndChar
                                    _SpecialCharForeColor = odr.ForeColor
                                    Exist = False
                                End If
                            Next
                        End If
                        ' Both the word and the delimiter use the current state, so an opening
                        ' delimiter is drawn in its span colour.
                        DrawWord(g, sword, xpos, iFirstChar)
                        DrawWord(g, c, xpos, iFirstChar)
                        sword = ""
                        If _SpecialEndChar <> "" And _SpecialEndChar = c And Exist Then
                            _SpecialEndChar = ""
                        End If
                    End If
                Next
                ' Flushes the word left at the end of the row, which no separator follows.
                DrawWord(g, sword, xpos, iFirstChar)


                ' Subtracting the row's starting index (Me(row)) from _SelectionMove gives its
                ' column in that row.
                If _SelectionMove > 0 Then 'Deplacement blink
                    If iFirstChar = GetRowIndex(_SelectionMove) Then
                        ColumnNumber = GetColumnWithTab(sline, _SelectionMove - Me(GetRowIndex(_SelectionMove)))
                        g.DrawLine(LineSelection, ColumnNumber * _StepFont + _Marge, (iFirstChar - VS.Value) * LineHeight, ColumnNumber * _StepFont + _Marge, ((iFirstChar - VS.Value) * LineHeight) + LineHeight)
                    End If
                Else
                    If iFirstChar = FirstSelectedRow And _ViewTextCursor And SelectionLength = 0 Then 'Normal blink
                        ColumnNumber = GetColumnWithTab(CurrentLine, FirstSelectedColumn)
                        g.DrawLine(LineSelection, ColumnNumber * _StepFont + _Marge, (iFirstChar - VS.Value) * LineHeight, ColumnNumber * _StepFont + _Marge, ((iFirstChar - VS.Value) * LineHeight) + LineHeight)
                    End If

                End If


                ' Once a row's top passes the control height the scan stops, and iFirstChar is
                ' left on the last drawn row for the margin loop.
                If (iFirstChar - VS.Value) * LineHeight > Height Then
                    Exit For
                End If
            End If
            iFirstChar += 1
        Next

        ' The transform is reset so the margin background and numbers are not shifted
        ' horizontally.
        g.ResetTransform()
        g.FillRectangle(PMargeBackColor, New Rectangle(0, 0, _Marge, Height))


        ' Starts one row above the top so a partly scrolled row keeps its number; labels are
        ' one-based, and GetMagicSizeFont sizes the font to fit the margin cell.
        For i = VS.Value - 1 To (Math.Min(iFirstChar, Lines.Count - 1))
            Dim rect As New RectangleF(0, (i - VS.Value) * LineHeight, _Marge, LineHeight)

            g.DrawString((i + 1), GetMagicSizeFont(i + 1, _Font, rect.Size, 6), PMarge, rect, Sfc)
        Next
        e.Dispose()
    End Sub

#Region "Gestion SpecialChar"
    ''' <summary>
    ''' Finds the innermost parentheses around the caret: it scans backward counting ")" as depth
    ''' until a "(" at depth 0, then forward from the caret until a ")" at depth 0. For "f(a(b)c|d)"
    ''' with the caret at 7, the backward scan skips "(b)" and sets ParStart = 1; the forward scan
    ''' sets ParStop = 8. ParStop is searched only when ParStart was found.
    ''' </summary>
    Private Sub SearchPar()
        ParStart = -1
        ParStop = -1
        Dim Depth As Integer
        If Text = "" Then Exit Sub
        For i = SelectionStart - 1 To 0 Step -1
            If Text.Length > i + 1 Then
                If Text.Substring(i, 1) = ")" Then
                    Depth += 1
                End If
                If Text.Substring(i, 1) = "(" Then
                    If Depth = 0 Then
                        ParStart = i
                        Exit For
                    Else
                        Depth -= 1
                    End If
                End If
            End If
        Next
        If ParStart <> -1 Then
            For i = SelectionStart To Text.Length - 1
                If Text.Substring(i, 1) = "(" Then
                    Depth += 1
                End If
                If Text.Substring(i, 1) = ")" Then
                    If Depth = 0 Then
                        ParStop = i
                        Exit For
                    Else
                        Depth -= 1
                    End If
                End If
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Me(row) is the text index where the row starts, so CarIndex - Deb is the column within the
    ''' row. The result is display column × _StepFont and row × LineHeight, with no scroll or margin
    ''' applied.
    ''' </summary>
    Public Function GetPointOfCar(CarIndex As Integer) As Point
        Dim Deb As Integer = Me(GetRowIndex(CarIndex))
        Dim s As String = Text.Substring(Deb, CarIndex - Deb)
        Return New Point(GetColumnWithTab(s, CarIndex - Deb) * _StepFont, GetRowIndex(CarIndex) * LineHeight)
    End Function


    ''' <summary>
    ''' Chooses the brush in priority order: the open special span first, then comment green, then
    ''' the first of the gray, orange, magenta, blue and kaki lists containing |WORD| in upper case,
    ''' else black. x is passed ByRef and advanced by the word's width, with a tab counting as
    ''' _VbTabSpace columns.
    ''' </summary>
    Private Sub DrawWord(g As Graphics, Word As String, ByRef x As Single, y As Integer)
        Dim Brush1 As SolidBrush
        ' The drawing point is shifted left by _Padding, and y is relative to the first visible
        ' row.
        Dim P1 As New Point(x - _Padding, (y - VS.Value) * LineHeight)  'point de depart de l'ecriture
        If _SpecialEndChar <> "" And Not _EndLineIsGreen And Not _IsRemark Then
            Brush1 = _SpecialCharForeColor
        Else
            Brush1 = If(_EndLineIsGreen Or _IsRemark, PGreen, If(_GrayList.Contains("|" & Word.ToUpper & "|"), PGray, If(_OrangeList.Contains("|" & Word.ToUpper & "|"), POrange, If(_MagentaList.Contains("|" & Word.ToUpper & "|"), PMagenta, If(_BlueList.Contains("|" & Word.ToUpper & "|"), PBlue, If(_KakiList.Contains("|" & Word.ToUpper & "|"), PKaki, PBlack))))))
        End If
        ' When the mouse position (_Overx, _Overy) lies inside a word longer than one character,
        ' the word is drawn underlined instead and the method returns early after advancing x.
        If _Overx >= 0 And Word.Length > 1 Then
            If _Overx >= x And _Overx <= x + (Word.Length + If(Word = vbTab, _VbTabSpace, 0)) * _StepFont And _Overy >= P1.Y And _Overy <= P1.Y + LineHeight Then
                Using UnderlineFont As New Font(_Font.FontFamily, _Font.Size, FontStyle.Underline)
                    g.DrawString(Word, UnderlineFont, Brush1, P1)
                End Using
                x += Word.Length * _StepFont
                Exit Sub
            End If
        End If
        ' A semicolon gets a coloured background cell before its glyph is drawn.
        If Word = ";" Then
            Using SemiBrush As New SolidBrush(Color.YellowGreen)
                g.FillRectangle(SemiBrush, New RectangleF(P1.X + 3, P1.Y, _StepFont - 1, LineHeight))
            End Using
        End If
        g.DrawString(Word, _Font, Brush1, P1)
        x += (If(Word = vbTab, _VbTabSpace, Word.Length) * _StepFont)
    End Sub

    ''' <summary>
    ''' Rows are name, image number and background colour. Tables get image 0, views image 1 with a
    ''' light yellow back colour, configurable variables get a CF_ prefix and image 4, fixed
    ''' keywords 999, and caller fields -1. ORDER BY 2,1 sorts by image then name, so caller fields
    ''' come first and the fixed keywords last.
    ''' </summary>
    Private Function SQL_GetAccodance() As String
        Return "SELECT TABLE_NAME, IIF(TABLE_TYPE = 'BASE TABLE', 0, 1) __IMG, IIF(TABLE_TYPE = 'BASE TABLE', NULL, 'LightYellow') __BackColor__All FROM INFORMATION_SCHEMA.TABLES " &
            " UNION SELECT 'CF_' + VARIABLE, 4, 'LightBlue' FROM ARTICLE_CONFIGURABLE WHERE NOT VARIABLE IS NULL GROUP BY VARIABLE " &
" UNION SELECT 'NewValue',  999, NULL " &
" UNION SELECT 'Dispatch',  999, NULL " &
" UNION SELECT 'PolymorpheID', 999, NULL " &
" UNION SELECT 'Date', 999, NULL " &
" UNION SELECT 'Dates', 999, NULL " &
" UNION SELECT 'DatasFromClipBoard', 999, NULL " &
" UNION SELECT 'FilenameFromClipBoard', 999, NULL " &
" UNION SELECT 'DatasFromFile:', 999, NULL " &
" UNION SELECT 'DatasFromOpenFileDialog:', 999, NULL " &
" UNION SELECT 'OpenFileDialog:', 999, NULL " &
" UNION SELECT 'OpenDirectory:', 999, NULL " &
" UNION SELECT 'SaveFileDialog:', 999, NULL " &
" UNION SELECT 'OpenTextEditor:', 999, NULL " &
" UNION SELECT 'OpenRichTextEditor:', 999, NULL " &
" UNION SELECT 'YESNO:', 999, NULL " &
" UNION SELECT 'TACTILE:', 999, NULL " &
" UNION SELECT 'BESOIN_PARENT', 999, NULL " &
" UNION SELECT 'Mot de Passe', 999, NULL " &
" UNION SELECT 'ConnectionString', 999, NULL " &
        If(_CallPRB IsNot Nothing, GetListPRB(), "") & " ORDER BY 2,1"
    End Function

    ''' <summary>
    ''' Removes the "LIST:" prefix and splits on ";", turning each item into a UNION row with image
    ''' -1. Single quotes are doubled, so O'Brien becomes 'O''Brien'.
    ''' </summary>
    Private Function GetListPRB() As String
        Dim Liste As String = CStr(Isnull(_CallPRB.GetListOfField(True, True), "")).Replace("LIST:", "")
        Dim St As String = ""
        Dim li As String() = Liste.Split(";")
        For Each str As String In li
            St &= "UNION SELECT '" & str.Replace("'", "''") & "',-1,'YellowGreen'" & vbCrLf
        Next
        Return St
    End Function

    ''' <summary>
    ''' ".DBO." is tested before "DBO." because text ending in the former also ends in the latter.
    ''' The first lists tables, the second lists scalar and table-valued functions. Otherwise the
    ''' word before the dot is taken as an alias: it is resolved to a table, or used as is when
    ''' unresolved, and that table's columns are loaded.
    ''' </summary>
    Private Sub LastIsPoint()
        Dim _Alias As String
        Dim SqlTable As String
        If IsLastWord(".DBO.") Then
            LoadList(Nothing, SQL_GetTable(False, True), "T")
        ElseIf IsLastWord("DBO.") Then
            LoadList(Nothing, "SELECT NAME,ID __ID FROM dbo.sysobjects" &
                " WHERE XTYPE IN ('FN','TF','IF') ORDER BY NAME", "FN")
        Else
            ' _ReturnSelectionStart - 1 leaves out the dot just typed, so CatchWord sees the alias
            ' itself.
            _Alias = CatchWord(Text.Substring(0, _ReturnSelectionStart - 1))
            If _Alias.ToUpper = "BESOIN_PARENT" Then _Alias = "BESOIN"
            SqlTable = GetTable(_Alias)
            ' GetTable may return Nothing, which VB string comparison treats as equal to "".
            If SqlTable = "" Then SqlTable = _Alias
            LoadList(SQPZFunctions.Appli.App.Xelt("xQueryColumn"), SQL_GetColumn(SqlTable), "COL")
        End If
    End Sub

    Public Function CatchWord(Text As String) As String
        Dim sw As String = ""
        For i = Text.Length - 1 To 0 Step -1
            If Char.IsLetterOrDigit(Text(i)) Or Text(i) = "_" Or Text(i) = "\" Or Text(i) = "@" Then
                sw &= Text(i)
            Else
                Exit For
            End If
        Next
        CatchWord = ""
        For i = sw.Length - 1 To 0 Step -1
            CatchWord &= sw(i)
        Next
    End Function

    Private Function IsLastWord(Word As String, Optional Start As Integer = -1) As Boolean
        If Start = -1 Then Start = _ReturnSelectionStart
        Return SQPZFunctions.PolyQuery.PolyQuery.IsLastWord(Text, Start, Word)
    End Function

    ''' <summary>
    ''' Scans back to the nearest character in Sep. If that is the character at StartPosition, it is
    ''' returned alone; otherwise the text between the separator and StartPosition is returned,
    ''' excluding StartPosition. With no separator found it returns "".
    ''' </summary>
    Private Function LastWord(StartPosition As Integer) As String
        Dim i As Integer
        For i = StartPosition To 0 Step -1
            If Sep.Contains(Text(i)) Then
                Exit For
            End If
        Next
        If i < 0 Then Return ""
        If i = StartPosition Then
            Return Text.Substring(i, 1)
        Else
            Return Text.Substring(i + 1, StartPosition - i - 1)
        End If
    End Function


    ''' <summary>
    ''' Text starting with "LIST:" goes straight to LB and dt stays Nothing, so the second overload
    ''' only re-lays out the list; a query that returns no table gives False and leaves the list
    ''' untouched.
    ''' </summary>
    Private Function LoadList(Xml As System.Xml.Linq.XElement, SQLString As String, Tag As String, Optional FieldResult As String = Nothing) As Boolean
        If Pold Is Nothing Then Return False
        Dim dt As DataTable
        dt = Nothing
        If SQLString.ToUpper.StartsWith("LIST:") Then
            LB.LoadData(SQLString)
        Else
            dt = Pold.GetDataQuery(SQLString, "", False, False, False, Nothing, 30000, False, False)
            If dt Is Nothing Then Return False
        End If
        LoadList = LoadList(Xml, dt, Tag, FieldResult)
    End Function

    ''' <summary>
    ''' Returns False without showing the list when it has no rows. Otherwise it places the popup
    ''' under the caret row when the caret is in the top half of the screen, reaching to 100 px
    ''' above the bottom, or else above the caret. For example, with a screen height of 1080, a
    ''' caret at y 800 gives a height of 700 starting at y 100.
    ''' </summary>
    Private Function LoadList(Xml As System.Xml.Linq.XElement, Dt As DataTable, Tag As String, Optional FieldResult As String = Nothing) As Boolean

        If Not Dt Is Nothing Then
            Dim XmlE As System.Xml.XmlElement
            XmlE = If(Xml Is Nothing, Nothing, GetXmlElementFromXElement(Xml))
            LB.LoadData(XmlE, Dt)
        End If
        LB.Pg.ViewColumnHeader = LB.Pg.Columns.Count > 1
        LB.Pg.AdjustAllColumnsWidth(400)
        ' Records the caret position where the list was opened, and clears its offset.
        StartIndexList = _ReturnSelectionStart
        StartIndexListDecal = 0
        LB.Tag = Tag

        LB.FieldResult = FieldResult
        If LB.Pg.CurrentDt Is Nothing Then Return False
        If LB.Pg.CurrentDt.Rows.Count = 0 Then Return False

        Dim Pt As Point = PointToScreen(GetPointOfColumn(_ReturnSelectionStart - Me(CurrentLineNumber)))
        Dim ht As Single = My.Computer.Screen.Bounds.Height
        Dim height As Single = My.Computer.Screen.Bounds.Height / 2 - LineHeight - 40
        ' Width is 400 plus 100 per visible column.
        Dim width As Single = 400 + (GetCountVisibleColumn(LB.Pg.CurrentDt) * 100)
        If Pt.Y <= ht / 2 Then
            Pt.Y = Pt.Y + LineHeight
            height = ht - Pt.Y - 100
        Else
            height = Pt.Y - 100
            Pt.Y = Pt.Y - height
        End If

        Dim Screen1 As Screen = Screen.FromPoint(Pt)
        ' Picks the last screen in AllScreens whose left edge is left of the point, then pulls the
        ' popup back so its right edge stays on that screen.
        For Each sc As Screen In Screen.AllScreens
            If sc.Bounds.Left < Pt.X Then
                Screen1 = sc
            End If
        Next
        If Pt.X + width > Screen1.Bounds.Right Then
            Pt.X = Screen1.Bounds.Right - width
        End If
        Try
            LB.SetBounds(Pt.X, Pt.Y, width, height)
            If Not LB.Visible Then LB.Show(Me)
            LB.Pg.SelectedRow(0)
            Me.Focus()
        Catch ex As Exception

            ' If any exception occurs while showing, LB is replaced with a new PolyList and the
            ' same data is loaded again.
            LB = New PolyList(Me) With {.IsComboBox = True, .MultiSelect = True}
            LoadList(Xml, Dt, Tag, FieldResult)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Without an alias, it returns the first marker piece that is a single known table or view
    ''' name. With an alias, it returns the name that begins a piece containing " ALIAS ". For "FROM
    ''' ORDERS o INNER JOIN CLIENTS c ON", alias C gives CLIENTS.
    ''' </summary>
    Private Function GetTable(Optional _Alias As String = "") As String
        If Pold Is Nothing Then Return ""
        If _Alias <> "" Then
            _Alias = _Alias.ToUpper
        End If
        Dim ssql As String
        Dim s As String = Text.Replace(vbCr, "").ToUpper
        ' DELETED is swapped out and back so the DELETE-to-FROM rewrite does not alter it.
        s = s.Replace("DELETED", "<sequoia_copypolymorphes")
        s = s.Replace("UPDATE", "FROM").Replace("DELETE", "FROM").Replace("ALTER TABLE ", "FROM ")
        s = s.Replace("<sequoia_copypolymorphes", "DELETED")
        If s.IndexOf("FROM ") = -1 Then Return Nothing
        Dim Sw() As String
        s = s.Substring(s.IndexOf("FROM ") + 4)
        s = s.Replace("FROM ", "¥")
        Sw = s.Split("¥")
        Dim TableNames As New List(Of String)
        Dim Dt As DataTable
        ' Known names come from user tables and views in upper case, so matching works on the
        ' upper-cased text.
        Dt = Pold.GetDataQuery("SELECT UPPER(NAME) FROM SYSOBJECTS WHERE XTYPE IN ('U','V')", "", False, False, False, Nothing, 30000, False, False)
        If Dt Is Nothing Then Return Nothing
        For Each DR As DataRow In Dt.Rows
            TableNames.Add(DR(0))
        Next

        For Each sline As String In Lines
            ' Every FROM, UPDATE, DELETE, ALTER TABLE and JOIN keyword becomes one marker
            ' character to split on, and " AS " is removed so "T1 AS a" reads "T1 a".
            sline = sline.ToUpper.Replace("FROM ", "Ð")
            sline = sline.Replace("UPDATE ", "Ð").Replace("DELETE ", "Ð").Replace("ALTER TABLE ", "Ð")
            sline = sline.Replace("INNER JOIN ", "Ð").Replace("LEFT OUTER JOIN ", "Ð").Replace("RIGHT OUTER JOIN ", "Ð").Replace("CROSS OUTER JOIN ", "Ð")
            sline = sline.Replace("LEFT JOIN ", "Ð").Replace("RIGHT JOIN ", "Ð").Replace("CROSS JOIN ", "Ð")
            sline = sline.Replace(" AS ", " ")
            If sline.Contains("Ð") Then
                Sw = sline.Split("Ð")
                For Each _word As String In Sw
                    If _word <> "" Then
                        If _Alias = "" And _word.Trim.IndexOf(" ") = -1 And TableNames.Contains(_word.Trim) Then
                            Return _word.Trim
                        End If
                        _word = _word.TrimStart & " "
                        ssql = _word.Substring(0, _word.IndexOf(" "))
                        ' The INSERTED and DELETED pseudo-tables are resolved through
                        ' GetUpdateList.
                        If ssql.ToUpper = "INSERTED" OrElse ssql.ToUpper = "DELETED" Then
                            ssql = GetUpdateList()
                        End If
                        If _Alias <> Nothing AndAlso _word.IndexOf(" " & _Alias & " ") >= 0 And TableNames.Contains(ssql) Then
                            Return ssql
                        End If
                    End If
                Next
            End If
        Next

        Return Nothing

    End Function

    Private Function GetArobase() As String
        Dim L As New List(Of String)
        Dim o As System.Text.RegularExpressions.MatchCollection = GetRegexMatchCollection(Text, "@[\w]+[\s\r ,]")

        Dim s As String
        Dim Delimiter As String = "|"
        Dim St As String
        Dim h As New Hashtable
        St = ""
        For i = 0 To o.Count - 1
            s = o(i).ToString
            s = s.Replace("@", "").Replace(",", "").Trim
            If Not L.Contains(s) And Not s.ToUpper = "FETCH_STATUS" Then
                L.Add(s)
                St &= s & Delimiter
            End If
        Next
        If St = "" Then Return ""
        Return "LIST:" & St.Substring(0, St.Length - 1)

    End Function

    ''' <summary>
    ''' Looks back from two characters before the caret to 30 characters before it, keeping the
    ''' leftmost "{" found. The result runs from that brace up to the character before the caret, so
    ''' with the caret just after "{NAME}" it returns "{NAME". When the window runs past the start
    ''' of the text, Nothing is returned even if a brace was seen.
    ''' </summary>
    Private Function GetVariable() As String
        Dim DebCar As Integer = 0
        For i = SelectionStart - 2 To SelectionStart - 30 Step -1
            If i < 0 Then
                Return Nothing
            End If
            If Text(i) = "{" Then
                DebCar = i
            End If
        Next
        If DebCar > 0 Then
            Return Text.Substring(DebCar, SelectionStart - DebCar - 1)
        End If
        Return Nothing
    End Function

End Class
