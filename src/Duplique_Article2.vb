' Lets the user copy an existing article under a new code by running the Duplique_Article stored
' procedure with a chosen set of options. LoadData must run first: it records the source article,
' lists the procedure's optional parameters as tickable rows in the grid, and proposes a new code
' and designation. The validate button then reads those rows back from the shared Dt table to
' build and run the call.
Imports SQPZFunctions


Public Class Duplique_Article2

    Private _Article As String
    Private Dt As DataTable

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim Dt As New DataTable("D2")
        Dt.Columns.Add("SELECTION")
        Dt.Columns.Add("PARAMETRE", GetType(Boolean))

    End Sub

    Friend Sub LoadData(Article As String)
        _Article = Article

        ' Every parameter except the three always passed becomes a row, and its SELECTION starts
        ' null, which counts as unticked.
        Dt = Pold.GetDataQuery("SELECT REPLACE(PARAMETER_NAME, '@','') PARAMETRE, CONVERT(Bit, NULL) SELECTION FROM INFORMATION_SCHEMA.PARAMETERS WHERE SPECIFIC_NAME = 'Duplique_Article' AND PARAMETER_NAME NOT IN ('@ARTICLE_BASE', '@ARTICLE', '@DESIGNATION')", "", False, False, False, Nothing, 30000, False, False)

        Dim S As String = Pold.GetConfig("Duplique_Article_2")

        If S <> "" Then
            ' The saved setting is a semicolon-separated list of parameter names, so the empty
            ' piece after the final separator matches no row.
            For Each Txt As String In S.Split(";")
                For Each DtRow As DataRow In Dt.Rows
                    If DtRow("PARAMETRE") = Txt Then DtRow("SELECTION") = True
                Next
            Next
        End If

        Pg.NotInsertedRow = True
        Pg.NotDeletedRow = True
        Pg.LoadData(Appli.App.Xelt("xDuplicationArticle2"), Dt, False, True, False)

        LblTitre.Text = "Duplication à partir de l'article : " & _Article

        Try
            ' If the function that proposes a code fails, the source article's code is offered
            ' instead.
            TxtArticle.Text = Pold.GetDataScalar("SELECT dbo.Duplique_Article_New_Code('" & _Article.Replace("'", "''") & "')", False, True, 30000)
        Catch ex As Exception
            TxtArticle.Text = _Article
        End Try

        Try
            TxtDésignation.Text = Pold.GetDataScalar("SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE = '" & _Article.Replace("'", "''") & "'", False, False, 30000)
        Catch
        End Try
    End Sub

    Private Sub BtnValider_Click(sender As Object, e As EventArgs) Handles BtnValider.Click
        If Pold.GetDataScalar("SELECT Count(*) FROM ARTICLE WHERE ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "'", False, False, 30000) > 0 Then
            ' Leaving here keeps the dialog open so the user can change the code.
            MsgBox("Ce Code Article existe déjà")
            Exit Sub
        End If

        ' Each clause ends with a comma, which is trimmed before execution. For example, ticking
        ' PRIX yields "…@DESIGNATION = 'X',@PRIX = 1"; with nothing ticked, only the comma after
        ' the designation is removed.
        Dim S = "", SqlString = "EXEC Duplique_Article @ARTICLE_BASE = '" & _Article.Replace("'", "''") & "', @ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "', @DESIGNATION = '" & TxtDésignation.Text.Replace("'", "''") & "',"

        For Each dr As DataRow In Dt.Rows
            If General.Isnull(dr("SELECTION"), False) Then
                S += dr("PARAMETRE") + ";"
                SqlString += "@" + dr("PARAMETRE") + " = 1,"
            End If
        Next

        ' The ticks are saved before the procedure runs, so they are preselected next time even if
        ' the run fails.
        Pold.SetConfig("Duplique_Article_2", S)
        Pold.ExecuteQuery(SqlString.Substring(0, SqlString.Length - 1), False, 0)

        Me.DialogResult = DialogResult.OK
    End Sub
End Class
