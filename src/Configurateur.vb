' Edits the answers of a configurable article for one line, or for one requirement when a positive
' requirement id is given, and saves them. Loaddata reads the answer rows into _Dt and lists them
' in Dg under one header row per group; each question row's Tag is its own DataRow, each header's
' Tag is '+' or '-' plus the group name, and most handlers branch on that Tag type. Each change of
' an answer goes through ValueValidate, which rebuilds the sub-questions of the changed row,
' recomputes dependent defaults with ResolveDefaultValues and reruns Test, whose verdict enables
' BtnOk. Placeholders in braces inside defaults, tests, visibility rules and list queries are
' resolved by ReplaceAccodance against the other answers. BtnOk_Click writes the rows back,
' deletions included, and then updates the article of the line or requirement.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization.Charting
Imports SQPZFunctions

Public Class Configurateur
    ''' <summary>
    ''' Width in pixels of the clickable zone at the right end of a cell: group toggle icons are
    ''' drawn there, and clicks inside it expand or collapse a group or open the value list of a
    ''' question.
    ''' </summary>
    Private Const IconWidth As Int16 = 24
    ''' <summary>
    ''' Article code being configured, read in Loaddata; BtnOk_Click compares it with TxtArticle to
    ''' decide whether to duplicate or reassign the article.
    ''' </summary>
    Private _Article As String
    Public _Id_Lg As Guid
    ''' <summary>
    ''' A value above zero switches to requirement mode: answers are keyed by ID_BESOIN instead of
    ''' ID_LG, both on load and when answers are copied on save.
    ''' </summary>
    Public _Id_Besoin As Integer
    Public _B As Guid
    ''' <summary>
    ''' Answer rows shown in Dg. Each question row of Dg holds the very same DataRow object in its
    ''' Tag, so a value written here and the grid row stay in step; ApplyValue relies on that
    ''' reference identity.
    ''' </summary>
    Private _Dt As DataTable
    ''' <summary>
    ''' Header fill colour; it and the two colours below are read only by Dg_RowPrePaint.
    ''' </summary>
    Friend _GroupeColor1 As Color = Color.LightBlue
    Friend _GroupeColor1Selected As Color = Color.GreenYellow
    Friend _DetailGolor1 As Color = Color.LightGray

    ''' <summary>
    ''' TableMain names the table whose ARTICLE column gives the code when no requirement is given;
    ''' with a requirement the code is its COMPOSANT.
    ''' </summary>
    Public Sub Loaddata(Id_Lg As Guid, Id_Besoin As Integer, TableMain As String)
        _Id_Lg = Id_Lg
        _Id_Besoin = Id_Besoin
        If _Id_Besoin > 0 Then
            _Article = Pold.GetDataScalar("SELECT COMPOSANT FROM BESOIN WHERE ID = " & _Id_Besoin.ToString, False, False, 30000)
        Else
            _Article = Pold.GetDataScalar("SELECT ARTICLE FROM " & TableMain & " WHERE ID = '" & _Id_Lg.ToString & "'", False, False, 30000)
        End If
        ' The article code is appended to whatever caption the form already has.
        Me.Text = Me.Text & _Article
        Txtarticle.Text = _Article
        TxtDescription.Text = General.Isnull(Pold.GetDataScalar("SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE='" & (_Article & "").Replace("'", "''") & "'", True, False, 30000), Nothing)
        Pold.GetDataQuery("SELECT * FROM ARTICLE_CONFIGURABLE", "ARTICLE_CONFIGURABLE", False, True, False, Nothing, 30000, False, False)
        Dim Sql As String
        If _Id_Besoin > 0 Then
            ' Both queries return the same columns except ID_BESOIN, which only the requirement
            ' query has; ValueValidate checks for that column before copying it. Ordering by
            ' group, then order, is what lets the loop below emit one header per group.
            Sql = "SELECT LC.ID, LC.ID_BESOIN, LC.ID_LG, LC.VARIABLE,  LC.VALEUR,  LC.ID_CONFIGURABLE, LC.COMMENTAIRE, LC.CLE, LC.NON_VISIBLE, A.GROUPE, A.ORDRE, A.TYPE, A.VALEUR VALEUR_CONF, 
                    A.COMMENTAIRE COMM_ART, A.FORMAT, A.DEFAUT, A.OBLIGATOIRE, A.LIMITER_LISTE, A.TEST, A.MESSAGE_TEST, A.LECTURE_SEULE, A.BLOQUE, A.VISIBLE, AA.DESIGNATION DESCRIPTION
                    FROM LG_GLOBALE_CONFIGURE LC INNER JOIN ARTICLE_CONFIGURABLE A ON LC.ID_CONFIGURABLE = A.ID 
                    LEFT JOIN ARTICLE AA ON LC.VALEUR = AA.ARTICLE
                    WHERE LC.ID_BESOIN = '" & _Id_Besoin.ToString & "' 
                    ORDER BY A.GROUPE, A.ORDRE, LC.VARIABLE"
        Else
            Sql = "SELECT LC.ID, LC.ID_LG,  LC.VARIABLE,  LC.VALEUR,  LC.ID_CONFIGURABLE, LC.COMMENTAIRE, LC.CLE, LC.NON_VISIBLE, A.GROUPE, A.ORDRE, A.TYPE, A.VALEUR VALEUR_CONF, 
                    A.COMMENTAIRE COMM_ART, A.FORMAT, A.DEFAUT, A.OBLIGATOIRE, A.LIMITER_LISTE, A.TEST, A.MESSAGE_TEST, A.LECTURE_SEULE, A.BLOQUE, A.VISIBLE, AA.DESIGNATION DESCRIPTION
                    FROM LG_GLOBALE_CONFIGURE LC INNER JOIN ARTICLE_CONFIGURABLE A ON LC.ID_CONFIGURABLE = A.ID 
                    LEFT JOIN ARTICLE AA ON LC.VALEUR = AA.ARTICLE
                    WHERE LC.ID_LG = '" & Id_Lg.ToString & "' 
                    ORDER BY A.GROUPE, A.ORDRE, LC.VARIABLE"
        End If
        ' A Nothing result leaves the grid empty and skips Test, so BtnOk keeps whatever enabled
        ' state it had.
        _Dt = Pold.GetDataQuery(Sql, "LG_GLOBALE_CONFIGURE", True, False, True, Nothing, 30000, False, False)
        If _Dt Is Nothing Then
            Exit Sub
        End If

        Dim oldGroup As String = Nothing

        Dim I As Integer

        ' Rows arrive sorted by group, so a header is added only when the group changes, and a
        ' null group is shown as 'Indéfini'. Example: groups A, A, B give header +A, two
        ' questions, header +B, one question. The '+' prefix marks an expanded group.
        For Each Dr As DataRow In _Dt.Rows()
            If oldgroup <> General.Isnull(Dr("GROUPE"), "Indéfini") Then
                oldgroup = General.Isnull(Dr("GROUPE"), "Indéfini")
                I = Dg.Rows.Add()
                Dg.Rows(I).Tag = "+" & oldgroup
                Dg.Rows(I).ReadOnly = True
            End If
            I = Dg.Rows.Add
            AddInfo(Dr, I)
        Next
        ' Test runs once all rows exist, because the visibility of a sub-question depends on its
        ' parent's grid row.
        Test()
        ' Row 0 is the first header, so row 1 is the first question; with fewer than two rows the
        ' selection throws and is ignored.
        Try
            Dg.Rows(1).Cells(0).Selected = True
            Dg_CellEnter(Dg, Nothing)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Fills grid row i from dr and makes the row's Tag the DataRow itself. The description column
    ''' prefers the joined article designation and otherwise asks GetDescription.
    ''' </summary>
    Private Sub AddInfo(ByVal dr As DataRow, ByVal i As Integer)
        Dg.Rows(i).Cells(0).Value = dr("VALEUR")
        If General.Isnull(dr("DESCRIPTION"), "") = "" Then
            Dg.Rows(i).Cells(1).Value = GetDescription(dr)
        Else
            Dg.Rows(i).Cells(1).Value = dr("DESCRIPTION")
        End If
        Dg.Rows(i).Cells(2).Value = dr("COMMENTAIRE")
        Dg.Rows(i).Tag = dr
        ' TYPE is compared lowercased here. A choice row is never edited as text: it is toggled by
        ' a click in its first 16 pixels or by Space, so both cells are locked.
        Select Case dr("TYPE").ToString.ToLower()
            Case "choix"
                Dg.Rows(i).Cells(0).ReadOnly = True
                Dg.Rows(i).Cells(1).ReadOnly = True
                ' A missing choice value is taken from DEFAUT and is true only for 'true', 'vrai',
                ' 'oui' or '1' after trimming and lowercasing: DEFAUT ' Oui ' gives 'True', 'x' or
                ' null gives 'False'. The DataRow itself changes, so this value is saved on OK.
                If IsDBNull(dr("VALEUR")) Then
                    If IsDBNull(dr("DEFAUT")) Then
                        dr("VALEUR") = "False"
                    ElseIf {"true", "vrai", "oui", "1"}.Contains(dr("DEFAUT").ToString.Trim.ToLower) Then
                        dr("VALEUR") = "True"
                    Else
                        dr("VALEUR") = "False"
                    End If
                End If
                Dg.Rows(i).Cells(0).Value = General.Isnull(dr("VALEUR"), "False")

            Case Else
                If General.Isnull(dr("LECTURE_SEULE"), False) Then
                    Dg.Rows(i).Cells(0).ReadOnly = True
                    Dg.Rows(i).Cells(1).ReadOnly = True
                Else
                    ' An editable row is still locked when LIMITER_LISTE is set on a list type, so
                    ' its value can only come from the list dialog opened by ClicOnButtonCell.
                    Dg.Rows(i).Cells(0).ReadOnly = General.Isnull(dr("LIMITER_LISTE"), False) And {"liste", "liste sql", "liste de valeur"}.Contains(dr("TYPE").ToString.ToLower)
                    Dg.Rows(i).Cells(1).ReadOnly = Dg.Rows(i).Cells(0).ReadOnly
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Opens the value list of a list-type question and applies the picked value through
    ''' ValueValidate; other types and read-only rows do nothing.
    ''' </summary>
    Private Sub ClicOnButtonCell(ByVal Dr As DataRow)

        If General.Isnull(Dr("LECTURE_SEULE"), False) Then Exit Sub
        ' Commits any pending cell edit first, so a typed value is validated before the list
        ' result replaces it.
        Dg.EndEdit()
        Select Case Dr("TYPE").ToString.ToLower
            Case "liste", "liste sql", "liste de valeur"
                Dim Template As String = CStr(General.Isnull(Dr("VALEUR_CONF"), ""))
                ' The template is first resolved without quote doubling and compared,
                ' case-insensitively, with an existing article code. If it names an article, the
                ' list is that article's ARTICLE_LISTE entries with designations; otherwise the
                ' template is resolved again with quotes doubled in substituted values and used as
                ' the query itself.
                Dim Sql As String = ReplaceAccodance(Template, Dr, Dr)
                If General.Isnull(Pold.GetDataScalar("SELECT ARTICLE FROM ARTICLE WHERE ARTICLE = '" & Sql.Replace("'", "''") & "'", False, False, 30000), "").ToString.ToLower = Sql.ToLower Then
                    Sql = "SELECT L.LISTE 'Code', A.DESIGNATION 'Désignation' FROM ARTICLE_LISTE L INNER JOIN ARTICLE A ON L.LISTE = A.ARTICLE WHERE L.ARTICLE = '" & Sql.Replace("'", "''") & "'"
                Else
                    Sql = ReplaceAccodance(Template, Dr, Dr, True)
                End If
                Dim Li As New PolyList(Me)
                Li.Pg.Id = "Configurateur_" & Dr("VARIABLE").ToString
                Li.IdSave = Dr("VARIABLE").ToString
                Li.LoadData(Sql)
                Sql = General.Isnull(Dr("VALEUR"), "")
                ' OK applies Li.Result and Ignore clears the answer with an empty string; any
                ' other result, such as Cancel, leaves it unchanged.
                Select Case Li.ShowDialog()
                    Case Windows.Forms.DialogResult.OK
                        ValueValidate(Dr, Li.Result)
                    Case Windows.Forms.DialogResult.Ignore
                        ValueValidate(Dr, "")
                End Select

        End Select
    End Sub
    ''' <summary>
    ''' Recomputes, in cascade, each answer whose DEFAUT refers to DrBase as {CF_&lt;VARIABLE&gt;}:
    ''' its DEFAUT is evaluated, the grid row is refreshed by ApplyValue, then its own dependents
    ''' are resolved recursively. Example: C's default uses {CF_B} and B's uses {CF_A}; changing A
    ''' updates B, then C. An exception ends the loop at the level where it occurs, and the rows
    ''' still waiting there keep their old values.
    ''' </summary>
    Private Sub ResolveDefaultValues(ByVal DrBase As DataRow)
        Try
            ' The filter is a LIKE on the raw DEFAUT text, so only the {CF_ spelling is found;
            ' quotes in the variable name are doubled for the filter expression.
            Dim Drs As DataRow() = _Dt.Select("DEFAUT LIKE '%{CF_" & DrBase("VARIABLE").replace("'", "''") & "}%'")
            If Drs Is Nothing Then Exit Sub

            Dim O
            For Each Dr In Drs
                ' DrBase supplies {variable} and Dr supplies {variable ligne}; other names are
                ' read from the current answers, which already include DrBase's new value.
                O = GlobalFunctions.CompileFunction(ReplaceAccodance(Dr("DEFAUT"), DrBase, Dr))
                Dr("VALEUR") = O
                ApplyValue(Dr)
                ResolveDefaultValues(Dr)
            Next

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Resolution without quote doubling, for text that is evaluated or compared rather than sent
    ''' as SQL.
    ''' </summary>
    Private Function ReplaceAccodance(ByVal Value As String, ByVal CurrentDataRow As DataRow, ByVal DrResolve As DataRow) As String
        Return ReplaceAccodance(Value, CurrentDataRow, DrResolve, False)
    End Function
    ''' <summary>
    ''' Doubles single quotes only when the text goes into a SQL literal, so O'NEIL becomes O''NEIL;
    ''' Nothing passes through unchanged.
    ''' </summary>
    Private Function SqlLiteralText(ByVal Text As String, ByVal ForSql As Boolean) As String
        If Not ForSql OrElse Text Is Nothing Then Return Text
        Return Text.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Replaces each {name} in Value. Reserved names, matched case-insensitively, are lg_globale,
    ''' article, variable (VARIABLE of CurrentDataRow) and variable ligne (VARIABLE of DrResolve).
    ''' Any other name takes the VALEUR of the answer with that exact VARIABLE or, failing that, of
    ''' the first answer whose VARIABLE ends with a backslash and the name. Names still unresolved
    ''' stay in place for GlobalFunctions.ReplaceAccodance.
    ''' </summary>
    Private Function ReplaceAccodance(ByVal Value As String, ByVal CurrentDataRow As DataRow, ByVal DrResolve As DataRow, ByVal ForSql As Boolean) As String
        If Value.IndexOf("{") < 0 Then Return Value
        ' The CF_ prefix is optional in any capitalisation, so {CF_X}, {cf_X} and {X} resolve
        ' alike.
        Value = Value.Replace("{CF_", "{")
        Value = Value.Replace("{Cf_", "{")
        Value = Value.Replace("{cf_", "{")
        Value = Value.Replace("{cF_", "{")
        ' Each Replace below swaps every occurrence of that placeholder, so a name used twice is
        ' substituted at once.
        Dim M As MatchCollection = GetRegexMatchCollection(Value, "\{[^}]+\}")
        Dim S As String
        For index As Integer = 0 To M.Count - 1
            S = M(index).ToString.Replace("{", Nothing).Replace("}", Nothing).Trim
            If S.ToLower.StartsWith("cf_") Then S = S.Substring(3)
            Select Case S.ToLower
                Case "lg_globale"
                    ' The line id is a Guid, so it goes in without quote doubling.
                    Value = Value.Replace("{" & S & "}", _Id_Lg.ToString)
                Case "article"
                    Value = Value.Replace("{" & S & "}", SqlLiteralText(_Article, ForSql))
                Case "variable"
                    Value = Value.Replace("{" & S & "}", SqlLiteralText(General.Isnull(CurrentDataRow("VARIABLE"), ""), ForSql))
                Case "variable ligne"
                    Value = Value.Replace("{" & S & "}", SqlLiteralText(General.Isnull(DrResolve("VARIABLE"), ""), ForSql))
                Case Else
                    Dim Drs As DataRow() = _Dt.Select("VARIABLE = '" & S.Replace("'", "''") & "'")
                    If Drs Is Nothing Then Continue For
                    If Drs.Length > 0 Then
                        Value = Value.Replace("{" & S & "}", SqlLiteralText(General.Isnull(Drs(0)("VALEUR"), ""), ForSql))
                    Else
                        ' Fallback for sub-question answers: {LONGUEUR} with no LONGUEUR row takes
                        ' the first row named like MOTEUR\LONGUEUR. With several parents defining
                        ' the same child, the first such row in _Dt wins.
                        Drs = _Dt.Select("VARIABLE LIKE '%\" & S.Replace("'", "''") & "'")
                        If Drs Is Nothing Then Continue For
                        If Drs.Length > 0 Then
                            Value = Value.Replace("{" & S & "}", SqlLiteralText(General.Isnull(Drs(0)("VALEUR"), ""), ForSql))
                        End If
                    End If
            End Select
        Next
        ' Only when braces remain and Pols exists is the rest resolved against Pols.CurrentPol and
        ' its current row.
        If Value.IndexOf("{") >= 0 And Pols IsNot Nothing Then
            Value = GlobalFunctions.ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, Value, False, False, Nothing, Nothing, False, False, False, Nothing)
        End If
        Return Value
    End Function
    ''' <summary>
    ''' Pushes a DataRow's value and a freshly looked-up description into the grid row holding that
    ''' same DataRow; a DataRow with no grid row changes nothing.
    ''' </summary>
    Private Sub ApplyValue(ByVal Dr As DataRow)
        Dim D As DataGridViewRow
        For Each D In Dg.Rows
            If D.Tag Is Dr Then
                D.Cells(0).Value = Dr("VALEUR")
                D.Cells(1).Value = GetDescription(Dr)
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Walks every grid row to evaluate each question's TEST and VISIBLE formulas, keeps the
    ''' outcome of TEST in the Tag of the row's first cell, and enables BtnOk only when no test
    ''' failed and no visible mandatory answer is empty. Header rows are skipped by the Tag type
    ''' check.
    ''' </summary>
    Private Sub Test()
        Dim Result As Boolean = True
        Dim Dr As DataRow
        Dim R As String
        Dim V As Boolean
        For Each D As DataGridViewRow In Dg.Rows
            ' R starts as 'True', so a TEST that throws leaves the cell Tag at 'True':
            ' Dg_CellEnter then reports a formula error and the warning icon is painted, yet BtnOk
            ' is not blocked by it.
            R = "True"
            If D.Tag.GetType Is GetType(DataRow) Then
                Dr = D.Tag
                If General.Isnull(Dr("TEST"), "") <> "" Then
                    Try

                        R = GlobalFunctions.CompileFunction(ReplaceAccodance(Dr("TEST"), Dr, Dr))
                        ' Only '1', '1.0' or 'true' pass, clearing the Tag to empty. Any other
                        ' result blocks OK and is kept in the Tag: 'False' or '0' shows
                        ' MESSAGE_TEST on entry, other text shows the formula error.
                        If R = "1" Or R = "1.0" Or R.ToLower = "true" Then
                            R = ""
                        Else
                            Result = False
                        End If
                    Catch
                    End Try
                    D.Cells(0).Tag = R
                End If

                ' Visibility is evaluated when a VISIBLE formula exists or the variable is a
                ' sub-question, that is, has a backslash after its first character.
                If General.Isnull(Dr("VISIBLE"), "") <> "" Or General.Isnull(Dr("VARIABLE"), "").ToString.LastIndexOf("\") > 0 Then

                    Try
                        'Cette application crée des variables surnuméraires : commek CF_POSTE\, ce qui provoque constament des new row lors des refresh des Batchs. pour contourer ce problème on force à visible s'il existe
                        V = True
                        R = General.Isnull(GlobalFunctions.CompileFunction(ReplaceAccodance(General.Isnull(Dr("VISIBLE"), ""), Dr, Dr)), "")
                        ' Visible when the result is empty, '1', '1.0', 'true' or 'vrai',
                        ' case-insensitively; anything else hides the row.
                        V = {"", "1", "1.0", "true", "vrai"}.Contains(R.ToLower)
                        If V And General.Isnull(Dr("VARIABLE"), "").ToString.LastIndexOf("\") > 0 Then
                            'comme la visiblité est à auto True mais que l'on est sur une variable surnuméraire c'est un contournement on va dire que la ligne n'est plus visible si le parent est caché afin de ne pas créer des lignes surnuméraires sur la réapparition de la variable parente
                            For Each DC As DataGridViewRow In Dg.Rows
                                If DC.Tag.GetType Is GetType(DataRow) Then
                                    ' The parent is the VARIABLE up to its last backslash:
                                    ' MOTEUR\TYPE has parent MOTEUR, A\B\C has A\B. Sub-questions
                                    ' sit below their parent in the grid, so the parent's
                                    ' visibility is already settled in this pass; only the first
                                    ' matching row is checked.
                                    If General.Isnull(CType(DC.Tag, DataRow)("VARIABLE"), "") = Dr("VARIABLE").ToString.Substring(0, General.Isnull(Dr("VARIABLE"), "").ToString.LastIndexOf("\")) Then
                                        If Not General.Isnull(DC.Visible, True) Then
                                            V = False
                                        End If
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        ' Cells are refreshed only when visibility really changes; an exception
                        ' leaves the row as it was.
                        If D.Visible <> V Then
                            D.Visible = V
                            ApplyValue(Dr)
                        End If
                    Catch
                    End Try
                End If

                ' A mandatory empty answer blocks OK only while its row is visible.
                If General.Isnull(Dr("OBLIGATOIRE"), False) And General.Isnull(Dr("VALEUR"), "") = "" And D.Visible Then Result = False
            End If
        Next
        BtnOk.Enabled = Result
    End Sub
    ''' <summary>
    ''' A click in the value column of a question opens its VALEUR as a hyperlink when
    ''' LIEN_HYPERTEXTE is set; every exception, such as a column-header click with row index -1, is
    ''' swallowed.
    ''' </summary>
    Private Sub Dg_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Dg.CellClick
        Try

            If e.ColumnIndex = 0 AndAlso Dg.Rows(e.RowIndex).Tag.GetType Is GetType(DataRow) Then
                Dim Dr As DataRow = Dg.Rows(e.RowIndex).Tag
                If Dr("LIEN_HYPERTEXTE") Then GlobalFunctions.FollowHyperLink(Dr("VALEUR"))
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Fills txtHelp with the question's COMM_ART in blue; when the first cell holds a test
    ''' outcome, appends in red MESSAGE_TEST (or a default text when null) for 'false' or '0',
    ''' otherwise the TEST formula and the raw outcome. A null event argument does nothing.
    ''' </summary>
    Private Sub Dg_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Dg.CellEnter
        If e IsNot Nothing AndAlso Dg.Rows(e.RowIndex).Tag IsNot Nothing AndAlso Dg.Rows(e.RowIndex).Tag.GetType Is GetType(DataRow) Then
            Dim Dr As DataRow = Dg.Rows(e.RowIndex).Tag
            txtHelp.Clear()

            txtHelp.SelectionColor = Color.Blue
            txtHelp.AppendText(General.Isnull(Dr("COMM_ART"), ""))
            If General.Isnull(Dg.Rows(e.RowIndex).Cells(0).Tag, "") <> "" Then
                TxtHelp.SelectionColor = Color.Red
                If Dg.Rows(e.RowIndex).Cells(0).Tag.ToString.ToLower = "false" Or Dg.Rows(e.RowIndex).Cells(0).Tag = "0" Then
                    TxtHelp.AppendText(ControlChars.Lf + General.Isnull(dr("MESSAGE_TEST"), "Pas de commentaire sur la nature de l'erreur suivant Test."))
                Else
                    TxtHelp.AppendText(ControlChars.Lf + "Erreur dans votre formule de Test : " + ControlChars.Lf + Dr("TEST") + ControlChars.Lf + Dg.Rows(e.RowIndex).Cells(0).Tag)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The row header gradient depends on the row of the current cell, so the row being left is
    ''' repainted to drop its highlight.
    ''' </summary>
    Private Sub Dg_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Dg.CellLeave
        Dg.InvalidateRow(e.RowIndex)
    End Sub
    ''' <summary>
    ''' Edits typed in the value column are committed through ValueValidate; a False result would
    ''' keep the user in the cell.
    ''' </summary>
    Private Sub Dg_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles Dg.CellValidating
        If Not Dg.Rows(e.RowIndex).Tag Is Nothing Then
            If e.ColumnIndex = 0 AndAlso Dg.Rows(e.RowIndex).Tag.GetType Is GetType(DataRow) Then
                Dim Dr As DataRow = Dg.Rows(e.RowIndex).Tag

                e.Cancel = Not ValueValidate(Dr, e.FormattedValue)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces the default painting of every row: headers become one band across the row, and
    ''' question rows get a custom row header with an indented label, then their cells with icons on
    ''' top.
    ''' </summary>
    Private Sub Dg_RowPrePaint(ByVal sender As Object, ByVal e As DataGridViewRowPrePaintEventArgs) Handles Dg.RowPrePaint
        ' Handled suppresses the grid's own row painting, so only what is drawn below appears;
        ' header rows have no cell painted at all.
        e.Handled = True

        Try
            Dim G As Graphics = e.Graphics
            Dim O As Object = Dg.Rows(e.RowIndex).Tag
            If O Is Nothing Then Exit Sub
            Dim Y As Integer = e.RowBounds.Top
            Dim H As Integer = e.RowBounds.Height
            If O.GetType.ToString = "System.String" Then
                Dim X As Integer = 0
                Dim W As Integer = e.RowBounds.Width

                ' The Tag's first character is the '+' or '-' state; the rest is the group name.
                Dim s As String = O.ToString.Substring(1)

                Dim Rect As Rectangle = New Rectangle(X, Y, W, H)
                Dim F As New Font("Arial", 14, FontStyle.Bold)
                ' Both gradient ends use the same colour, giving a plain fill.
                Dim LG As New Drawing2D.LinearGradientBrush(Rect, _GroupeColor1, _GroupeColor1, Drawing2D.LinearGradientMode.ForwardDiagonal)
                G.FillRectangle(LG, Rect)
                G.DrawString(s, F, Brushes.White, X, Y)
                ' '+' (expanded) draws the first ImgDg image and '-' the second, inside the right
                ' IconWidth pixels where Dg_CellMouseClick looks for the toggle click.
                If O.ToString.Substring(0, 1) = "+" Then
                    G.DrawImage(ImgDg.Images(0), W - IconWidth, Y + 2)
                Else
                    G.DrawImage(ImgDg.Images(1), W - IconWidth, Y + 2)
                End If
                X = 12
            Else
                Dim X As Integer = 0
                Dim Dr As DataRow = CType(O, DataRow)
                ' Only the last segment of the variable is shown. Any sub-question gets sp = 2, a
                ' 20-pixel indent, whatever its depth: after the substring no backslash is left,
                ' so Split returns one element.
                Dim S As String = CType(Dr("VARIABLE"), String)
                Dim sp As Integer
                If S.LastIndexOf("\") = -1 Then
                    sp = 0
                Else
                    S = S.Substring(S.LastIndexOf("\") + 1)
                    sp = S.Split("\").Length + 1
                End If

                Dim W As Integer = Dg.RowHeadersWidth - X
                Dim Rect As Rectangle = New Rectangle(X, Y, W, H)
                Dim F As New Font("Arial", 12, FontStyle.Regular)
                Dim LG As Drawing2D.LinearGradientBrush
                ' The row holding the current cell gets a gradient towards the selected colour;
                ' the others a plain detail colour.
                If Dg.CurrentCell?.RowIndex = e.RowIndex Then
                    LG = New Drawing2D.LinearGradientBrush(Rect, _GroupeColor1Selected, _DetailGolor1, Drawing2D.LinearGradientMode.ForwardDiagonal)
                Else
                    LG = New Drawing2D.LinearGradientBrush(Rect, _DetailGolor1, _DetailGolor1, Drawing2D.LinearGradientMode.ForwardDiagonal)
                End If

                G.FillRectangle(LG, Rect)

                Dim SizeL As System.Drawing.SizeF = G.MeasureString(S, F)
                Dim SizeP As System.Drawing.SizeF = G.MeasureString("...", F)
                If W - X < 0 Then W = 200
                ' Labels too wide are cut in proportion: with W = 150, a 300-pixel label and a
                ' 20-pixel '...', 300 - 20 + 20 > 150, so a 20-character label keeps 150 / 300 *
                ' 20 = 10 characters plus '...'.
                If SizeL.Width - SizeP.Width + 20 > W - X Then
                    S = S.Substring(0, (W - X) / (Math.Floor(SizeL.Width - SizeP.Width + 20)) * S.Length) + "..."
                End If

                Dim p As Brush
                If General.Isnull(O("OBLIGATOIRE"), False) Then
                    p = Brushes.Red
                Else
                    p = Brushes.Black
                End If
                G.DrawString(S, F, p, X + sp * 10, Y)

                'Repeint les cellules:
                Rect = New Rectangle(e.RowBounds.X + Dg.RowHeadersWidth, e.RowBounds.Y, e.RowBounds.Width - Dg.RowHeadersWidth, e.RowBounds.Height)
                ' Cells to the right of the row header are painted by the grid, leaving out their
                ' background part.
                e.PaintCells(Rect, DataGridViewPaintParts.All - DataGridViewPaintParts.Background)

                ' A choice row's value text is covered with white, since its value is shown as an
                ' image.
                If General.Isnull(Dr("TYPE"), "").ToString.ToLower = "choix" Then
                    e.Graphics.FillRectangle(Brushes.White, New Rectangle(Rect.X + 1, Rect.Y + 1, 30, rect.Height - 2))
                End If

                ' Any test outcome left by Test draws the warning image at the right end of the
                ' value column.
                If General.Isnull(Dg.Rows(e.RowIndex).Cells(0).Tag, "") <> "" Then
                    e.Graphics.DrawImage(Img.Images(2), New Point(e.RowBounds.X + Dg.RowHeadersWidth + Dg.Columns(0).Width - 16, e.RowBounds.Y))
                End If
                ' This Select compares TYPE with its exact spelling, unlike the lowercased checks
                ' elsewhere, so only 'Choix', 'Liste', 'Liste SQL', 'Liste de Valeur' and 'Objet'
                ' get these images.
                Select Case General.Isnull(Dr("TYPE"), "")
                    Case "Choix"
                        ' An empty choice is written back to the DataRow as 'False' during
                        ' painting; image 1 shows true, image 0 false.
                        If General.Isnull(Dr("VALEUR"), "") = "" Then Dr("VALEUR") = "False"
                        e.Graphics.FillRectangle(New SolidBrush(Color.White), New Rectangle(Dg.RowHeadersWidth + 2, Y + 1, 50, Dg.RowTemplate.Height - 2))
                        If General.Isnull(Dr("VALEUR"), "False") Then
                            e.Graphics.DrawImage(Img.Images(1), New PointF(Dg.RowHeadersWidth + 2, Y + 2))
                        Else
                            e.Graphics.DrawImage(Img.Images(0), New PointF(Dg.RowHeadersWidth + 2, Y + 2))
                        End If
                    Case "Liste SQL", "Liste de Valeur", "Liste"
                        G.DrawImage(ImgDg.Images(2), Dg.RowHeadersWidth + Dg.Columns(0).Width - 16, Y + 2)
                    Case "Objet"
                        G.DrawImage(ImgDg.Images(3), Dg.RowHeadersWidth + Dg.Columns(0).Width - 16, Y + 2)
                End Select

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handles clicks on the zones painted by Dg_RowPrePaint: a header's toggle icon and, on
    ''' question rows, the check area and the button area of the value column. e.X is relative to
    ''' the clicked cell.
    ''' </summary>
    Private Sub Dg_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Dg.CellMouseClick
        If e.RowIndex >= 0 Then

            Dim O As Object = Dg.Rows(e.RowIndex).Tag
            If O Is Nothing Then Exit Sub
            Dim Rect As Rectangle = Dg.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            If O.GetType.ToString = "System.String" Then
                ' Only the right IconWidth pixels of a cell in column 1 or later toggle the group.
                If e.ColumnIndex >= 1 And e.X >= Rect.Width - IconWidth Then
                    Dim sign As String
                    If O.ToString.Substring(0, 1) = "+" Then
                        sign = "-"
                    Else
                        sign = "+"
                    End If
                    ' Question rows below are shown or hidden up to the next header. With Ctrl
                    ' held the walk continues through every following group and their headers take
                    ' the same sign, so Ctrl-click expands or collapses this group and all after
                    ' it.
                    For X As Integer = e.RowIndex + 1 To Dg.Rows.Count - 1
                        If Dg.Rows(X).Tag.GetType.ToString = "System.String" Then
                            If My.Computer.Keyboard.CtrlKeyDown = True Then
                                Dg.Rows(X).Tag = sign & Dg.Rows(X).Tag.ToString.Substring(1)
                            Else
                                Exit For
                            End If
                        Else
                            Dg.Rows(X).Visible = IIf(sign = "+", True, False)
                        End If
                    Next
                    ' Clicking an expanded '+' header collapses it to '-', and the reverse.
                    Dg.Rows(e.RowIndex).Tag = sign & O.ToString.Substring(1)
                    ' Shown rows whose VISIBLE formula is false are hidden again. Test shows the
                    ' rows of other groups by their formula, so those still collapsed are hidden
                    ' back.
                    If sign = "+" Then
                        Test()
                        Dim Collapsed As Boolean = False
                        For Each D As DataGridViewRow In Dg.Rows
                            If D.Tag.GetType Is GetType(DataRow) Then
                                If Collapsed Then D.Visible = False
                            Else
                                Collapsed = D.Tag.ToString.StartsWith("-")
                            End If
                        Next
                    End If
                End If
            Else
                Dim Dr As DataRow = O
                ' A click in the first 16 pixels of a choice's value cell toggles it: 'False'
                ' becomes 'True' and the reverse, passed as text.
                If Dr("TYPE").ToString.ToLower = "choix" And Not General.Isnull(Dr("LECTURE_SEULE"), False) Then
                    If e.ColumnIndex = 0 And e.X < 16 Then
                        ValueValidate(Dr, CStr(Not CBool(General.Isnull(Dr("VALEUR"), "False"))))
                    End If
                End If
                ' The right IconWidth pixels of the value column open the list; ClicOnButtonCell
                ' ignores types other than lists.
                If e.ColumnIndex = 0 And e.X >= Dg.Columns(0).Width - IconWidth Then ClicOnButtonCell(Dr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keyboard equivalents on the current question: Delete clears the answer, Ctrl+Space opens the
    ''' list, Space toggles a choice and F3 repeats from the row above.
    ''' </summary>
    Private Sub Dg_KeyDown(sender As Object, e As KeyEventArgs) Handles Dg.KeyDown
        If Dg.CurrentCell Is Nothing Then Exit Sub
        If Dg.Rows(Dg.CurrentCell.RowIndex).Tag Is Nothing Then Exit Sub
        If e.KeyCode = Keys.Delete AndAlso Dg.Rows(Dg.CurrentCell.RowIndex).Tag.GetType Is GetType(DataRow) Then ValueValidate(Dg.Rows(Dg.CurrentCell.RowIndex).Tag, DBNull.Value)
        If Dg.Rows(Dg.CurrentCell.RowIndex).Tag.GetType Is GetType(DataRow) Then
            Dim Dr As DataRow = Dg.Rows(Dg.CurrentCell.RowIndex).Tag
            If e.KeyCode = Keys.Space Then
                If e.Control Then
                    ClicOnButtonCell(Dg.Rows(Dg.CurrentCell.RowIndex).Tag)
                Else
                    If Dr("TYPE").ToString.ToLower = "choix" And Not General.Isnull(Dr("LECTURE_SEULE"), False) Then
                        ValueValidate(Dr, CStr(Not CBool(General.Isnull(Dr("VALEUR"), "False"))))
                    End If
                End If
            End If
            If e.KeyCode = Keys.F3 And Not General.Isnull(Dr("LECTURE_SEULE"), False) Then
                Try
                    ' F3 reads the same column one row up: on the first row the index is -1 and
                    ' the exception is swallowed, and a header above gives Nothing and stops. For
                    ' a choice the stored value is toggled rather than copied.
                    Dim value As Object = Dg(Dg.CurrentCell.ColumnIndex, Dg.CurrentCell.RowIndex - 1).Value()
                    If value Is Nothing Then
                        Exit Sub
                    End If
                    Dg.CurrentCell.Value = value
                    If Dr("TYPE").ToString.ToLower = "choix" Then
                        ValueValidate(Dr, CStr(Not CBool(General.Isnull(Dr("VALEUR"), "False"))))
                    Else
                        ValueValidate(Dr, value)
                    End If
                Catch
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks the value up as an article designation, then as the SYS_LISTE text of the list named
    ''' after the variable. A null scalar in a String compares equal to empty in VB, so the fallback
    ''' also runs when no article matches.
    ''' </summary>
    Private Function GetDescription(ByVal Dr As DataRow) As String
        GetDescription = Pold.GetDataScalar("SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE = '" & General.Isnull(Dr("VALEUR"), "").ToString.Replace("'", "''") & "'", False, False, 30000)
        If GetDescription = "" Then
            GetDescription = Pold.GetDataScalar("SELECT CODIFICATION_TEXTE FROM SYS_LISTE WHERE VALEUR = '" & General.Isnull(Dr("VALEUR"), "").ToString.Replace("'", "''") & "' AND SYS_LISTE = '" & Dr("VARIABLE").ToString.Replace("'", "''") & "'", False, False, 30000)
        End If
    End Function
    ''' <summary>
    ''' Central write path for an answer. It writes into the row of Dg.CurrentCell, not the row
    ''' holding Dr, so callers must pass the current row's DataRow. After storing the value it
    ''' rebuilds the sub-questions under Dr from the article named by the new value, recomputes
    ''' dependent defaults, reruns Test and repaints.
    ''' </summary>
    Public Function ValueValidate(ByVal Dr As DataRow, ByVal NewValue As Object) As Boolean
        ' An empty choice is stored as False.
        If Dr("TYPE").ToString.ToLower = "choix" AndAlso NewValue = "" Then
            NewValue = False
        End If
        ' An unchanged answer, compared as text, leaves the row and its sub-questions as they are.
        If General.Isnull(Dr("VALEUR"), "").ToString = General.Isnull(NewValue, "").ToString Then Return True
        Dr("VALEUR") = NewValue
        Dg.Rows(Dg.CurrentCell.RowIndex).Cells(0).Value = NewValue
        Dg.Rows(Dg.CurrentCell.RowIndex).Cells(1).Value = GetDescription(Dr)
        Dim DataRowToDelete As DataRow
        ' Runs backwards from the last row to the current one so RemoveAt does not shift rows
        ' still to visit; every row whose VARIABLE starts with Dr's VARIABLE plus a backslash
        ' goes, deeper levels included. Delete marks a loaded row Deleted for BtnOk_Click, while a
        ' row added in this session is dropped from the table at once.
        For Index As Integer = Dg.Rows.Count - 1 To Dg.CurrentCell.RowIndex Step -1
            If Dg.Rows(Index).Tag.GetType Is GetType(DataRow) Then
                DataRowToDelete = Dg.Rows(Index).Tag
                If DataRowToDelete("VARIABLE").ToString.StartsWith(Dr("VARIABLE") + "\") Then
                    Dg.Rows.RemoveAt(Index)
                    DataRowToDelete.Delete()
                End If
            End If
        Next
        Dim strref As String = NewValue.ToString
        Dim X As Integer = 0
        ' The new value is read as an article code whose configurable questions become
        ' sub-questions; for a choice switched on with VALEUR_CONF set, VALEUR_CONF names the
        ' article, so VALEUR_CONF K1 set to True loads the questions of K1.
        If Dr("TYPE").ToString.ToLower = "choix" AndAlso (General.Isnull(Dr("VALEUR_CONF"), "") <> "" And NewValue) Then
            strref = Dr("VALEUR_CONF")
        End If
        Dim Dt As DataTable = Pold.GetDataQuery("SELECT * FROM ARTICLE_CONFIGURABLE WHERE ARTICLE = '" & strref.Replace("'", "''") & "' ORDER BY GROUPE, ORDRE, VARIABLE", "", False, False, True, Nothing, 30000, False, False)
        If Not Dt Is Nothing Then
            For Each Dr2 As DataRow In Dt.Rows()
                X += 1
                DataRowToDelete = _Dt.NewRow
                DataRowToDelete("ID") = Guid.NewGuid
                DataRowToDelete("ID_LG") = Dr("ID_LG")
                If _Dt.Columns.Contains("ID_BESOIN") Then DataRowToDelete("ID_BESOIN") = Dr("ID_BESOIN")
                ' The path is the parent's VARIABLE, a backslash and the child's own name, and the
                ' row takes the parent's group and keys, so it is saved with the parent and shown
                ' in its group.
                DataRowToDelete("VARIABLE") = Dr("VARIABLE") + "\" + Dr2("VARIABLE")
                DataRowToDelete("ID_CONFIGURABLE") = Dr2("ID")
                dataRowToDelete("GROUPE") = Dr("GROUPE")
                DataRowToDelete("ORDRE") = Dr2("ORDRE")
                DataRowToDelete("COMMENTAIRE") = Dr2("COMMENTAIRE")
                DataRowToDelete("GROUPE") = Dr("GROUPE")

                DataRowToDelete("TYPE") = Dr2("TYPE")
                DataRowToDelete("VALEUR_CONF") = Dr2("VALEUR")

                DataRowToDelete("FORMAT") = Dr2("FORMAT")
                DataRowToDelete("DEFAUT") = Dr2("DEFAUT")
                DataRowToDelete("OBLIGATOIRE") = Dr2("OBLIGATOIRE")
                ' Only VISIBLE is rewritten, and only the '{CF_' spelling, so references point at
                ' siblings under the same parent: with parent MOTEUR, {CF_TYPE} becomes
                ' {CF_MOTEUR\TYPE}. DEFAUT and TEST are copied as they are.
                DataRowToDelete("VISIBLE") = Dr2("VISIBLE").ToString.Replace("{CF_", "{CF_" + Dr("VARIABLE") + "\")
                DataRowToDelete("LIMITER_LISTE") = Dr2("LIMITER_LISTE")
                DataRowToDelete("TEST") = Dr2("TEST")
                DataRowToDelete("LECTURE_SEULE") = Dr2("LECTURE_SEULE")
                DataRowToDelete("BLOQUE") = Dr2("BLOQUE")

                Try
                    ' The default is evaluated against the new row itself; a failure leaves VALEUR
                    ' null.
                    DataRowToDelete("VALEUR") = CompileFunction(ReplaceAccodance(DataRowToDelete("DEFAUT"), DataRowToDelete, DataRowToDelete))
                Catch
                End Try
                _Dt.Rows.Add(DataRowToDelete)
                Dim U As Object() = {DataRowToDelete("VALEUR"), Pold.GetDataScalar("SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE = '" & DataRowToDelete("VALEUR").ToString.Replace("'", "''") & "'", False, False, 30000)}
                ' X counts rows added so far, so sub-questions land directly under the current row
                ' in definition order; AddInfo then sets the Tag, description and locks.
                Dim R As Integer = Dg.CurrentCell.RowIndex + X
                Dg.Rows.Insert(R, U)
                Dg.Rows(R).Visible = True
                Dg.Rows(R).Tag = DataRowToDelete
                AddInfo(DataRowToDelete, R)
            Next
        End If
        ' Runs after the sub-questions exist so their values can feed dependent defaults.
        ResolveDefaultValues(Dr)
        Test()
        Dg.Invalidate()
        Return True
    End Function
    ''' <summary>
    ''' Restores the layout saved by Config_FormClosing under a key built from the screen size.
    ''' Fields 4 to 9 are the row header width, the three column widths, Sp's second-panel collapsed
    ''' state and the splitter distance, as in '10,20,800,600,150,200,300,250,False,400'. Columns
    ''' first get equal thirds of the remaining width, kept if reading the later fields fails.
    ''' </summary>
    Private Sub Configurateur_Load(sender As Object, e As EventArgs) Handles MyClass.Load
        Dim S As String = Pold.GetConfig("Sequoia_Config:" & My.Computer.Screen.Bounds.Size.ToString)
        If S <> "" Then
            Dim Sp As String() = S.Split(",")
            Dg.RowHeadersWidth = Sp(4)
            Dg.Columns(0).Width = (Dg.Width - Dg.RowHeadersWidth) / 3
            Dg.Columns(1).Width = (Dg.Width - Dg.RowHeadersWidth) / 3
            Dg.Columns(2).Width = (Dg.Width - Dg.RowHeadersWidth) / 3
            Try
                Me.Sp.SplitterDistance = Sp(9)
                Me.Sp.Panel2Collapsed = Sp(8)
                Dg.Columns(2).Width = Sp(7)
                Dg.Columns(1).Width = Sp(6)
                Dg.Columns(0).Width = Sp(5)
            Catch
            End Try
        End If
        Dg.DefaultCellStyle.Font = New Font("Arial", 12)

    End Sub
    ''' <summary>
    ''' Writes position, size, row header width, column widths, panel state and splitter distance in
    ''' the order Configurateur_Load reads them; the first four fields are not read back.
    ''' </summary>
    Private Sub Config_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyClass.FormClosing
        If Not Pold Is Nothing Then
            Dim S As String = Me.Left.ToString & "," & Me.Top.ToString & "," & Me.Width.ToString & "," & Me.Height.ToString & "," & Dg.RowHeadersWidth.ToString & "," & Dg.Columns(0).Width.ToString & "," & Dg.Columns(1).Width.ToString & "," & Dg.Columns(2).Width.ToString & "," & Sp.Panel2Collapsed.ToString & "," & Sp.SplitterDistance.ToString
            Pold.SetConfig("Sequoia_Config:" & My.Computer.Screen.Bounds.Size.ToString, S)
        End If
    End Sub
    ''' <summary>
    ''' Saves the question rows, then the deletions, then creates or assigns the code typed in
    ''' TxtArticle, and finally runs Specif_Validation_Configuration and refreshes Pols.CurrentPol,
    ''' swallowing errors of that last step.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        ' A collapsed group only hides rows for display, so every question row is shown again and
        ' Test hides back those whose VISIBLE formula is false.
        For Each D As DataGridViewRow In Dg.Rows
            If D.Tag.GetType Is GetType(DataRow) Then D.Visible = True
        Next
        Test()
        For Index As Integer = 0 To Dg.Rows.Count - 1
            If Dg.Rows(Index).Tag.GetType Is GetType(DataRow) Then
                Dim Dr As DataRow = Dg.Rows(Index).Tag
                ' ORDRE becomes the grid index, headers included, so the saved order is the
                ' display order: the first question under the first header gets 1.
                Dr("ORDRE") = Index
                Dr("COMMENTAIRE") = Dg.Rows(Index).Cells(2).Value
                ' Visibility is read from the grid row, where by now only a VISIBLE formula hides a
                ' row, so a hidden row is saved as NON_VISIBLE with its value cleared.
                If Not Dg.Rows(Index).Visible Then
                    Dr("NON_VISIBLE") = True
                    Dr("VALEUR") = DBNull.Value
                Else
                    Dr("NON_VISIBLE") = False
                End If
                Pold.SaveDataRow(Dr, False, "")
            End If
        Next
        ' Sub-questions removed by a changed answer are deleted from the database too.
        For Each Dr As DataRow In _Dt.Select("", "", DataViewRowState.Deleted)
            Pold.SaveDataRow(Dr, False, "")
        Next

        ' An unknown code in TxtArticle is created by DUPLIQUE_ARTICLE from the base article with
        ' the typed designation, then linked back through CONFIGURABLE_BASE.
        If Pold.GetDataScalar("SELECT COUNT(*) FROM ARTICLE WHERE ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "'", False, False, 30000) = 0 Then
            Pold.ExecuteQuery("EXEC DUPLIQUE_ARTICLE @ARTICLE_BASE = '" & _Article.Replace("'", "''") & "', @ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "', @DESIGNATION = '" & TxtDescription.Text.Replace("'", "''") & "'", False, 0)
            Pold.ExecuteQuery("UPDATE ARTICLE SET CONFIGURABLE_BASE = '" & _Article.Replace("'", "''") & "' WHERE ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "'", False, 0)
        End If

        ' When the parameter is on and the code changed, the article's stored answers are replaced
        ' by the answers of this line or requirement.
        If Pold.GetParameter("Config_MAJ_Article_Configure", "False").ToLower = "true" And _Article <> TxtArticle.Text Then
            Pold.ExecuteQuery("DELETE ARTICLE_CONFIGURE WHERE ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "'", False, 0)
            Pold.ExecuteQuery("INSERT ARTICLE_CONFIGURE (ARTICLE, VARIABLE, VALEUR) SELECT '" & TxtArticle.Text.Replace("'", "''") & "', VARIABLE, VALEUR FROM LG_GLOBALE_CONFIGURE WHERE " & If(_Id_Besoin > 0, "ID_BESOIN = @p0", "ID_LG = '" & _Id_Lg.ToString & "'"), False, 0, {_Id_Besoin})
        End If

        If TxtArticle.Text <> _Article Then
            ' For a requirement the article is its component, as in Loaddata.
            If _Id_Besoin > 0 Then
                Pold.ExecuteQuery("UPDATE BESOIN SET COMPOSANT = @p0 WHERE ID = @p1", False, 0, {TxtArticle.Text, _Id_Besoin})
            Else
                Pold.ExecuteQuery("UPDATE LG_GLOBALE SET ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "' WHERE ID = '" & _Id_Lg.ToString & "'", False, 0)
            End If
        End If
        Try
            ' The procedure receives the line id in both modes.
            Pold.ExecuteQuery("EXEC Specif_Validation_Configuration '" & _Id_Lg.ToString & "'", False, 0)
            Pols.CurrentPol.RefreshCurrentData(Pols.CurrentPol)
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Ctrl+Enter triggers OK; PerformClick does nothing while BtnOk is disabled, so Test's verdict
    ''' still applies.
    ''' </summary>
    Private Sub Config_KeyDown(sender As Object, e As KeyEventArgs) Handles MyClass.KeyDown
        If e.Control And e.KeyCode = Keys.Enter Then
            BtnOk.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' The collapsed state set here is saved on closing and restored on load.
    ''' </summary>
    Private Sub BtnRL_Click(sender As Object, e As EventArgs) Handles BtnRL.Click
        Sp.Panel2Collapsed = Not Sp.Panel2Collapsed
    End Sub
End Class
