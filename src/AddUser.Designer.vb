<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AddUser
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
    'Peut être modifié à l'aide du Concepteur Windows Form.  
    'Ne le modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddUser))
        Label1 = New Label()
        TxtUSer = New TextBox()
        TxtPwd = New TextBox()
        Label2 = New Label()
        TxtPwdConfirm = New TextBox()
        Label3 = New Label()
        BtnClose = New Button()
        BtnAdd = New Button()
        Lbl_SQL = New Label()
        Ch_Strategie_pwd = New CheckBox()
        Lbl_Sc = New Label()
        Label4 = New Label()
        Label5 = New Label()
        CbCat = New ComboBox()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.ForeColor = Color.White
        Label1.Location = New Point(20, 16)
        Label1.Margin = New Padding(5, 0, 5, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(123, 20)
        Label1.TabIndex = 0
        Label1.Text = "Nom de connexion"
        ' 
        ' TxtUSer
        ' 
        TxtUSer.Enabled = False
        TxtUSer.Location = New Point(238, 10)
        TxtUSer.Margin = New Padding(5, 6, 5, 6)
        TxtUSer.Name = "TxtUSer"
        TxtUSer.Size = New Size(611, 26)
        TxtUSer.TabIndex = 1
        ' 
        ' TxtPwd
        ' 
        TxtPwd.Location = New Point(238, 58)
        TxtPwd.Margin = New Padding(5, 6, 5, 6)
        TxtPwd.Name = "TxtPwd"
        TxtPwd.PasswordChar = "*"c
        TxtPwd.Size = New Size(611, 26)
        TxtPwd.TabIndex = 3
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.White
        Label2.Location = New Point(20, 64)
        Label2.Margin = New Padding(5, 0, 5, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(93, 20)
        Label2.TabIndex = 2
        Label2.Text = "Mot de Passe"
        ' 
        ' TxtPwdConfirm
        ' 
        TxtPwdConfirm.Location = New Point(238, 96)
        TxtPwdConfirm.Margin = New Padding(5, 6, 5, 6)
        TxtPwdConfirm.Name = "TxtPwdConfirm"
        TxtPwdConfirm.PasswordChar = "*"c
        TxtPwdConfirm.Size = New Size(611, 26)
        TxtPwdConfirm.TabIndex = 5
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.ForeColor = Color.White
        Label3.Location = New Point(20, 99)
        Label3.Margin = New Padding(5, 0, 5, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(169, 20)
        Label3.TabIndex = 4
        Label3.Text = "Confirmation mot de passe"
        ' 
        ' BtnClose
        ' 
        BtnClose.BackColor = Color.LightGray
        BtnClose.Image = My.Resources.Resources.Cancel
        BtnClose.ImageAlign = ContentAlignment.MiddleLeft
        BtnClose.Location = New Point(734, 348)
        BtnClose.Margin = New Padding(5, 6, 5, 6)
        BtnClose.Name = "BtnClose"
        BtnClose.Size = New Size(115, 57)
        BtnClose.TabIndex = 14
        BtnClose.Text = "Annuler"
        BtnClose.TextAlign = ContentAlignment.MiddleRight
        BtnClose.UseVisualStyleBackColor = False
        ' 
        ' BtnAdd
        ' 
        BtnAdd.BackColor = Color.LightGray
        BtnAdd.Enabled = False
        BtnAdd.Image = My.Resources.Resources.Ok
        BtnAdd.ImageAlign = ContentAlignment.MiddleLeft
        BtnAdd.Location = New Point(609, 348)
        BtnAdd.Margin = New Padding(5, 6, 5, 6)
        BtnAdd.Name = "BtnAdd"
        BtnAdd.Size = New Size(115, 57)
        BtnAdd.TabIndex = 12
        BtnAdd.Text = "Valider"
        BtnAdd.TextAlign = ContentAlignment.MiddleRight
        BtnAdd.UseVisualStyleBackColor = False
        ' 
        ' Lbl_SQL
        ' 
        Lbl_SQL.AutoSize = True
        Lbl_SQL.ForeColor = Color.White
        Lbl_SQL.Location = New Point(237, 203)
        Lbl_SQL.Margin = New Padding(5, 0, 5, 0)
        Lbl_SQL.Name = "Lbl_SQL"
        Lbl_SQL.Size = New Size(487, 120)
        Lbl_SQL.TabIndex = 9
        Lbl_SQL.Text = resources.GetString("Lbl_SQL.Text")
        ' 
        ' Ch_Strategie_pwd
        ' 
        Ch_Strategie_pwd.AutoSize = True
        Ch_Strategie_pwd.ForeColor = Color.White
        Ch_Strategie_pwd.Location = New Point(241, 175)
        Ch_Strategie_pwd.Margin = New Padding(3, 4, 3, 4)
        Ch_Strategie_pwd.Name = "Ch_Strategie_pwd"
        Ch_Strategie_pwd.Size = New Size(213, 24)
        Ch_Strategie_pwd.TabIndex = 10
        Ch_Strategie_pwd.Text = "Stratégie de sécurité renforcée"
        Ch_Strategie_pwd.UseVisualStyleBackColor = True
        ' 
        ' Lbl_Sc
        ' 
        Lbl_Sc.AutoSize = True
        Lbl_Sc.ForeColor = Color.White
        Lbl_Sc.Location = New Point(237, 223)
        Lbl_Sc.Margin = New Padding(5, 0, 5, 0)
        Lbl_Sc.Name = "Lbl_Sc"
        Lbl_Sc.Size = New Size(556, 100)
        Lbl_Sc.TabIndex = 11
        Lbl_Sc.Text = resources.GetString("Lbl_Sc.Text")
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.ForeColor = Color.Tomato
        Label4.Location = New Point(14, 345)
        Label4.Margin = New Padding(5, 0, 5, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(487, 60)
        Label4.TabIndex = 12
        Label4.Text = "Votre Pseudo ne doit pas comporter de ; , * '" & vbCrLf & "le mot de passe devra comporter au moins 8 caractères." & vbCrLf & "Il devra être composé de chiffres et de lettres, de minuscules et de majuscules."
        Label4.Visible = False
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.ForeColor = Color.White
        Label5.Location = New Point(20, 140)
        Label5.Margin = New Padding(5, 0, 5, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(128, 20)
        Label5.TabIndex = 13
        Label5.Text = "Catégorie Utilisateur"
        Label5.Visible = False
        ' 
        ' CbCat
        ' 
        CbCat.DropDownStyle = ComboBoxStyle.DropDownList
        CbCat.FormattingEnabled = True
        CbCat.ItemHeight = 20
        CbCat.Items.AddRange(New Object() {"Commercial", "Achat", "Logistique", "Atelier", "Direction", "Informatique"})
        CbCat.Location = New Point(238, 137)
        CbCat.Name = "CbCat"
        CbCat.Size = New Size(611, 28)
        CbCat.TabIndex = 7
        CbCat.Visible = False
        ' 
        ' AddUser
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(64), CByte(64), CByte(64))
        ClientSize = New Size(867, 423)
        Controls.Add(CbCat)
        Controls.Add(Label5)
        Controls.Add(Label4)
        Controls.Add(Lbl_Sc)
        Controls.Add(Ch_Strategie_pwd)
        Controls.Add(Lbl_SQL)
        Controls.Add(BtnClose)
        Controls.Add(BtnAdd)
        Controls.Add(TxtPwdConfirm)
        Controls.Add(Label3)
        Controls.Add(TxtPwd)
        Controls.Add(Label2)
        Controls.Add(TxtUSer)
        Controls.Add(Label1)
        Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(5, 6, 5, 6)
        MaximizeBox = False
        MinimizeBox = False
        Name = "AddUser"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Ajouter un utilisateur"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents TxtUSer As TextBox
    Friend WithEvents TxtPwd As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtPwdConfirm As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents BtnClose As Button
    Friend WithEvents BtnAdd As Button
    Friend WithEvents Lbl_SQL As Label
    Friend WithEvents Ch_Strategie_pwd As CheckBox
    Friend WithEvents Lbl_Sc As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents CbCat As ComboBox
End Class
