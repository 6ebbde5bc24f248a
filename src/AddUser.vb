''' <summary>
''' A dialog for entering a login name and a password typed twice, with two modes selected by the
''' SpeakerCorner property: adding a user, or creating a SpeakerCorner pseudo with a category. Every
''' edit to the three text boxes, the category list or the password-policy checkbox reruns
''' Txt_TextChanged, which enables BtnAdd only when the input passes validation. BtnEnabled holds
''' the shared checks, and the digit and letter-case rules are layered on top when the policy box is
''' checked. Setting SpeakerCorner changes which controls are visible and editable, so it should be
''' set before the form is shown. The two buttons only set DialogResult and close the form.
''' </summary>
Public Class AddUser : Inherits BaseForm

    Private _SpeakerCorner As Boolean
    Private Sub Txt_TextChanged(sender As Object, e As EventArgs) Handles TxtPwdConfirm.TextChanged, TxtUSer.TextChanged, TxtPwd.TextChanged
        ' Without the strong policy, outside forum mode only a non-empty name and matching passwords
        ' are required, so two empty password boxes pass. In forum mode BtnEnabled's rules apply;
        ' the digit and letter-case rules below apply only while the box is checked.
        If Not Ch_Strategie_pwd.Checked Then
            BtnAdd.Enabled = If(SpeakerCorner, BtnEnabled(), TxtPwd.Text = TxtPwdConfirm.Text And Not TxtUSer.Text = "")
        Else
            ' All three flags start False on each call; for example, "abcdefG1" sets all three and
            ' enables the button, while "abcdefgh" never sets nb.
            Dim nb, Maj, Min As Boolean
            If BtnEnabled() Then
                For Each c As Char In TxtPwd.Text
                    If Char.IsDigit(c) Then nb = True
                    If Char.IsLower(c) Then Min = True
                    If Char.IsUpper(c) Then Maj = True
                Next
                If nb And Maj And Min Then
                    BtnAdd.Enabled = True
                Else
                    BtnAdd.Enabled = False
                End If
            Else BtnAdd.Enabled = False
            End If
        End If
    End Sub
    Public Property SpeakerCorner As Boolean
        Get
            Return _SpeakerCorner
        End Get
        Set(Value As Boolean)
            _SpeakerCorner = Value
            Lbl_SQL.Visible = Not Value
            Ch_Strategie_pwd.Visible = Not Value
            CbCat.Visible = Value
            Label5.Visible = Value
            Lbl_Sc.Visible = Value
            ' The name box can only be typed in while in SpeakerCorner mode.
            TxtUSer.Enabled = Value
            Label4.Visible = Value
            If Value Then
                Label1.Text = "Votre Pseudo"
                Me.Text = "Création d'un Pseudo SpeakerCorner"
            Else
                Label1.Text = "Nom de Connexion"
                Me.Text = "Ajouter un utilisateur"
            End If
        End Set
    End Property

    Public Function BtnEnabled() As Boolean
        If TxtUSer.Text = "" Then Return False
        If TxtPwd.Text = "" Then Return False
        If TxtPwd.Text <> TxtPwdConfirm.Text Then Return False
        ' Len counts characters, so a seven-character password like "abc1234" fails and eight or
        ' more pass.
        If Len(TxtPwd.Text) < 8 Then Return False
        If SpeakerCorner Then
            ' SpeakerCorner names also reject commas, asterisks and single quotes, while the other
            ' mode rejects only semicolons.
            If TxtUSer.Text.Contains(";") Then Return False
            If TxtUSer.Text.Contains(",") Then Return False
            If TxtUSer.Text.Contains("*") Then Return False
            If TxtUSer.Text.Contains("'") Then Return False
        Else
            If TxtUSer.Text.Contains(";") Then Return False
        End If
        If SpeakerCorner Then
            ' In SpeakerCorner mode a blank category selection keeps the button disabled.
            If Not CbCat.SelectedItem = "" Then Return True
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub CbCat_SelectedValueChanged(sender As Object, e As EventArgs) Handles CbCat.SelectedValueChanged
        ' The category feeds BtnEnabled, so changing it must rerun validation; the handler ignores
        ' its arguments.
        Txt_TextChanged(Nothing, Nothing)
    End Sub

    Private Sub Ch_Strategie_pwd_CheckedChanged(sender As Object, e As EventArgs) Handles Ch_Strategie_pwd.CheckedChanged
        Txt_TextChanged(TxtPwd, Nothing)
    End Sub


    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        ' DialogResult is set before Close so that ShowDialog returns OK to its caller.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        DontSavePosition = True

        Me.StartPosition = FormStartPosition.CenterScreen

    End Sub
End Class
