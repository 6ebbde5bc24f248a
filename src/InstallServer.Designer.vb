<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class InstallServer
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
        Label1 = New Label()
        CbServer = New ComboBox()
        BtnRefresh = New Button()
        Label2 = New Label()
        TxtPwd1 = New TextBox()
        Label3 = New Label()
        TxtPwd2 = New TextBox()
        Label4 = New Label()
        TxtDataBaseName = New TextBox()
        BtnOk = New Button()
        BtnCancel = New Button()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.ForeColor = Color.White
        Label1.Location = New Point(13, 14)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(90, 20)
        Label1.TabIndex = 0
        Label1.Text = "Serveur SQL"
        ' 
        ' CbServer
        ' 
        CbServer.Location = New Point(214, 11)
        CbServer.Margin = New Padding(4, 5, 4, 5)
        CbServer.Name = "CbServer"
        CbServer.Size = New Size(300, 28)
        CbServer.TabIndex = 1
        ' 
        ' BtnRefresh
        ' 
        BtnRefresh.Enabled = False
        BtnRefresh.Image = My.Resources.Resources.icon_refresh
        BtnRefresh.Location = New Point(522, 9)
        BtnRefresh.Margin = New Padding(4, 5, 4, 5)
        BtnRefresh.Name = "BtnRefresh"
        BtnRefresh.Size = New Size(41, 32)
        BtnRefresh.TabIndex = 2
        BtnRefresh.UseVisualStyleBackColor = True
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.White
        Label2.Location = New Point(13, 57)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(115, 20)
        Label2.TabIndex = 3
        Label2.Text = "Mot de passe sa"
        ' 
        ' TxtPwd1
        ' 
        TxtPwd1.Location = New Point(214, 54)
        TxtPwd1.Margin = New Padding(4, 5, 4, 5)
        TxtPwd1.Name = "TxtPwd1"
        TxtPwd1.PasswordChar = "*"c
        TxtPwd1.Size = New Size(349, 26)
        TxtPwd1.TabIndex = 4
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.ForeColor = Color.White
        Label3.Location = New Point(13, 100)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(185, 20)
        Label3.TabIndex = 5
        Label3.Text = "Confirmation mot de passe"
        ' 
        ' TxtPwd2
        ' 
        TxtPwd2.Location = New Point(214, 97)
        TxtPwd2.Margin = New Padding(4, 5, 4, 5)
        TxtPwd2.Name = "TxtPwd2"
        TxtPwd2.PasswordChar = "*"c
        TxtPwd2.Size = New Size(349, 26)
        TxtPwd2.TabIndex = 6
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.ForeColor = Color.White
        Label4.Location = New Point(13, 143)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(120, 20)
        Label4.TabIndex = 7
        Label4.Text = "Base de données"
        ' 
        ' TxtDataBaseName
        ' 
        TxtDataBaseName.Location = New Point(214, 140)
        TxtDataBaseName.Margin = New Padding(4, 5, 4, 5)
        TxtDataBaseName.Name = "TxtDataBaseName"
        TxtDataBaseName.Text = "SQPX_"
        TxtDataBaseName.Size = New Size(349, 26)
        TxtDataBaseName.TabIndex = 8
        ' 
        ' BtnOk
        ' 
        BtnOk.Image = My.Resources.Resources.Ok
        BtnOk.ImageAlign = ContentAlignment.MiddleLeft
        BtnOk.Location = New Point(347, 183)
        BtnOk.Margin = New Padding(4, 5, 4, 5)
        BtnOk.Name = "BtnOk"
        BtnOk.Size = New Size(112, 48)
        BtnOk.TabIndex = 9
        BtnOk.Text = "Créer"
        BtnOk.TextAlign = ContentAlignment.MiddleRight
        BtnOk.UseVisualStyleBackColor = True
        ' 
        ' BtnCancel
        ' 
        BtnCancel.DialogResult = DialogResult.Cancel
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(467, 183)
        BtnCancel.Margin = New Padding(4, 5, 4, 5)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(96, 48)
        BtnCancel.TabIndex = 10
        BtnCancel.Text = "Annuler"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = True
        ' 
        ' InstallServer
        ' 
        AcceptButton = BtnOk
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(64), CByte(64), CByte(64))
        CancelButton = BtnCancel
        ClientSize = New Size(580, 245)
        Controls.Add(BtnCancel)
        Controls.Add(BtnOk)
        Controls.Add(TxtDataBaseName)
        Controls.Add(Label4)
        Controls.Add(TxtPwd2)
        Controls.Add(Label3)
        Controls.Add(TxtPwd1)
        Controls.Add(Label2)
        Controls.Add(BtnRefresh)
        Controls.Add(CbServer)
        Controls.Add(Label1)
        Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(4, 5, 4, 5)
        MaximizeBox = False
        MinimizeBox = False
        Name = "InstallServer"
        ShowInTaskbar = False
        Text = "Installation d'une base de données"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents CbServer As ComboBox
    Friend WithEvents BtnRefresh As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtPwd1 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TxtPwd2 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TxtDataBaseName As TextBox
    Friend WithEvents BtnOk As Button
    Friend WithEvents BtnCancel As Button
End Class
