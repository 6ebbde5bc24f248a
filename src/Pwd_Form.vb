''' <summary>
''' Asks the administrator (sa) password before switching to administrator mode; Mt holds it after OK.
''' </summary>
Public Class Pwd_Form
    Inherits BaseForm

    Public Sub New()
        InitializeComponent()
        DontSavePosition = True
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

End Class
