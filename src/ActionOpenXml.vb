' Edits an action's PARAMETERS column, stored as one "¥"-separated string of five fields:
' hyperlink path, query, a visibility flag, output file name and a don't-open flag. LoadData fills
' the controls from the row and then clears StopEvt. After that, each text or checkbox change
' calls SaveDr, which rebuilds the whole string and writes it back to the same row.
Imports SQPZFunctions

Public Class ActionOpenXml
    Private _Dr As DataRow
    ''' <summary>
    ''' Starts True so that setting controls inside LoadData fires the change handlers without
    ''' overwriting the row.
    ''' </summary>
    Private StopEvt As Boolean = True

    Public Sub LoadData(Dr As DataRow, P As PolyGrid)
        _Dr = Dr
        Dim S() As String = General.Isnull(Dr("PARAMETERS"), "").ToString.Split("¥")
        ' Shorter strings are accepted: for example "a¥b¥True" fills only the first three controls
        ' and leaves the file name and don't-open box as they are.
        If S.Length >= 3 Then
            TxtHyperlink.Text = S(0)
            TxtQuery.Text = S(1)
            ChVisu.Checked = General.Isnull(S(2), "False")
        End If
        If S.Length >= 4 Then
            TxtFileName.Text = S(3)
        End If
        If S.Length >= 5 Then
            Ch_DontOpen.Checked = General.Isnull(S(4), "False")
        End If
        StopEvt = False
    End Sub
    Private Sub Txt_TextChanged(sender As Object, e As EventArgs) Handles TxtHyperlink.TextChanged, TxtQuery.TextChanged, TxtFileName.TextChanged
        SaveDr()
    End Sub
    Private Sub ChVisu_CheckedChanged(sender As Object, e As EventArgs) Handles ChVisu.CheckedChanged, Ch_DontOpen.CheckedChanged
        SaveDr()
    End Sub
    Private Sub SaveDr()
        If StopEvt Then Exit Sub
        ' All five fields are always written, so saving turns a shorter stored string into the
        ' full five-field form.
        Dim S As String = TxtHyperlink.Text & "¥" & TxtQuery.Text & "¥" & ChVisu.Checked.ToString & "¥" & TxtFileName.Text & "¥" & Ch_DontOpen.Checked.ToString
        _Dr("PARAMETERS") = S
    End Sub

    Private Sub BtnModify_Click(sender As Object, e As EventArgs) Handles BtnModify.Click
        Dim Ofd As OpenFileDialog = New OpenFileDialog
        Ofd.Filter = "Fichier Word Open XML|*.docx|Fichier Excel Open XML|*.xlsx"
        Dim Res As DialogResult = Ofd.ShowDialog
        If Res = DialogResult.OK Then
            TxtHyperlink.Text = Ofd.FileName
        End If
        Ofd.Dispose()
    End Sub
    Private Sub Lk_Excel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles Lk_Excel.LinkClicked
        Dim S As String = TxtHyperlink.Text
        ' Only when no file exists at the typed path is the text treated as relative to the
        ' "Chemin_Etat" parameter folder.
        If Not IO.File.Exists(S) Then S = Pold.GetParameter("Chemin_Etat", "") & "\" & S
        FollowHyperLink(S)
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        TxtQuery.Text = GlobalFunctions.EditQuery(TxtQuery.Text, "Modification Action Publipostage", True, False, Nothing, Nothing)
        SaveDr()
    End Sub
    Private Sub BtnTxtFilename_Click(sender As Object, e As EventArgs) Handles BtnTxtFilename.Click
        TxtFileName.Text = GlobalFunctions.EditQuery(TxtFileName.Text, "Modification Fichier de sortie Publipostage", True, False, Nothing, Nothing)
        SaveDr()
    End Sub
End Class
