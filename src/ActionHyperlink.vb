' Edits a hyperlink target kept as plain text in the row's PARAMETERS field, typed, built in a
' query editor or picked as a file. Every text change is written straight to the row once LoadData
' has cleared StopEvt. Button1 resolves the text against the current record and opens it.
Imports SQPZFunctions

Public Class ActionHyperlink
    Private _Dr As DataRow
    Private StopEvt As Boolean = True

    Public Sub LoadData(Dr As DataRow, P As PolyGrid)
        _Dr = Dr
        Dim A() As String = isNull(Dr("PARAMETERS"), "").ToString.Split("¥")
        ' Text containing ¥ is not shown, so the box stays empty.
        If A.Length = 1 Then
            Txt_Name.Text = A(0)
        End If
        StopEvt = False
    End Sub

    Private Sub Txt_TextChanged(sender As Object, e As EventArgs) Handles Txt_Name.TextChanged
        SaveDr()
    End Sub

    Private Sub SaveDr()
        If Not StopEvt Then
            Dim St As String = Txt_Name.Text
            _Dr("PARAMETERS") = St
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Txt_Name.Text = EditQuery(Txt_Name.Text, "Edition d'un lien hypertexte", True, False, Nothing, Nothing)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        FollowHyperLink(ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, Txt_Name.Text, True, True, Nothing, Nothing, False, True))
    End Sub

    Private Sub BtnModify_Click(sender As Object, e As EventArgs) Handles BtnModify.Click
        Dim Op As New OpenFileDialog
        If Op.ShowDialog = DialogResult.OK Then
            Txt_Name.Text = Op.FileName
        End If
        ' Disposed whether or not a file was chosen.
        Op.Dispose()
    End Sub
End Class
