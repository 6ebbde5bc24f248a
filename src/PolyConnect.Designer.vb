<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyConnect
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
        Label5 = New Label()
        Label1 = New Label()
        LstConnections = New ListBox()
        Label2 = New Label()
        TxtUser = New TextBox()
        Label3 = New Label()
        TxtPwd = New TextBox()
        BtnAdd = New Button()
        BtnDisconnect = New Button()
        BtnOk = New Button()
        BtnCancel = New Button()
        SuspendLayout()
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Font = New Font("Arial Narrow", 16F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label5.ForeColor = Color.White
        Label5.Location = New Point(13, 11)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(230, 20)
        Label5.TabIndex = 0
        Label5.Text = "Connexion à Séquoia PX.NET"
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.ForeColor = Color.White
        Label1.Location = New Point(13, 52)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(85, 20)
        Label1.TabIndex = 1
        Label1.Text = "Connexions"
        ' 
        ' LstConnections
        ' 
        LstConnections.FormattingEnabled = True
        LstConnections.ItemHeight = 20
        LstConnections.Location = New Point(17, 77)
        LstConnections.Margin = New Padding(4, 5, 4, 5)
        LstConnections.Name = "LstConnections"
        LstConnections.Size = New Size(546, 144)
        LstConnections.TabIndex = 2
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.White
        Label2.Location = New Point(13, 237)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(75, 20)
        Label2.TabIndex = 3
        Label2.Text = "Utilisateur"
        ' 
        ' TxtUser
        ' 
        TxtUser.Location = New Point(214, 234)
        TxtUser.Margin = New Padding(4, 5, 4, 5)
        TxtUser.Name = "TxtUser"
        TxtUser.Size = New Size(349, 26)
        TxtUser.TabIndex = 4
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.ForeColor = Color.White
        Label3.Location = New Point(13, 280)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(93, 20)
        Label3.TabIndex = 5
        Label3.Text = "Mot de Passe"
        ' 
        ' TxtPwd
        ' 
        TxtPwd.Location = New Point(214, 277)
        TxtPwd.Margin = New Padding(4, 5, 4, 5)
        TxtPwd.Name = "TxtPwd"
        TxtPwd.PasswordChar = "*"c
        TxtPwd.Size = New Size(349, 26)
        TxtPwd.TabIndex = 6
        ' 
        ' BtnAdd
        ' 
        BtnAdd.Image = My.Resources.Resources.NewRecord
        BtnAdd.ImageAlign = ContentAlignment.MiddleLeft
        BtnAdd.Location = New Point(17, 325)
        BtnAdd.Margin = New Padding(4, 5, 4, 5)
        BtnAdd.Name = "BtnAdd"
        BtnAdd.Size = New Size(170, 48)
        BtnAdd.TabIndex = 7
        BtnAdd.Text = "Nouvelle connexion"
        BtnAdd.TextAlign = ContentAlignment.MiddleRight
        BtnAdd.UseVisualStyleBackColor = True
        ' 
        ' BtnDisconnect
        ' 
        BtnDisconnect.Location = New Point(195, 325)
        BtnDisconnect.Margin = New Padding(4, 5, 4, 5)
        BtnDisconnect.Name = "BtnDisconnect"
        BtnDisconnect.Size = New Size(144, 48)
        BtnDisconnect.TabIndex = 8
        BtnDisconnect.Text = "Mode déconnecté"
        BtnDisconnect.UseVisualStyleBackColor = True
        ' 
        ' BtnOk
        ' 
        BtnOk.Image = My.Resources.Resources.Ok
        BtnOk.ImageAlign = ContentAlignment.MiddleLeft
        BtnOk.Location = New Point(363, 325)
        BtnOk.Margin = New Padding(4, 5, 4, 5)
        BtnOk.Name = "BtnOk"
        BtnOk.Size = New Size(96, 48)
        BtnOk.TabIndex = 9
        BtnOk.Text = "Ok"
        BtnOk.TextAlign = ContentAlignment.MiddleRight
        BtnOk.UseVisualStyleBackColor = True
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(467, 325)
        BtnCancel.Margin = New Padding(4, 5, 4, 5)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(96, 48)
        BtnCancel.TabIndex = 10
        BtnCancel.Text = "Annuler"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = True
        ' 
        ' PolyConnect
        ' 
        AcceptButton = BtnOk
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(64), CByte(64), CByte(64))
        CancelButton = BtnCancel
        ClientSize = New Size(580, 390)
        Controls.Add(BtnCancel)
        Controls.Add(BtnOk)
        Controls.Add(BtnDisconnect)
        Controls.Add(BtnAdd)
        Controls.Add(TxtPwd)
        Controls.Add(Label3)
        Controls.Add(TxtUser)
        Controls.Add(Label2)
        Controls.Add(LstConnections)
        Controls.Add(Label1)
        Controls.Add(Label5)
        Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(4, 5, 4, 5)
        MaximizeBox = False
        MinimizeBox = False
        Name = "PolyConnect"
        Text = "Séquoia PX.NET"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label5 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents LstConnections As ListBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtUser As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TxtPwd As TextBox
    Friend WithEvents BtnAdd As Button
    Friend WithEvents BtnDisconnect As Button
    Friend WithEvents BtnOk As Button
    Friend WithEvents BtnCancel As Button
End Class
