''' <summary>
''' A password prompt that enables its OK button only while both boxes hold the same non-empty text,
''' then closes with OK or Cancel for the caller of ShowDialog to read.
''' </summary>
Public Class ChangePassWord
    Inherits BaseForm

    Public Sub New()
        InitializeComponent()
        DontSavePosition = True
        StartPosition = FormStartPosition.CenterScreen
    End Sub
    
    Private Sub TxtPwd_TextChanged(sender As Object, e As EventArgs) Handles TxtPwd.TextChanged, TxtPwdConfirm.TextChanged
        ' Two empty boxes also match, so an empty password keeps the button disabled.
        BtnAdd.Enabled = (TxtPwd.Text <> "" AndAlso TxtPwd.Text = TxtPwdConfirm.Text)
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        ' OK is reachable only through the enabled button, so the two boxes matched when this
        ' result is set.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
    
End Class
