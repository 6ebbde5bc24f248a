<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ChangePassWord
    Inherits Sequoia_PX_NET.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        TxtPwdConfirm = New TextBox()
        Label3 = New Label()
        TxtPwd = New TextBox()
        Label2 = New Label()
        BtnClose = New Button()
        BtnAdd = New Button()
        SuspendLayout()
        ' 
        ' TxtPwdConfirm
        ' 
        TxtPwdConfirm.Location = New Point(214, 68)
        TxtPwdConfirm.Margin = New Padding(4, 5, 4, 5)
        TxtPwdConfirm.Name = "TxtPwdConfirm"
        TxtPwdConfirm.PasswordChar = "*"c
        TxtPwdConfirm.Size = New Size(349, 26)
        TxtPwdConfirm.TabIndex = 14
        ' 
        ' Label3
        ' 
        Label3.Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label3.ForeColor = Color.White
        Label3.Location = New Point(13, 71)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(231, 43)
        Label3.TabIndex = 13
        Label3.Text = "Confirmation mot de passe"
        ' 
        ' TxtPwd
        ' 
        TxtPwd.Location = New Point(214, 11)
        TxtPwd.Margin = New Padding(4, 5, 4, 5)
        TxtPwd.Name = "TxtPwd"
        TxtPwd.PasswordChar = "*"c
        TxtPwd.Size = New Size(349, 26)
        TxtPwd.TabIndex = 12
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label2.ForeColor = Color.White
        Label2.Location = New Point(13, 11)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(93, 20)
        Label2.TabIndex = 11
        Label2.Text = "Mot de Passe"
        ' 
        ' BtnClose
        ' 
        BtnClose.Image = My.Resources.Resources.Cancel
        BtnClose.ImageAlign = ContentAlignment.MiddleLeft
        BtnClose.Location = New Point(467, 123)
        BtnClose.Margin = New Padding(4, 5, 4, 5)
        BtnClose.Name = "BtnClose"
        BtnClose.Size = New Size(96, 48)
        BtnClose.TabIndex = 16
        BtnClose.Text = "Fermer"
        BtnClose.TextAlign = ContentAlignment.MiddleRight
        BtnClose.UseVisualStyleBackColor = True
        ' 
        ' BtnAdd
        ' 
        BtnAdd.Enabled = False
        BtnAdd.Image = My.Resources.Resources.Ok
        BtnAdd.ImageAlign = ContentAlignment.MiddleLeft
        BtnAdd.Location = New Point(347, 123)
        BtnAdd.Margin = New Padding(4, 5, 4, 5)
        BtnAdd.Name = "BtnAdd"
        BtnAdd.Size = New Size(112, 48)
        BtnAdd.TabIndex = 15
        BtnAdd.Text = "Modifier"
        BtnAdd.TextAlign = ContentAlignment.MiddleRight
        BtnAdd.UseVisualStyleBackColor = True
        ' 
        ' ChangePassWord
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(64), CByte(64), CByte(64))
        ClientSize = New Size(580, 194)
        Controls.Add(BtnClose)
        Controls.Add(BtnAdd)
        Controls.Add(TxtPwdConfirm)
        Controls.Add(Label3)
        Controls.Add(TxtPwd)
        Controls.Add(Label2)
        Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(4, 5, 4, 5)
        MaximizeBox = False
        MinimizeBox = False
        Name = "ChangePassWord"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Changement du mot de passe utilisateur"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents BtnClose As Button
    Friend WithEvents BtnAdd As Button
    Friend WithEvents TxtPwdConfirm As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TxtPwd As TextBox
    Friend WithEvents Label2 As Label
End Class
