' Supports a SQL editing control: it fills lookup data for function-call templates, delimiter
' pairs and the names of the database's procedures and functions, and applies appearance settings
' read from a data row. It also maps mouse coordinates to a row, a column and a character offset,
' with tabs taken into account. Other routines pull a trigger's target table from the text. Event
' handlers repaint the control, blink the caret, and pass list picks on to ValidList.
' LoadParameters must rebuild the brushes before it calls LoadSpecialChar, because the delimiter
' pairs take their brushes at that moment.
Imports Pabo
Imports SQPZFunctions
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports Microsoft.Web.WebView2.Core
Imports System.ComponentModel
Imports System.Drawing.Text
Imports Microsoft.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text.RegularExpressions


Partial Public Class PolyQuery
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each value is the rest of a call after the function name and its opening parenthesis, always
    ''' ending with ")". A function that takes no arguments maps to ")" alone, so "GETDATE(" plus
    ''' its value gives "GETDATE()".
    ''' </summary>
    Private Sub LoadFnSQL()

        FnSQL.Add("OBJECTPROPERTY", "@ID, @PROPERTY)")
        FnSQL.Add("CHARINDEX", "@EXPRESSIONTOFIND, @EXPRESSIONTOSEARCH)")
        FnSQL.Add("REPLICATE", "@EXPRESSION,@NUMBER)")
        FnSQL.Add("FORMATMESSAGE", "@MSG_NUMBER, @MSG_STRING, @VALUE)")
        FnSQL.Add("DIFFERENCE", "@EXPRESSION, @EXPRESSION)")
        FnSQL.Add("NULLIF", "@EXPRESSION, @EXPRESSION)")
        FnSQL.Add("PATINDEX", "@%PATTERN%, @EXPRESSION)")
        FnSQL.Add("CONCAT", "@VALUE1, @VALUE2)")
        FnSQL.Add("STUFF", "@EXPRESSION, @START, @LENGTH, @REPLACEWITHEXPRESSION)")
        FnSQL.Add("SUBSTRING", "@EXPRESSION, @START, @LENGTH)")
        FnSQL.Add("DATALENGTH", "@EXPRESSION)")
        FnSQL.Add("LOWER", "@EXPRESSION)")
        FnSQL.Add("LTRIM", "@EXPRESSION)")
        FnSQL.Add("RTRIM", "@EXPRESSION)")
        FnSQL.Add("SOUNDEX", "@EXPRESSION)")
        FnSQL.Add("UNICODE", "@EXPRESSION)")
        FnSQL.Add("UPPER", "@EXPRESSION)")
        FnSQL.Add("CONVERT", "@TYPE, @EXPRESSION)")
        FnSQL.Add("TYPEPROPERTY", "@TYPE, @PROPERTY)")
        FnSQL.Add("DATEADD", "@TYPEDATE, @NUMBER, @DATE)")
        FnSQL.Add("DATEDIFF", "@TYPEDATE, @STARTDATE, @ENDDATE)")
        FnSQL.Add("DATENAME", "@TYPE, @DATE)")
        FnSQL.Add("DATEPART", "@TYPE, @DATE)")
        FnSQL.Add("COL_LENGTH", "@TABLE, @COLUMN)")
        FnSQL.Add("IDENT_INCR", "@TABLEORVIEW)")
        FnSQL.Add("IDENT_SEED", "@TABLEORVIEW)")
        FnSQL.Add("OBJECT_ID", "@TABLE)")
        FnSQL.Add("GROUPING", "@REQUEST)")
        FnSQL.Add("IIF", "@BOOLEAN_EXPRESSION, @TRUEVALUE, @FALSEVALUE)")
        FnSQL.Add("STR", "@FLOATNUMBER, @LENGTH, @DECIMAL)")
        FnSQL.Add("ATN2", "@FLOATNUMBER, @FLOATNUMBER)")
        FnSQL.Add("POWER", "@FLOATNUMBER, @POWERNUMBER)")
        FnSQL.Add("ROUND", "@NUMERICEXPRESSION, @LENGTH)")
        FnSQL.Add("DEGREES", "@NUMERICEXPRESSION)")
        FnSQL.Add("ABS", "@NUMERICEXPRESSION)")
        FnSQL.Add("ACOS", "@FLOATEXPRESSION)")
        FnSQL.Add("ASIN", "@FLOATEXPRESSION)")
        FnSQL.Add("ATAN", "@FLOATEXPRESSION)")
        FnSQL.Add("CEILING", "@NUMERICEXPRESSION_ROUND_SUP)")
        FnSQL.Add("COS", "@FLOATEXPRESSION)")
        FnSQL.Add("COT", "@FLOATEXPRESSION)")
        FnSQL.Add("EXP", "@FLOATEXPRESSION)")
        FnSQL.Add("FLOOR", "@NUMERICEXPRESSION_ROUND_INF)")
        FnSQL.Add("ISNUMERIC", "@EXPRESSION)")
        FnSQL.Add("LOG", "@FLOATEXPRESSION)")
        FnSQL.Add("LOG10", "@FLOATEXPRESSION)")
        FnSQL.Add("RADIANS", "@NUMERICEXPRESSION)")
        FnSQL.Add("SIGN", "@NUMERICEXPRESSION)")
        FnSQL.Add("SIN", "@FLOATEXPRESSION)")
        FnSQL.Add("SPACE", "@NUMBER)")
        FnSQL.Add("SQRT", "@FLOATEXPRESSION)")
        FnSQL.Add("SQUARE", "@FLOATEXPRESSION)")
        FnSQL.Add("TAN", "@FLOATEXPRESSION)")
        FnSQL.Add("ASCII", "@LETTER)")
        FnSQL.Add("FILEGROUPPROPERTY", "@FILE, @PROPERTY)")
        FnSQL.Add("FILEPROPERTY", "@FILE, @PROPERTY)")
        FnSQL.Add("DAY", "@DATE)")
        FnSQL.Add("MONTH", "@DATE)")
        FnSQL.Add("YEAR", "@DATE)")
        FnSQL.Add("ISDATE", "@EXPRESSION)")
        FnSQL.Add("VAR", "@COLUMNNUMBER)")
        FnSQL.Add("VARP", "@COLUMNNUMBER)")
        FnSQL.Add("REPLACE", "@EXPRESSION, @PATTERN, @REPLACEMENT)")
        FnSQL.Add("ISNULL", "@EXPRESSION, @REPLACEMENT)")
        FnSQL.Add("FORMAT", "@COLUMN, @FORMAT)")
        FnSQL.Add("LEFT", "@EXPRESSION, @NUMBER)")
        FnSQL.Add("RIGHT", "@EXPRESSION, @NUMBER)")
        FnSQL.Add("COALESCE", "@EXPRESSION, @REPLACEMENT, @REPLACEMENT,...)")
        FnSQL.Add("MAX", "@EXPRESSION)")
        FnSQL.Add("MIN", "@EXPRESSION)")
        FnSQL.Add("AVG", "@EXPRESSION)")
        FnSQL.Add("COUNT", "@EXPRESSION)")
        FnSQL.Add("SUM", "@EXPRESSION)")
        FnSQL.Add("LEN", "@EXPRESSION)")
        FnSQL.Add("REVERSE", "@EXPRESSION)")
        FnSQL.Add("STDEV", "@EXPRESSION)")
        FnSQL.Add("STDEVP", "@EXPRESSION)")
        FnSQL.Add("TEXTPTR", "@COLUMNPHOTO)")
        FnSQL.Add("CAST", "@COLUMN AS @TYPE)")
        FnSQL.Add("GETANSINULL", "@BASE)")
        FnSQL.Add("DB_ID", ")")
        FnSQL.Add("DB_NAME", ")")
        FnSQL.Add("GETDATE", ")")
        FnSQL.Add("HOST_ID", ")")
        FnSQL.Add("HOST_NAME", ")")
        FnSQL.Add("NEWID", ")")
        FnSQL.Add("PERMISSIONS", ")")
        FnSQL.Add("PI", ")")
        FnSQL.Add("RAND", ")")
        FnSQL.Add("SUSER_ID", ")")
        FnSQL.Add("SUSER_NAME", ")")
        FnSQL.Add("SUSER_SID", ")")
        FnSQL.Add("SUSER_SNAME", ")")
        FnSQL.Add("USER_ID", ")")
        FnSQL.Add("USER_NAME", ")")
        FnSQL.Add("STRING_AGG", "FIELDNAME, SEPARATOR) WITHIN GROUP ( ORDER BY )")
        FnSQL.Add("STRING_SPLIT", "CHAINE, SEPARATOR)")

    End Sub

    Private Sub LoadSpecialChar()
        _SpecialChar.Clear()

        If _IsXmlData = True Then
            _SpecialChar.Add(New StOfSpecialChar("[", "]", PMaron))
            _SpecialChar.Add(New StOfSpecialChar("{", "}", PPurple))
            _SpecialChar.Add(New StOfSpecialChar("<", ">", PRed))
            _SpecialChar.Add(New StOfSpecialChar("#", "#", PLimeGreen))
            _SpecialChar.Add(New StOfSpecialChar("""", """", PGreen))
        Else
            _SpecialChar.Add(New StOfSpecialChar("[", "]", PMaron))
            _SpecialChar.Add(New StOfSpecialChar("{", "}", PPurple))
            _SpecialChar.Add(New StOfSpecialChar("'", "'", PRed))
            _SpecialChar.Add(New StOfSpecialChar("#", "#", PLimeGreen))
            _SpecialChar.Add(New StOfSpecialChar("/*", "*/", PGreen))

        End If
    End Sub

    ''' <summary>
    ''' The list starts and ends with "|", for example "|MYPROC|MYFUNC|", so a whole upper-cased
    ''' name can be found by searching for "|NAME|". Procedures (xtype P) are added first, then
    ''' scalar and table-valued functions (FN, TF, IF). If Pold is Nothing, the current list is left
    ''' as it is.
    ''' </summary>
    Private Sub LoadProcAndFunList()
        Dim dr As Object

        If Pold IsNot Nothing Then

            Me._KakiList = "|"

            Dim DT As DataTable = Pold.GetDataQuery("SELECT NAME FROM dbo.sysobjects WHERE XTYPE  = 'P' AND Category = 0 ORDER BY 1", "", False, False, False, Nothing, 30000, False, False)

            For Each dr In DT.Rows
                _KakiList &= dr(0).ToString.ToUpper & "|"
            Next

            DT = Pold.GetDataQuery("SELECT NAME FROM dbo.sysobjects WHERE XTYPE  IN ('FN','TF','IF') AND Category = 0 ORDER BY 1", "", False, False, False, Nothing, 30000, False, False)

            For Each dr In DT.Rows
                _KakiList &= dr(0).ToString.ToUpper & "|"
            Next

        End If

    End Sub


    ''' <summary>
    ''' Margin and tab width keep their current values when the row's field is not numeric, and each
    ''' colour falls back to the given default through GetColor. LoadSpecialChar has to run after
    ''' PRed is rebuilt so that the red delimiter pair uses the new brush.
    ''' </summary>
    Public Sub LoadParameters(dr As DataRow)

        _FontName = dr("POLICE")
        _BaseMarge = If(IsNumeric(dr("TAILLE_MARGE")), dr("TAILLE_MARGE"), _BaseMarge)
        _VbTabSpace = If(IsNumeric(dr("TAILLE_TAB")), dr("TAILLE_TAB"), _VbTabSpace)

        Me.PBlack = New SolidBrush(GetColor(dr("COULEUR_POLICE1"), Color.Black))
        Me.PBlue = New SolidBrush(GetColor(dr("COULEUR_POLICE2"), Color.Blue))
        Me.PMagenta = New SolidBrush(GetColor(dr("COULEUR_POLICE3"), Color.Magenta))
        Me.PGray = New SolidBrush(GetColor(dr("COULEUR_POLICE4"), Color.Gray))
        Me.POrange = New SolidBrush(GetColor(dr("COULEUR_POLICE5"), Color.Orange))
        Me.PRed = New SolidBrush(GetColor(dr("COULEUR_POLICE6"), Color.Red))
        Me.BackColor = GetColor(dr("COULEUR_FOND"), Color.White)

        Me.PMarge = New SolidBrush(GetColor(dr("COULEUR_POLICE_MARGE"), Color.Black))
        Me.PMargeBackColor = New SolidBrush(GetColor(dr("COULEUR_MARGE"), Color.DarkGray))
        Me.PSelection = New SolidBrush(GetColor(dr("COULEUR_SELECTION"), Color.LightSkyBlue))

        LoadSpecialChar()

        ' Assigning the property to itself runs the Zoom setter again, so whatever it derives is
        ' recomputed with the new font and sizes.
        Zoom = Zoom

    End Sub

    ''' <summary>
    ''' Empty pieces are skipped, so leading, trailing or doubled pipes add nothing. For example,
    ''' "|SELECT|FROM|" adds two rows: ("SELECT", Color, 6) and ("FROM", Color, 4).
    ''' </summary>
    Private Sub LoadSQLWordList(Ls As String, Color As String)
        Dim T() As String = Ls.Split("|")
        Dim Li As String
        For Each Li In T
            If Li = "" Then Continue For
            _DtSQLWordList.Rows.Add(Li, Color, Li.Length)
        Next
    End Sub

    ''' <summary>
    ''' The number of tabs is the split count minus one. Each tab adds _VbTabSpace spaces, and the
    ''' tab character itself still counts once. With a tab width of 4, "a" &amp; vbTab &amp; "b" has
    ''' length 3 + 4 = 7.
    ''' </summary>
    Private Function GetLengthLineWithTab(Line As String) As Integer
        Line &= Space((Line.Split(vbTab).Length - 1) * _VbTabSpace)

        Return Line.Length
    End Function
    ''' <summary>
    ''' A tab counts as _VbTabSpace and any other character as 1, over the first Column characters.
    ''' The loop stops at the end of the line, so a Column past the end gives the full width. With a
    ''' tab width of 4, "a" &amp; vbTab &amp; "b" at Column 2 gives 1 + 4 = 5.
    ''' </summary>
    Private Function GetColumnWithTab(Line As String,
                                      Column As Integer
                                      ) As Integer


        If Column <= 0 Then Return 0
        If Line = "" Then Return 0


        Dim Number As Integer = 0
        For I As Integer = 0 To Column - 1
            If I >= Line.Length Then
                Exit For
            End If
            Number += If(Line(I) <> vbTab, 1, _VbTabSpace)
        Next

        Return Number
    End Function

    ''' <summary>
    ''' Each earlier line adds its length plus 1 for the line break. With lines "ab" and "cde", a
    ''' click on row 1 at column 2 gives 3 + 2 = 5.
    ''' </summary>
    Private Function GetSelectionFromPosition(x As Single, y As Single) As Integer
        Dim r As Integer

        Dim Selection As Integer = 0

        r = GetRowFromPosition(y)

        For I As Integer = 0 To r - 1
            Selection += Lines(I).Length + 1
        Next

        Return Selection + GetColumFromPosition(r, x)

    End Function
    Private Function GetRowFromPosition(Y As Single) As Integer

        ' The row is offset by VS.Value and clamped to 0 through LineCount - 1, and to 0 when
        ' there are no lines. With a LineHeight of 16, Y of 40 and VS.Value of 10, the row is 2 +
        ' 10 = 12.
        GetRowFromPosition = Math.Floor(Y / LineHeight) + VS.Value
        If GetRowFromPosition > LineCount - 1 Then GetRowFromPosition = LineCount - If(LineCount = 0, 0, 1)
        If GetRowFromPosition < 0 Then GetRowFromPosition = 0
    End Function
    ''' <summary>
    ''' Starting at _Marge, each character moves px right by _StepFont, or by _VbTabSpace times that
    ''' for a tab. A character is counted only if its right edge is still at or left of x. With
    ''' _Marge 30, _StepFont 8 and x 50, the edges fall at 38, 46 and 54, so nc is 2. HS.Value is
    ''' then added.
    ''' </summary>
    Private Function GetColumFromPosition(Row As Integer, x As Single) As Integer
        Dim lg As String = Lines(Row)
        Dim px As Single = _Marge

        Dim nc As Integer = 0
        For Each W As Char In lg
            px += _StepFont * If(W <> vbTab, 1, _VbTabSpace)
            If px > x Then Exit For
            nc += 1
        Next

        Return HS.Value + nc
    End Function

    ''' <summary>
    ''' Lines are upper-cased before the Like test so the keywords match whatever their case. Only
    ''' the first matching line is used, and "" is returned when no line matches.
    ''' </summary>
    Private Function GetUpdateList() As String

        For Each Item As String In Lines
            Item = Item.ToUpper
            If Item Like "*ALTER*TRIGGER*ON*" Or Item Like "*CREATE*TRIGGER*ON*" Then
                Try
                    ' The text after the last " ON " loses its brackets, dots and every "DBO", and
                    ' the first word is kept. "[dbo].[Orders] AFTER UPDATE" becomes "ORDERS". Any
                    ' exception gives "".
                    GetUpdateList = Item.Substring(Item.LastIndexOf(" ON ") + 4).Replace("[", "").Replace("]", "").Replace(".", "").Replace("DBO", "").Split(" ")(0)
                Catch
                    GetUpdateList = ""
                End Try
                Exit Function
            End If
        Next

        GetUpdateList = ""
    End Function

    Private Sub Tps_Tick(sender As Object, e As EventArgs) Handles Tps.Tick
        ' The caret blinks only while nothing is selected, and Refresh repaints it in its new
        ' state.
        If SelectionLength <= 0 Then
            _ViewTextCursor = Not _ViewTextCursor
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' A change in either HS or VS repaints the whole control.
    ''' </summary>
    Private Sub VS_ValueChanged(sender As Object, e As EventArgs) Handles HS.ValueChanged, VS.ValueChanged
        Me.Refresh()
    End Sub

    Private Sub PolyQuery_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Assigning Text to itself runs its setter again after each resize, so whatever it
        ' recalculates follows the new size.
        Me.Text = Me.Text
    End Sub


    Private Sub Lb_ValueValidate(P As PolyGrid, Result As String) Handles LB.ValueValidate
        LB.Visible = True
        ' A pick in the list goes on as Space pressed; its character is given as a key press gives it.
        _KeyChar = " "c
        ' Finally resets _KeyChar even if ValidList throws, so the simulated space does not linger
        ' for the next real key press.
        Try
            ValidList(Keys.Space)
        Finally
            _KeyChar = Nothing
        End Try
    End Sub

End Class
