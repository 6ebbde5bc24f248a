<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Pwd_Form
    Inherits BaseForm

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
        Mt = New TextBox()
        Label1 = New Label()
        BtnCancel = New Button()
        BtnOk = New Button()
        SuspendLayout()
        ' 
        ' Mt
        ' 
        Mt.Location = New Point(214, 11)
        Mt.Margin = New Padding(4, 5, 4, 5)
        Mt.Name = "Mt"
        Mt.PasswordChar = "*"c
        Mt.Size = New Size(349, 26)
        Mt.TabIndex = 0
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label1.ForeColor = Color.White
        Label1.Location = New Point(13, 14)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(190, 20)
        Label1.TabIndex = 3
        Label1.Text = "Mot de passe administrateur"
        ' 
        ' BtnCancel
        ' 
        BtnCancel.DialogResult = DialogResult.Cancel
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(467, 57)
        BtnCancel.Margin = New Padding(4, 5, 4, 5)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(96, 48)
        BtnCancel.TabIndex = 2
        BtnCancel.Text = "Annuler"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = True
        ' 
        ' BtnOk
        ' 
        BtnOk.Image = My.Resources.Resources.Ok
        BtnOk.ImageAlign = ContentAlignment.MiddleLeft
        BtnOk.Location = New Point(363, 57)
        BtnOk.Margin = New Padding(4, 5, 4, 5)
        BtnOk.Name = "BtnOk"
        BtnOk.Size = New Size(96, 48)
        BtnOk.TabIndex = 1
        BtnOk.Text = "Ok"
        BtnOk.TextAlign = ContentAlignment.MiddleRight
        BtnOk.UseVisualStyleBackColor = True
        ' 
        ' Pwd_Form
        ' 
        AcceptButton = BtnOk
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(64), CByte(64), CByte(64))
        CancelButton = BtnCancel
        ClientSize = New Size(580, 120)
        Controls.Add(BtnCancel)
        Controls.Add(BtnOk)
        Controls.Add(Mt)
        Controls.Add(Label1)
        Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(4, 5, 4, 5)
        MaximizeBox = False
        MinimizeBox = False
        Name = "Pwd_Form"
        ShowInTaskbar = False
        Text = "Mode Administrateur"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnOk As Button
    Friend WithEvents Mt As TextBox
    Friend WithEvents Label1 As Label
End Class
