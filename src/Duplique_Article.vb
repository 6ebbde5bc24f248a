' Dialog that copies an existing article under a new article code. LoadData must run first: it
' keeps the source code, proposes a new code from a database function, restores each checkbox from
' a setting keyed "Duplique_Article_" plus the control's name, and fills in the source
' designation. On validation the new code is refused if it already exists. Otherwise the checkbox
' states are saved, the Duplique_Article procedure runs with the options as 1/0 flags, and the
' dialog returns OK.
Imports GlobalFunctions
Imports SQPZFunctions

Public Class Duplique_Article
    Private _Article As String
    Friend Sub LoadData(ByVal Article As String)
        _Article = Article
        Me.LblTitre.Text = "Duplication à partir de l'article : " & _Article
        Try
            ' If the function call fails, the source code itself is proposed, which validation
            ' refuses as already existing until the user changes it.
            TxtArticle.Text = GetDataScalar("SELECT dbo.Duplique_Article_New_Code('" & _Article.Replace("'", "''") & "')", False, True, 30000)
        Catch ex As Exception
            TxtArticle.Text = _Article
        End Try
        Try
            ' "True" is passed as the fallback for a missing setting; any error while reading
            ' leaves the box in its designer state.
            Me.ChkArticle.Checked = General.Isnull(GetConfig("Duplique_Article_" & Me.ChkArticle.Name), "True")
        Catch
        End Try
        Try
            Me.ChkTarif.Checked = General.Isnull(GetConfig("Duplique_Article_" & Me.ChkTarif.Name), "True")
        Catch
        End Try
        Try
            Me.ChkNomenclature.Checked = General.Isnull(GetConfig("Duplique_Article_" & Me.ChkNomenclature.Name), "True")
        Catch
        End Try
        Try
            Me.ChkConfig.Checked = General.Isnull(GetConfig("Duplique_Article_" & Me.ChkConfig.Name), "True")
        Catch
        End Try
        Try
            Me.ChkIndice.Checked = General.Isnull(GetConfig("Duplique_Article_" & Me.ChkIndice.Name), "True")
        Catch
        End Try

        Try
            ' The designation shown here, possibly edited, is what is sent as @DESIGNATION.
            TxtDésignation.Text = GetDataScalar("SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE = '" & _Article.Replace("'", "''") & "'", False, False, 30000)
        Catch
        End Try
    End Sub

    Private Sub BtnValider_Click(sender As Object, e As EventArgs) Handles BtnValider.Click
        ' This check comes before any setting is saved, so a refused code changes nothing and
        ' leaves the dialog open.
        If GetDataScalar("SELECT Count(*) FROM ARTICLE WHERE ARTICLE = '" & TxtArticle.Text.Replace("'", "''") & "'", False, False, 30000) > 0 Then
            MsgBox("Ce Code Article existe déjà")
            Return
        End If
        SetConfig("Duplique_Article_" & Me.ChkArticle.Name, Me.ChkArticle.Checked.ToString)
        SetConfig("Duplique_Article_" & Me.ChkTarif.Name, Me.ChkTarif.Checked.ToString)
        SetConfig("Duplique_Article_" & Me.ChkNomenclature.Name, Me.ChkNomenclature.Checked.ToString)
        SetConfig("Duplique_Article_" & Me.ChkConfig.Name, Me.ChkConfig.Checked.ToString)
        SetConfig("Duplique_Article_" & Me.ChkIndice.Name, Me.ChkIndice.Checked.ToString)
        ' Each text value has its quotes doubled to keep the SQL literal valid, e.g. AB'C becomes
        ' AB''C.
        ExecuteQuery("EXEC Duplique_Article @ARTICLE_BASE = '" & _Article.Replace("'", "''") &
                     "', @ARTICLE = '" & TxtArticle.Text.Replace("'", "''") &
                     "', @TARIF = " & IIf(Me.ChkTarif.Checked, "1", "0") &
                     ", @NOMENCLATURE = " & IIf(Me.ChkNomenclature.Checked, "1", "0") &
                     ", @DESIGNATION = '" & TxtDésignation.Text.Replace("'", "''") &
                     "', @CONFIG = " & IIf(Me.ChkConfig.Checked, "1", "0") &
                     ", @INDICE = " & IIf(Me.ChkIndice.Checked, "1", "0"), False, 0)
        ' OK is only reached when the procedure call did not throw.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
