' Dialog for entering the translation of one word into a chosen language and storing it in the
' TRADUCTION table. LoadData must run first: it shows the word and fills the language list.
' Picking a language loads any stored translation into the text box. BtnTrad opens an external
' translation page built from a configurable parameter. BtnOk saves the default language, replaces
' the stored row and reloads the application's translations.
Imports SQPZFunctions

Public Class PolyTrad
    ''' <summary>
    ''' Default for the "Site de Traduction Liaison" parameter: a query that turns the French
    ''' language name into a language code and appends the word to build the link.
    ''' </summary>
    Dim UpdateParameter As String = "SELECT 'https://translate.google.fr/?hl=fr#fr/' + CASE " & vbCrLf &
        "WHEN '{LANGUE}' = 'Allemande' THEN 'de'" & vbCrLf &
        "WHEN '{LANGUE}' = 'Anglaise' THEN 'en'" & vbCrLf &
        "WHEN '{LANGUE}' = 'Chinoise' THEN 'zh-CN'" & vbCrLf &
        "WHEN '{LANGUE}' = 'Espagnole' THEN 'es'" & vbCrLf &
        "WHEN '{LANGUE}' = 'Française' THEN 'fr'" & vbCrLf &
        "WHEN '{LANGUE}' = 'Portuguaise' THEN 'pt' " & vbCrLf &
        "END + '/' + '{MOT}'"
    Public Sub LoadData(Word As String)
        LblWord.Text = Word
        ' Only active Langue entries with a non-empty value are offered.
        Dim dt As DataTable = Pold.GetDataQuery("SELECT VALEUR FROM SYS_LISTE WHERE SYS_LISTE = 'Langue' AND ISNULL(INACTIF,0) = 0 AND ISNULL(VALEUR,'') <> ''", "", False, False, False, Nothing, 30000, False, False)
        For Each dr As DataRow In dt.Rows
            CBLang.Items.Add(dr(0))
        Next
        ' Changing the selection fires CBLang_SelectedIndexChanged, which loads the stored
        ' translation. When nothing ends up selected, the first language is used.
        CBLang.SelectedItem = Pold.GetConfig("F7_Langue_Defaut")
        If CBLang.SelectedItem = Nothing Then
            CBLang.SelectedIndex = 0
        End If
    End Sub
    Private Sub BtnTrad_Click(sender As Object, e As EventArgs) Handles BtnTrad.Click
        ' The placeholders are replaced in whatever text the parameter holds, so a customized
        ' value must keep them.
        ' Quotes are doubled only where the parameter is a query, as FollowHyperLink runs it.
        Dim Lnk As String = Pold.GetParameter("Site de Traduction Liaison", UpdateParameter)
        ' For the word l'eau, a query parameter receives l''eau, while a plain link keeps l'eau
        ' unchanged.
        Dim Q As String = If(Lnk.StartsWith("SELECT "), "''", "'")
        FollowHyperLink(Lnk.Replace("{LANGUE}", CBLang.Text.Replace("'", Q)).Replace("{MOT}", LblWord.Text.Replace("'", Q)))
        ' Focus moves to TxtTrans so the result can be typed or pasted straight away.
        TxtTrans.Focus()
    End Sub
    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        Pold.SetConfig("F7_Langue_Defaut", CStr(CBLang.SelectedItem))
        ' Deleting before inserting keeps at most one row per word and language. Each apostrophe
        ' is doubled so the values stay inside their SQL literals.
        Pold.ExecuteQuery("DELETE TRADUCTION WHERE MOT = '" + LblWord.Text.Replace("'", "''") + "' AND LANGUE = '" + CBLang.SelectedItem.ToString.Replace("'", "''") + "'", False, 0)
        Pold.ExecuteQuery("INSERT TRADUCTION(MOT, LANGUE, RESULTAT) SELECT '" + LblWord.Text.Replace("'", "''") + "','" + CBLang.SelectedItem.ToString.Replace("'", "''") + "','" + TxtTrans.Text.Replace("'", "''") + "'", False, 0)
        ' Reloaded so the new translation takes effect at once.
        Appli.App.LoadTraduction()
    End Sub
    Private Sub CBLang_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBLang.SelectedIndexChanged
        ' Runs on every language change and replaces whatever was typed with the stored result for
        ' the new language.
        TxtTrans.Text = CStr(Pold.GetDataScalar("SELECT RESULTAT FROM TRADUCTION WHERE MOT = '" + LblWord.Text.Replace("'", "''") + "' AND LANGuE = '" + CBLang.SelectedItem.ToString.Replace("'", "''") + "'", False, False, 30000))
    End Sub
End Class
