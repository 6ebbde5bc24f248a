<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AddConnection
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
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(AddConnection))
        Label1 = New Label()
        Label2 = New Label()
        Pg = New PolyGrid()
        Pg_Base = New PolyGrid()
        Lbl_Wait = New Label()
        Tps = New Timer(components)
        Label3 = New Label()
        Label4 = New Label()
        TxtUser = New TextBox()
        TxtPwd = New TextBox()
        Label5 = New Label()
        ChWinConnection = New CheckBox()
        Btn_Help = New Button()
        BtnCancel = New Button()
        BtnOk = New Button()
        Tp = New ToolTip(components)
        BtnAddServer = New Button()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.ForeColor = Color.White
        Label1.Location = New Point(5, 102)
        Label1.Margin = New Padding(5, 0, 5, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(107, 20)
        Label1.TabIndex = 0
        Label1.Text = "Nom du Serveur"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.White
        Label2.Location = New Point(5, 262)
        Label2.Margin = New Padding(5, 0, 5, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(110, 20)
        Label2.TabIndex = 3
        Label2.Text = "Base de donnée"
        ' 
        ' Pg
        ' 
        Pg.AllowDrop = True
        Pg.BackColor = SystemColors.Window
        Pg.BorderStyle = BorderStyle.FixedSingle
        Pg.CurrentCell = Nothing
        Pg.CurrentDr = Nothing
        Pg.FixedHeightLine = -1F
        Pg.Flashing = Nothing
        Pg.GED = False
        Pg.HSVisible = False
        Pg.IsActionQuery = False
        Pg.IsComboBox = True
        Pg.IsGrid = False
        Pg.Location = New Point(161, 261)
        Pg.Margin = New Padding(4, 3, 4, 3)
        Pg.MaxHeightLine = -1F
        Pg.Name = "Pg"
        Pg.ParentPolyCombo = Nothing
        Pg.ParentPolyList = Nothing
        Pg.SelectedValue = Nothing
        Pg.SelectedValues = Nothing
        Pg.SimpleMenu = False
        Pg.Size = New Size(372, 28)
        Pg.SQLString = Nothing
        Pg.TabIndex = 4
        Pg.VisibilityFieldName = False
        Pg.VSVisible = False
        ' 
        ' Pg_Base
        ' 
        Pg_Base.AllowDrop = True
        Pg_Base.BackColor = SystemColors.Window
        Pg_Base.BorderStyle = BorderStyle.FixedSingle
        Pg_Base.CurrentCell = Nothing
        Pg_Base.CurrentDr = Nothing
        Pg_Base.FixedHeightLine = -1F
        Pg_Base.Flashing = Nothing
        Pg_Base.GED = False
        Pg_Base.HSVisible = False
        Pg_Base.IsActionQuery = False
        Pg_Base.IsComboBox = True
        Pg_Base.IsGrid = False
        Pg_Base.Location = New Point(161, 95)
        Pg_Base.Margin = New Padding(4, 3, 4, 3)
        Pg_Base.MaxHeightLine = -1F
        Pg_Base.Name = "Pg_Base"
        Pg_Base.ParentPolyCombo = Nothing
        Pg_Base.ParentPolyList = Nothing
        Pg_Base.SelectedValue = Nothing
        Pg_Base.SelectedValues = Nothing
        Pg_Base.SimpleMenu = False
        Pg_Base.Size = New Size(343, 30)
        Pg_Base.SQLString = Nothing
        Pg_Base.TabIndex = 1
        Pg_Base.VisibilityFieldName = False
        Pg_Base.VSVisible = False
        ' 
        ' Lbl_Wait
        ' 
        Lbl_Wait.BackColor = Color.FromArgb(CByte(64), CByte(64), CByte(64))
        Lbl_Wait.Font = New Font("Arial", 12F)
        Lbl_Wait.ForeColor = Color.White
        Lbl_Wait.Location = New Point(6, 40)
        Lbl_Wait.Name = "Lbl_Wait"
        Lbl_Wait.Size = New Size(521, 44)
        Lbl_Wait.TabIndex = 52
        Lbl_Wait.Text = "Recherche de serveur SQL sur votre réseau." & vbCrLf & "Veuillez patientez svp..."
        ' 
        ' Tps
        ' 
        Tps.Interval = 500
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.ForeColor = Color.White
        Label3.Location = New Point(5, 184)
        Label3.Margin = New Padding(5, 0, 5, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(66, 20)
        Label3.TabIndex = 53
        Label3.Text = "Utilisateur"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.ForeColor = Color.White
        Label4.Location = New Point(5, 224)
        Label4.Margin = New Padding(5, 0, 5, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(93, 20)
        Label4.TabIndex = 54
        Label4.Text = "Mot de Passe"
        ' 
        ' TxtUser
        ' 
        TxtUser.Location = New Point(161, 181)
        TxtUser.Name = "TxtUser"
        TxtUser.Size = New Size(372, 26)
        TxtUser.TabIndex = 2
        ' 
        ' TxtPwd
        ' 
        TxtPwd.Location = New Point(161, 221)
        TxtPwd.Name = "TxtPwd"
        TxtPwd.PasswordChar = "*"c
        TxtPwd.Size = New Size(372, 26)
        TxtPwd.TabIndex = 3
        ' 
        ' Label5
        ' 
        Label5.BackColor = Color.Peru
        Label5.Dock = DockStyle.Top
        Label5.Font = New Font("Arial", 12F)
        Label5.ForeColor = Color.Black
        Label5.Location = New Point(0, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(550, 27)
        Label5.TabIndex = 55
        Label5.Text = "Création d'une nouvelle connection."
        Label5.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' ChWinConnection
        ' 
        ChWinConnection.AutoSize = True
        ChWinConnection.ForeColor = Color.White
        ChWinConnection.Location = New Point(161, 142)
        ChWinConnection.Name = "ChWinConnection"
        ChWinConnection.Size = New Size(166, 24)
        ChWinConnection.TabIndex = 10
        ChWinConnection.Text = "Connection Approuvée"
        ChWinConnection.UseVisualStyleBackColor = True
        ' 
        ' Btn_Help
        ' 
        Btn_Help.BackColor = SystemColors.ButtonFace
        Btn_Help.FlatAppearance.BorderColor = Color.White
        Btn_Help.FlatAppearance.BorderSize = 3
        Btn_Help.FlatStyle = FlatStyle.Popup
        Btn_Help.ForeColor = SystemColors.WindowText
        Btn_Help.Image = My.Resources.Resources.Assistance
        Btn_Help.ImageAlign = ContentAlignment.MiddleLeft
        Btn_Help.Location = New Point(13, 313)
        Btn_Help.Margin = New Padding(4)
        Btn_Help.Name = "Btn_Help"
        Btn_Help.Size = New Size(154, 38)
        Btn_Help.TabIndex = 7
        Btn_Help.Text = "Assistance"
        Btn_Help.TextAlign = ContentAlignment.MiddleRight
        Btn_Help.UseVisualStyleBackColor = False
        ' 
        ' BtnCancel
        ' 
        BtnCancel.BackColor = SystemColors.ButtonFace
        BtnCancel.DialogResult = DialogResult.Cancel
        BtnCancel.FlatAppearance.BorderColor = Color.White
        BtnCancel.FlatAppearance.BorderSize = 2
        BtnCancel.FlatStyle = FlatStyle.Popup
        BtnCancel.ForeColor = SystemColors.WindowText
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(416, 313)
        BtnCancel.Margin = New Padding(2, 3, 2, 3)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(113, 38)
        BtnCancel.TabIndex = 6
        BtnCancel.Text = "Annuler"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = False
        ' 
        ' BtnOk
        ' 
        BtnOk.BackColor = SystemColors.ButtonFace
        BtnOk.DialogResult = DialogResult.OK
        BtnOk.FlatAppearance.BorderColor = Color.White
        BtnOk.FlatAppearance.BorderSize = 2
        BtnOk.FlatStyle = FlatStyle.Popup
        BtnOk.ForeColor = SystemColors.WindowText
        BtnOk.Image = My.Resources.Resources.Ok
        BtnOk.ImageAlign = ContentAlignment.MiddleLeft
        BtnOk.Location = New Point(317, 313)
        BtnOk.Margin = New Padding(2, 3, 2, 3)
        BtnOk.Name = "BtnOk"
        BtnOk.Size = New Size(90, 38)
        BtnOk.TabIndex = 5
        BtnOk.Text = "Ok"
        BtnOk.TextAlign = ContentAlignment.MiddleRight
        BtnOk.UseVisualStyleBackColor = False
        ' 
        ' BtnAddServer
        ' 
        BtnAddServer.BackColor = SystemColors.Control
        BtnAddServer.FlatStyle = FlatStyle.Flat
        BtnAddServer.Image = CType(resources.GetObject("BtnAddServer.Image"), Image)
        BtnAddServer.Location = New Point(512, 95)
        BtnAddServer.Margin = New Padding(4)
        BtnAddServer.Name = "BtnAddServer"
        BtnAddServer.Size = New Size(21, 31)
        BtnAddServer.TabIndex = 50
        BtnAddServer.TabStop = False
        Tp.SetToolTip(BtnAddServer, "En cliquant sur ce bouton vous accédez à l'installation du serveur SQL ainsi qu'à la base de données.")
        BtnAddServer.UseVisualStyleBackColor = False
        ' 
        ' AddConnection
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(64), CByte(64), CByte(64))
        ClientSize = New Size(550, 371)
        Controls.Add(BtnAddServer)
        Controls.Add(Btn_Help)
        Controls.Add(ChWinConnection)
        Controls.Add(Label5)
        Controls.Add(TxtPwd)
        Controls.Add(TxtUser)
        Controls.Add(Label4)
        Controls.Add(Label3)
        Controls.Add(Lbl_Wait)
        Controls.Add(Pg_Base)
        Controls.Add(Pg)
        Controls.Add(BtnCancel)
        Controls.Add(BtnOk)
        Controls.Add(Label2)
        Controls.Add(Label1)
        Font = New Font("Arial Narrow", 12F)
        FormBorderStyle = FormBorderStyle.None
        IdSave = "AddConnection"
        Margin = New Padding(5, 6, 5, 6)
        Name = "AddConnection"
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents BtnOk As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents Pg_Base As PolyGrid
    Friend WithEvents Lbl_Wait As Label
    Friend WithEvents Tps As Timer
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents TxtUser As TextBox
    Friend WithEvents TxtPwd As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents ChWinConnection As CheckBox
    Friend WithEvents Btn_Help As Button
    Friend WithEvents Tp As ToolTip
    Friend WithEvents BtnAddServer As Button
End Class
