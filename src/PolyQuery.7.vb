' Part of PolyQuery, a UserControl that edits SQL text, handling completion and inline help after
' each key. AnalyseLastWord reads the words before the caret and, by the first matching rule, does
' one of three things: it loads a suggestion list through LoadList, inserts a template or
' indentation directly into Text, or falls through to show help. At the label Fin, an open list is
' narrowed by SetFilter to what was typed since the list started, and with no list AffichTp
' chooses help text. Tp_Popup then sizes the tooltip and Tp_Draw paints it, both through the
' shared TitleTP, TextTp and StartTextTP fields, so the popup must run before the draw.
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports SQPZFunctions

Partial Public Class PolyQuery
    Inherits UserControl

    ''' <summary>
    ''' Picks the help for the keyword just typed. The Ifs run in sequence, so a later match
    ''' overwrites an earlier one. TextTp is cleared first, so no match means nothing is sent to
    ''' Pqe.StInfos, but TitleTP keeps its previous value.
    ''' </summary>
    Private Sub AffichTp()
        TextTp = ""
        If IsLastWord("TACTILE:") Then
            TitleTP = "FONCTION  TACTILE, Mettre chaque valeur séparée par une virgule"
            TextTp = "Titre" & vbNewLine & _
                    "Liste des caractères à visualiser ou mettre Nums pour clavier Numérique-Alphas pour Alphabétique-AlphasNums pour AlphaNumérique" & vbNewLine & _
                    "Nombre de colonne dans le clavier (0 = Auto sur Nums, Alphas, AlphasNums)" & vbNewLine & _
                    "Nombre de ligne dans le clavier (0 = Auto sur Nums, Alphas, AlphasNums)" & vbNewLine & _
                    "Largeur Clavier" & vbNewLine & _
                    "Hauteur Clavier"
        End If
        If IsLastWord("YESNO:") Then
            TitleTP = "FONCTION YESNO"
            TextTp = "Titre (Vous pouvez également suivre de ;DEFAUT:(YES ou NO) pour mettre en le bouton par défaut si touche Entrée appuyée"
        End If
        If IsLastWord(";DEFAULT:") Then
            TitleTP = "FONCTION DEFAUT"
            TextTp = "Vous pouvez mettre une valeur par défaut après les :, celle-ci peut-être un SELECT ou un autre '{}'"
        End If
        If IsLastWord(";MIN:") Then
            TitleTP = "FONCTION MIN"
            TextTp = "Vous pouvez mettre une valeur par minimum après les :, pour les dates, le calendrier inhibera les dates < MIN, celle-ci peut-être un SELECT ou un autre '{}'"
        End If
        If IsLastWord(";MAX:") Then
            TitleTP = "FONCTION MAX"
            TextTp = "Vous pouvez mettre une valeur par maximum après les :, pour les dates, le calendrier inhibera les dates < MIN, celle-ci peut-être un SELECT ou un autre '{}'"
        End If
        If IsLastWord(";ACCEPTNULLVALUE:") Then
            TitleTP = "FONCTION ACCEPTNULLVALUE"
            TextTp = "Après les 2 points (:), vous pouvez indiquer une valeur si la réponse est null, si rien d'indiquer, la question ne sera pas posé et sera remplé par une valeur vide ('')"
        End If
        If IsLastWord("DATASFROMFILE:") Then
            TitleTP = "FONCTION DATASFROMFILE"
            TextTp = "Vous pouvez taper un SELECT ou chemin de fichier fixe"
        End If
        If IsLastWord("DATASFROMOPENFILEDIALOG:") Then
            TitleTP = "FONCTION DATASFROMOPENFILEDIALOG"
            TextTp = "Ouvre la fenêtre de sélection de fichier, vous pouvez ajouter après les 2 points le nom du répertoire initial à l'ouverture de la boîte de dialogue-Filtre de fichier (Ex : Fichier Texte|*.Txt|Tous les Fichiers|*.*) "
        End If
        If TextTp <> "" Then
            Pqe.StInfos(TextTp)
        End If
    End Sub

    ''' <summary>
    ''' Sizes the owner-drawn tooltip. The width is the sum of the title and text widths, and the
    ''' height is both heights plus 5 pixels each. The title height plus 5 is kept in StartTextTP,
    ''' which Tp_Draw uses as the y offset of the body text.
    ''' </summary>
    Private Sub Tp_Popup(sender As Object, e As PopupEventArgs) Handles Tp.Popup
        Dim W As Single
        Dim H As Single

        Dim sz As SizeF = GetSizeString(TitleTP, FnTTp, -1)
        W = sz.Width
        H = sz.Height + 5
        sz = GetSizeString(TextTp, FnTp, -1)
        StartTextTP = H
        W += sz.Width
        H += sz.Height + 5
        e.ToolTipSize = New Size(W, H)

    End Sub

    ''' <summary>
    ''' Draws the title in blue at the top and the body in black at StartTextTP, the offset that
    ''' Tp_Popup must already have set.
    ''' </summary>
    Private Sub Tp_Draw(sender As Object, e As DrawToolTipEventArgs) Handles Tp.Draw
        e.DrawBackground()
        Dim br As New SolidBrush(Color.Blue)
        e.Graphics.DrawString(TitleTP, FnTTp, br, New Point(0, 0))
        br = New SolidBrush(Color.Black)
        e.Graphics.DrawString(TextTp, FnTp, br, New Point(0, StartTextTP))
    End Sub

    ''' <summary>
    ''' Filters the suggestion list by prefix across every string column whose name does not start
    ''' with "__". Example: "O'B*" becomes "O''B%", giving "[NAME] LIKE 'O''B%%' OR ..." for each
    ''' column. The trailing " OR " (4 characters) is then cut. If there is no string column, an
    ''' empty predicate is passed.
    ''' </summary>
    Private Sub SetFilter(Filter As String)
        If LB.Pg.CurrentDt Is Nothing OrElse LB.Pg.CurrentDt.Columns.Count = 0 Then
            Exit Sub
        End If
        Filter = Filter.Replace("*", "%").Replace("'", "''")
        Dim Pred As String = ""
        For Each DC As DataColumn In LB.Pg.CurrentDt.Columns
            If DC.DataType Is GetType(String) AndAlso Not DC.ColumnName.StartsWith("__") Then
                Pred &= "[" & DC.ColumnName & "] LIKE '" & Filter & "%' OR "
            End If
        Next
        If Pred <> "" Then
            Pred = Pred.Substring(0, Pred.Length - 4)
        End If
        GlobalPolymorphe.SetFilter(LB.Pg, Pred)
    End Sub

    ''' <summary>
    ''' Main completion dispatcher, run after a key. Each rule that loads a list usually jumps to
    ''' Fin, so rule order decides which list wins. Nothing happens when the caret is inside a "--"
    ''' comment, is at position 0, or the key is the bare Control key or the value 131139.
    ''' </summary>
    Private Sub AnalyseLastWord(KeyData As Keys)
        If Text = vbNullString OrElse TestLineContainsTiret() Then
            Exit Sub
        End If
        ' When the whole text is "from", a SELECT line is put in front of it, in the same case as
        ' typed.
        If Text.ToUpper = "FROM" Then
            Text = If(Text.ToLower = Text, "select ", "SELECT ") & vbCr & Text
            SelectionStart = 13
        End If
        _ReturnSelectionStart = SelectionStart
        If _ReturnSelectionStart <= 0 OrElse KeyData = 131139 Or KeyData = Keys.ControlKey Then
            Exit Sub
        End If
        ' Carac is the character just before the caret. It is empty when the caret sits at the
        ' start of an open list.
        Dim Carac As String = If(SelectionStart = StartIndexList And LB.Visible, "", Text.Substring(SelectionStart - 1, 1))
        Dim LastLine As String
        ' MemoFilter starts as "Yes" and becomes "Filter" once the backspace rescan runs. Fin only
        ' filters the list in that case, and the "Yes" test stops the rescan from repeating after
        ' it jumps back to AnalyseMots.
        Dim MemoFilter As String = "Yes"
        Dim Line As String = CurrentLine.ToUpper.Trim
        Dim Decal As Int16 = 0
        For I As Int32 = 0 To Line.Length - 1
            If Line(I) <> vbTab Then
                Exit For
            End If
            Decal += 1
        Next I
        Line = Line.Substring(Decal)

        Dim IsParent As Boolean = False
        ' An opening parenthesis counts as a function call only when it sits at the end of the
        ' text or before a space, ")" or a carriage return.
        If GetAsciiCharacter(KeyData) = "(" Then
            If TextAfterSelection = "" Then
                IsParent = True
            ElseIf {" ", ")", vbCr}.Contains(TextAfterSelection.Substring(0, 1)) Then
                IsParent = True
            End If
        End If
        If IsParent Then
            ' FnSQL maps a function name to the text inserted after its "(". When the text is only
            ' ")", the caret steps one place. Otherwise the selection length equals the index of
            ' the first comma, or the whole text minus one without a comma. Example: "expr,
            ' style)" selects 4 characters.
            For Each Fnct As String In FnSQL.Keys
                If Fnct.Length <= TextBeforeSelection.Length - 1 AndAlso TextBeforeSelection.Substring(TextBeforeSelection.Length - Fnct.Length - 1).ToUpper = Fnct & "(" Then
                    Dim Txt As String = FnSQL(Fnct)
                    Text = TextBeforeSelection & Txt & TextAfterSelection
                    If Txt = ")" Then
                        SelectionStart += 1
                    Else
                        SelectionLength = Txt.Substring(1, If(Txt.IndexOf(",") = -1, Txt.Length - 1, Txt.IndexOf(","))).Length
                    End If
                    ' A filled-in function skips the keyword rules and goes straight to the
                    ' auto-list check.
                    GoTo ListeAuto
                End If
            Next
        End If
' Re-entry point for the backspace rescan, which first sets _ReturnSelectionStart to just after
' the word's start character.
AnalyseMots:
        If IsLastWord("INSERT ") Or IsLastWord("DELETE ") Or IsLastWord("UPDATE ") Or IsLastWord("TABLE ") Then
            LoadList(Nothing, SQL_GetTable(), "T")
            GoTo Fin
        End If
        If IsLastWord("FROM ") Or IsLastWord("JOIN ") Then
            LoadList(Appli.App.Xelt("xQueryTableView"), SQL_GetTable(False), "T")
            GoTo Fin
        End If
        ' Join keywords load their list but do not jump to Fin, so the later rules are still
        ' tested.
        If IsLastWord("INNER ") Or IsLastWord("LEFT ") Or IsLastWord("RIGHT ") Or IsLastWord("OUTER ") Or IsLastWord("CROSS ") Then
            LoadList(Nothing, "LIST:JOIN", "X")
        End If
        If IsLastWord("ALTER ") Or IsLastWord("CREATE ") Or IsLastWord("DROP ") Then
            LoadList(Nothing, "LIST:TABLE|VIEW|PROCEDURE|FUNCTION|TRIGGER|COLUMN", "X")
            GoTo Fin
        End If
        If IsLastWord("EXEC ") Then
            LoadList(Nothing, "SELECT NAME, ID __ID FROM dbo.sysobjects WHERE XTYPE='P' ORDER BY NAME", "PR")
            GoTo Fin
        End If
        If IsLastWord("UPDATE(") Then
            LoadList(Nothing, SQL_GetColumn(GetUpdateList()), "UPDATE(")
            GoTo Fin
        End If
        If IsLastWord("CONVERT(") Or IsLastWord("RETURNS ") Then
            LoadList(Nothing, ListType, "ListType")
            GoTo Fin
        End If
        ' Column names are offered only outside INSERT lines, after a column-context keyword, when
        ' the text has a FROM (UPDATE and DELETE count as FROM) and no " JOIN ". The table is
        ' taken from GetTable, then GetVariable.
        If (Not Line.StartsWith("INSERT ") And Not Line.StartsWith("INSERT INTO")) AndAlso (IsLastWord("SELECT ") Or IsLastWord(", ") Or IsLastWord("WHERE ") _
            Or IsLastWord("SET ") Or IsLastWord("GROUP BY ") Or IsLastWord("ORDER BY ") Or IsLastWord("AND ") Or IsLastWord("OR ")) AndAlso (Text.ToUpper.Replace("UPDATE", "FROM").Replace("DELETE", "FROM").IndexOf("FROM ") >= 0 And Text.ToUpper.IndexOf(" JOIN ") = -1) Then
            Dim Tbl As String = GetTable()
            If Tbl = "" Then
                Tbl = GetVariable()
            End If
            If Tbl <> "" Then
                LoadList(Appli.App.Xelt("xQueryColumn"), SQL_GetColumn(Tbl), "COL")
                GoTo Fin
            End If
        End If
        If IsLastWord(" ON ") And Line Like "*CREATE*TRIGGER*" Then
            LoadList(Nothing, SQL_GetTable(False), "T")
            GoTo Fin
        End If
        If IsLastWord("GetParameter('") Then
            LoadList(Nothing, "SELECT SYS_PARAMETRE FROM SYS_PARAMETRE ORDER BY 1", "Parameter")
            GoTo Fin
        End If
        If IsLastWord("GetConfig('") Then
            LoadList(Nothing, "SELECT DISTINCT PARAMETRE FROM POLYCONFIG3 WHERE PARAMETRE IS NOT NULL ORDER BY 1", "Config")
            GoTo Fin
        End If
        If IsLastWord("SetConfig '") Then
            LoadList(Nothing, "SELECT DISTINCT PARAMETRE FROM POLYCONFIG3 WHERE PARAMETRE IS NOT NULL ORDER BY 1", "SetConfig")
            GoTo Fin
        End If
        ' Because And binds tighter than Or, "FROM Inserted " matches on any key, while "FROM
        ' Deleted " needs Space.
        If IsLastWord("FROM Inserted ") Or IsLastWord("FROM Deleted ") And KeyData = Keys.Space Then
            Dim ID As String = If(IsLastWord("FROM Inserted "), "I", "D")
            Dim TblUpdate As String = GetUpdateList()
            If TblUpdate <> "" Then
                ' Builds a join on the primary key. Example: I, CLIENT, key CODE gives "LIST:I
                ' INNER JOIN CLIENT C ON I.CODE = C.CODE". With no key column, nothing ends in "
                ' AND ", so no list is loaded.
                Dim Texte As String = "LIST:" & ID & " INNER JOIN " & TblUpdate & " " & TblUpdate.Substring(0, 1) & " ON "
                Dim ColsPK() As DataColumn = Pold.GetDataQuery("SELECT * FROM " & TblUpdate, TblUpdate, False, True).PrimaryKey
                For Each DC As DataColumn In ColsPK
                    Texte &= ID & "." & DC.ColumnName & " = " & TblUpdate.Substring(0, 1) & "." & DC.ColumnName & " AND "
                Next
                If Texte.EndsWith(" AND ") Then
                    LoadList(Nothing, Texte.Substring(0, Texte.Length - 5), "X")
                    GoTo Fin
                End If
            End If
        End If

' Each auto-list row lists trigger words in LIBRE_1, one per line. A row with OBSERVATION loads
' that as a list whose source is tagged "__Link__" or "__AutoList__" plus LIBRE_2. Otherwise
' LIBRE_2 is inserted at the caret, except on the Left key.
ListeAuto:
        If _DtAutoList IsNot Nothing Then
            For Each dr As DataRow In _DtAutoList.Rows
                Dim TabL() As String = dr("LIBRE_1").ToString.Split(vbLf)
                For Each Txt As String In TabL
                    Txt = Txt.Replace(vbLf, "")
                    If IsLastWord(Txt) And Txt <> "" Then
                        If General.Isnull(dr("OBSERVATION"), "") <> "" Then
                            LoadList(Nothing, dr("OBSERVATION").ToString, If(dr("VALEUR").ToString.ToLower Like "link*", "__Link__", "__AutoList__") + dr("LIBRE_2"))
                            GoTo Fin
                        Else
                            If KeyData <> Keys.Left Then
                                Text = TextBeforeSelection + General.Isnull(dr("LIBRE_2"), "") + TextAfterSelection
                            End If
                        End If
                    End If
                Next
            Next
        End If
        If IsLastWord("#") Then
            Dim Value As String = Text.Substring(0, _ReturnSelectionStart)
            Dim Txt() As String = Value.Split(CChar("#"))
            ' The pieces count is even only when an odd number of "#" precede the caret, that is,
            ' when a #...# pair has just been opened. Example: "a #x# #" splits into 4 pieces.
            If Txt.Length \ 2 = Txt.Length / 2 Then
                LoadList(Nothing, "SELECT ID FROM FORMULE", "#")
            End If
        ElseIf IsLastWord("\") Then
            LoadList(Appli.App.Xelt("xQueryList"), "SELECT VALEUR, OBSERVATION FROM SYS_LISTE WHERE SYS_LISTE = 'PolyQueryEditor_Snippets'", "SYS_LISTE", "OBSERVATION")
            ' Moves the filter start one character back so the backslash itself is part of the
            ' filter text.
            StartIndexListDecal = -1
        ElseIf IsLastWord("@") AndAlso (Not Line.StartsWith("DECLARE") And Not Line.StartsWith("ALTER") And Not Line.StartsWith("CREATE")) Then
            LoadList(Nothing, GetArobase(), "X")
        ElseIf IsLastWord(".") Then
            LastIsPoint()
        ElseIf IsLastWord("{") Then
            LoadList(Nothing, SQL_GetAccodance(), "X")
        ElseIf IsLastWord(";") Then
            LoadList(Nothing, "LIST:DEFAULT:;MIN:;MAX:;TACTILE:Nums;TACTILE:Alphas;TACTILE:AlphasNums;TACTILE_COL_QTY:;TACTILE_LINE_QTY:;ACCEPTNULLVALUE:", "X")
        ElseIf IsLastWord("'") Or IsLastWord("]") Then
            'fait rien
        ElseIf IsLastWord("__") Then
            ' The "__" marker list is shown only when the text does not already end in a complete
            ' known marker.
            If Not (IsLastWord("__BackColor__") Or IsLastWord("__BackColor__Group__") Or IsLastWord("__ForeColor__") Or IsLastWord("__ForeColor__Group__") Or IsLastWord("__Hidden__") _
            Or IsLastWord("__Hidden__Group__") Or IsLastWord("__Readonly__") Or IsLastWord("__ProgressBar__") Or IsLastWord("__Flashing__") _
                Or IsLastWord("__Font__") Or IsLastWord("__Format__") Or IsLastWord("__ImageFromFile__") Or IsLastWord("__No3D__")) Then
                LoadList(Nothing, "LIST:BackColor__;BackColor__All;BackColor__Group__;ForeColor__;ForeColor__All;ForeColor__Group__;Group__All;Hidden__;Hidden__Group__;" _
                    & "ReadOnly__;ReadOnly__Group__;ReadOnly__All;ProgressBar__;Flashing__;SOLDE;Font__;Font__All;LineFeed;Format__;ImageFromFile__;No3D__;No3D__All;FileName;ArboView", "X")
            End If
        ElseIf IsLastWord("TRUNCATE ") Then
            LoadList(Nothing, "LIST:TABLE", "X")
        Else
            ' Enter on an empty line copies the previous line's leading tabs into Decal.
            If (KeyData = Keys.Return Or KeyData = Keys.Enter) And Line = "" And CurrentLineNumber >= 1 Then
                Decal = 0
                For I As Int32 = 0 To Lines(CurrentLineNumber - 1).Length - 1
                    If Lines(CurrentLineNumber - 1)(I) <> vbTab Then
                        Exit For
                    End If
                    Decal += 1
                Next I
                ' After BEGIN, the openers before the caret (BEGIN and CASE WHEN, minus END) are
                ' compared with the closers after it (END minus the openers). Example: "BEGIN"
                ' typed into empty text gives 1 against 0, so an indented blank line and a
                ' matching END are inserted.
                If IsLastWord("BEGIN" & vbCr) Then
                    Dim Txt As String = Text.ToUpper.Substring(0, SelectionStart - 1)
                    Dim B1 As Int32 = System.Text.RegularExpressions.Regex.Matches(Txt, "BEGIN").Count
                    B1 += System.Text.RegularExpressions.Regex.Matches(Txt, "CASE WHEN").Count
                    If B1 > 0 Then
                        B1 = B1 - System.Text.RegularExpressions.Regex.Matches(Txt, "END").Count
                    End If
                    Txt = Text.ToUpper.Substring(SelectionStart)
                    Dim B2 As Int32 = System.Text.RegularExpressions.Regex.Matches(Txt, "END").Count
                    If B2 > 0 Then
                        B2 = B2 - System.Text.RegularExpressions.Regex.Matches(Txt, "BEGIN").Count
                        B2 = B2 - System.Text.RegularExpressions.Regex.Matches(Txt, "CASE WHEN").Count
                    End If
                    If B1 <> B2 Then
                        ' With Decal 0 this inserts one tab, a carriage return and "END". The
                        ' caret then moves Decal+1 places, to the end of the new tabs on the blank
                        ' line.
                        SelectedText = vbTab.PadLeft(Decal + 1, vbTab) & vbCr & If(Decal = 0, "", vbTab.PadLeft(Decal, vbTab)) & "END"
                        SelectionStart += (Decal + 1)
                        SelectionLength = 0
                    End If
                ElseIf Decal >= 1 Then
                    SelectedText = vbTab.PadLeft(Decal, vbTab)
                    SelectionStart += SelectedText.Length
                    SelectionLength = 0
                End If
            End If
            ' Column list for INSERT, from the table named after INSERT or INTO.
            If (Line.StartsWith("INSERT ") Or Line.StartsWith("INSERT INTO")) AndAlso (IsLastWord("(") Or IsLastWord(" ")) Then
                Dim Table As String = Line.Replace("INSERT ", "").Replace("INTO ", "").Trim
                ' Drops a "(" just typed and cuts at "(". Example: "INSERT INTO CLIENT(" gives
                ' CLIENT. A space just typed is already trimmed from the line.
                If Table.EndsWith("(") Then Table = Table.Substring(0, Table.Length - 1)
                If Table.IndexOf("(") > 0 Then
                    Table = Table.Substring(0, Table.IndexOf("("))
                End If
                LoadList(Appli.App.Xelt("xQueryColumn"), SQL_GetColumn(Table), "COL")
            ElseIf (Line.StartsWith("UPDATE ") Or Line.StartsWith("DELETE ")) AndAlso (IsLastWord("SET ") Or IsLastWord(", ") Or IsLastWord("WHERE ") Or IsLastWord("AND ") Or IsLastWord("OR ")) Then
                Dim Table As String = Line.Replace("UPDATE ", "").Replace("DELETE ", "").Trim
                Table = Table.Substring(0, Table.Length - 1)
                If Table.IndexOf(" ") > 0 Then
                    Table = Table.Substring(0, Table.IndexOf(" "))
                End If
                LoadList(Appli.App.Xelt("xQueryColumn"), SQL_GetColumn(Table), "COL")
            ElseIf Carac = " " AndAlso ((Line.StartsWith("DECLARE ") Or Line.StartsWith("CREATE ") Or Line.StartsWith("ALTER ")) And LastWord(_ReturnSelectionStart - 2).StartsWith("@")) Then
                LoadList(Nothing, ListType, "ListType")
            Else
                ' On backspace, the list is hidden and the scan walks back from the caret. At ".",
                ' space, "@", "#" or "{" it sets _ReturnSelectionStart just after that character
                ' and reruns the rules. Example: in "SELECT a.NA" with the caret at 11, the dot at
                ' index 8 gives 11-3+1 = 9. The scan stops at other separators or at a quote, "]"
                ' or "}".
                If KeyData = Keys.Back And MemoFilter = "Yes" Then
                    LB.Visible = False
                    MemoFilter = "Filter"
                    Dim NbCara As Int16 = 1
                    For I As Int32 = SelectionStart - 1 To 0 Step -1
                        LastLine = Text.Substring(I, 1)
                        If LastLine = "." Or LastLine = " " Or LastLine = "@" Or LastLine = "#" Or LastLine = "{" Then
                            _ReturnSelectionStart = SelectionStart - NbCara + 1
                            GoTo AnalyseMots
                        ElseIf (Sep.Contains(CChar(LastLine)) And LastLine <> "." And LastLine <> " ") OrElse (LastLine = "'" Or LastLine = "]" Or LastLine = "}") Then
                            Exit For
                        End If
                        NbCara += 1
                    Next
                End If

                ' Object-name lists for ALTER and DROP of tables, views, procedures, functions and
                ' triggers. They come from dbo.sysobjects by XTYPE, with Category 0 for all but
                ' tables.
                If IsLastWord("ALTER TABLE ") Or IsLastWord("DROP TABLE ") Then
                    LoadList(Nothing, SQL_GetTable(), "T")
                ElseIf IsLastWord("ALTER VIEW ") Or IsLastWord("DROP VIEW ") Then
                    LoadList(Nothing, "SELECT NAME FROM dbo.sysobjects WHERE XTYPE  = 'V' AND Category = 0 ORDER BY 1", "V")
                ElseIf IsLastWord("ALTER PROCEDURE ") Or IsLastWord("DROP PROCEDURE ") Then
                    LoadList(Nothing, "SELECT NAME FROM dbo.sysobjects WHERE XTYPE  = 'P' AND Category = 0 ORDER BY 1", "PR")
                ElseIf IsLastWord("ALTER FUNCTION ") Or IsLastWord("DROP FUNCTION ") Then
                    LoadList(Nothing, "SELECT NAME FROM dbo.sysobjects WHERE XTYPE IN('FN','TF','IF') AND Category = 0 ORDER BY 1", "FN")
                ElseIf IsLastWord("ALTER TRIGGER ") Or IsLastWord("DROP TRIGGER ") Then
                    LoadList(Nothing, "SELECT NAME FROM dbo.sysobjects WHERE XTYPE  = 'TR' AND Category = 0 ORDER BY 1", "TG")
                ElseIf Carac = "?" Then
                    LoadList(Nothing, _DtSQLWordList, "SQLWordList")
                ElseIf Line.StartsWith("ALTER TABLE ") And (IsLastWord("ALTER COLUMN ") Or IsLastWord("DROP COLUMN ")) Then
                    Dim Tbl As String = GetTable()
                    If Tbl = "" Then
                        Tbl = GetVariable()
                    End If
                    LoadList(Appli.App.Xelt("xQueryColumn"), SQL_GetColumn(Tbl), "COL")
                End If
            End If
        End If
' Filters the open list with the text between the list start (plus any offset) and the caret. Help
' is shown only while no list is visible.
Fin:
        If MemoFilter = "Filter" And LB.Visible Then
            SetFilter(Text.Substring(StartIndexList + StartIndexListDecal, SelectionStart - (StartIndexList + StartIndexListDecal)))
        End If
        If Not LB.Visible Then
            AffichTp()
        End If
    End Sub

    ''' <summary>
    ''' True when the current line has "--" whose position, plus Me(CurrentLineNumber), comes before
    ''' the caret. AnalyseLastWord uses this to skip completion inside a comment.
    ''' </summary>
    Private Function TestLineContainsTiret() As Boolean

        If CurrentLine.Contains("--") AndAlso CurrentLine.IndexOf("--") + Me(CurrentLineNumber) < SelectionStart Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
