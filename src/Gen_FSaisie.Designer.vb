<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Gen_FSaisie
    Inherits BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Label1 = New Label()
        LlPeriod = New LinkLabel()
        Label2 = New Label()
        TxtStart = New TextBox()
        Label3 = New Label()
        TxtEnd = New TextBox()
        Label4 = New Label()
        Label5 = New Label()
        Label6 = New Label()
        TxtComm = New TextBox()
        ChLundi = New CheckBox()
        ChMardi = New CheckBox()
        ChMercredi = New CheckBox()
        ChJeudi = New CheckBox()
        ChVendredi = New CheckBox()
        ChSamedi = New CheckBox()
        ChDimanche = New CheckBox()
        BtnCancel = New Button()
        BtnOk = New Button()
        LblCD = New Label()
        LblAffect = New Label()
        PgAffec = New PolyGrid()
        Btn_Delete = New Button()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(18, 14)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(67, 20)
        Label1.TabIndex = 0
        Label1.Text = "Période "
        ' 
        ' LlPeriod
        ' 
        LlPeriod.AutoSize = True
        LlPeriod.Location = New Point(192, 14)
        LlPeriod.Name = "LlPeriod"
        LlPeriod.Size = New Size(364, 20)
        LlPeriod.TabIndex = 1
        LlPeriod.TabStop = True
        LlPeriod.Text = "du lundi 01 janvier 2016 au mercredi 3 janvier 2016"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(18, 57)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(120, 20)
        Label2.TabIndex = 2
        Label2.Text = "Heure de début"
        ' 
        ' TxtStart
        ' 
        TxtStart.Location = New Point(197, 54)
        TxtStart.Name = "TxtStart"
        TxtStart.Size = New Size(100, 26)
        TxtStart.TabIndex = 3
        TxtStart.Text = "00:00"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(304, 57)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(101, 20)
        Label3.TabIndex = 4
        Label3.Text = "Heure de Fin"
        ' 
        ' TxtEnd
        ' 
        TxtEnd.Location = New Point(435, 54)
        TxtEnd.Name = "TxtEnd"
        TxtEnd.Size = New Size(100, 26)
        TxtEnd.TabIndex = 4
        TxtEnd.Text = "00:00"
        ' 
        ' Label4
        ' 
        Label4.Location = New Point(18, 106)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(146, 108)
        Label4.TabIndex = 7
        Label4.Text = "Uniquement pour les jours sélectionnés"
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(18, 257)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(43, 20)
        Label5.TabIndex = 8
        Label5.Text = "Type"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(17, 295)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(104, 20)
        Label6.TabIndex = 10
        Label6.Text = "Commentaire"
        ' 
        ' TxtComm
        ' 
        TxtComm.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TxtComm.Location = New Point(196, 293)
        TxtComm.Name = "TxtComm"
        TxtComm.Size = New Size(485, 26)
        TxtComm.TabIndex = 6
        ' 
        ' ChLundi
        ' 
        ChLundi.AutoSize = True
        ChLundi.Checked = True
        ChLundi.CheckState = CheckState.Checked
        ChLundi.Location = New Point(197, 106)
        ChLundi.Name = "ChLundi"
        ChLundi.Size = New Size(67, 24)
        ChLundi.TabIndex = 12
        ChLundi.TabStop = False
        ChLundi.Text = "Lundi"
        ChLundi.UseVisualStyleBackColor = True
        ' 
        ' ChMardi
        ' 
        ChMardi.AutoSize = True
        ChMardi.Checked = True
        ChMardi.CheckState = CheckState.Checked
        ChMardi.Location = New Point(197, 141)
        ChMardi.Name = "ChMardi"
        ChMardi.Size = New Size(67, 24)
        ChMardi.TabIndex = 13
        ChMardi.TabStop = False
        ChMardi.Text = "Mardi"
        ChMardi.UseVisualStyleBackColor = True
        ' 
        ' ChMercredi
        ' 
        ChMercredi.AutoSize = True
        ChMercredi.Checked = True
        ChMercredi.CheckState = CheckState.Checked
        ChMercredi.Location = New Point(197, 176)
        ChMercredi.Name = "ChMercredi"
        ChMercredi.Size = New Size(89, 24)
        ChMercredi.TabIndex = 14
        ChMercredi.TabStop = False
        ChMercredi.Text = "Mercredi"
        ChMercredi.UseVisualStyleBackColor = True
        ' 
        ' ChJeudi
        ' 
        ChJeudi.AutoSize = True
        ChJeudi.Checked = True
        ChJeudi.CheckState = CheckState.Checked
        ChJeudi.Location = New Point(197, 211)
        ChJeudi.Name = "ChJeudi"
        ChJeudi.Size = New Size(66, 24)
        ChJeudi.TabIndex = 15
        ChJeudi.TabStop = False
        ChJeudi.Text = "Jeudi"
        ChJeudi.UseVisualStyleBackColor = True
        ' 
        ' ChVendredi
        ' 
        ChVendredi.AutoSize = True
        ChVendredi.Checked = True
        ChVendredi.CheckState = CheckState.Checked
        ChVendredi.Location = New Point(315, 106)
        ChVendredi.Name = "ChVendredi"
        ChVendredi.Size = New Size(92, 24)
        ChVendredi.TabIndex = 16
        ChVendredi.TabStop = False
        ChVendredi.Text = "Vendredi"
        ChVendredi.UseVisualStyleBackColor = True
        ' 
        ' ChSamedi
        ' 
        ChSamedi.AutoSize = True
        ChSamedi.Location = New Point(315, 141)
        ChSamedi.Name = "ChSamedi"
        ChSamedi.Size = New Size(82, 24)
        ChSamedi.TabIndex = 17
        ChSamedi.TabStop = False
        ChSamedi.Text = "Samedi"
        ChSamedi.UseVisualStyleBackColor = True
        ' 
        ' ChDimanche
        ' 
        ChDimanche.AutoSize = True
        ChDimanche.Location = New Point(315, 176)
        ChDimanche.Name = "ChDimanche"
        ChDimanche.Size = New Size(100, 24)
        ChDimanche.TabIndex = 18
        ChDimanche.TabStop = False
        ChDimanche.Text = "Dimanche"
        ChDimanche.UseVisualStyleBackColor = True
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnCancel.BackColor = SystemColors.ButtonFace
        BtnCancel.FlatAppearance.BorderColor = Color.White
        BtnCancel.FlatAppearance.BorderSize = 2
        BtnCancel.FlatStyle = FlatStyle.Flat
        BtnCancel.ForeColor = SystemColors.WindowText
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(549, 445)
        BtnCancel.Margin = New Padding(2, 3, 2, 3)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(136, 42)
        BtnCancel.TabIndex = 52
        BtnCancel.Text = "Fermer"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = False
        ' 
        ' BtnOk
        ' 
        BtnOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnOk.BackColor = SystemColors.ButtonFace
        BtnOk.Enabled = False
        BtnOk.FlatAppearance.BorderColor = Color.White
        BtnOk.FlatAppearance.BorderSize = 2
        BtnOk.FlatStyle = FlatStyle.Flat
        BtnOk.ForeColor = SystemColors.WindowText
        BtnOk.Image = My.Resources.Resources.Ok
        BtnOk.ImageAlign = ContentAlignment.MiddleLeft
        BtnOk.Location = New Point(403, 445)
        BtnOk.Margin = New Padding(2, 3, 2, 3)
        BtnOk.Name = "BtnOk"
        BtnOk.Size = New Size(142, 42)
        BtnOk.TabIndex = 8
        BtnOk.Text = "Générer"
        BtnOk.TextAlign = ContentAlignment.MiddleRight
        BtnOk.UseVisualStyleBackColor = False
        ' 
        ' LblCD
        ' 
        LblCD.AutoSize = True
        LblCD.Location = New Point(382, 262)
        LblCD.Margin = New Padding(4, 0, 4, 0)
        LblCD.Name = "LblCD"
        LblCD.Size = New Size(21, 20)
        LblCD.TabIndex = 53
        LblCD.Text = "..."
        ' 
        ' LblAffect
        ' 
        LblAffect.Font = New Font("Microsoft Sans Serif", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblAffect.ForeColor = SystemColors.MenuHighlight
        LblAffect.Location = New Point(21, 338)
        LblAffect.Margin = New Padding(4, 0, 4, 0)
        LblAffect.Name = "LblAffect"
        LblAffect.Size = New Size(660, 41)
        LblAffect.TabIndex = 55
        LblAffect.Text = "Codes Affectés"
        ' 
        ' PgAffec
        ' 
        PgAffec.AllowDrop = True
        PgAffec.BackColor = SystemColors.Window
        PgAffec.BorderStyle = BorderStyle.FixedSingle
        PgAffec.CurrentCell = Nothing
        PgAffec.CurrentDr = Nothing
        PgAffec.FixedHeightLine = -1F
        PgAffec.Flashing = Nothing
        PgAffec.GED = False
        PgAffec.HSVisible = False
        PgAffec.IsActionQuery = False
        PgAffec.IsComboBox = True
        PgAffec.IsGrid = False
        PgAffec.Location = New Point(197, 257)
        PgAffec.Margin = New Padding(4, 3, 4, 3)
        PgAffec.MaxHeightLine = -1F
        PgAffec.Name = "PgAffec"
        PgAffec.ParentPolyCombo = Nothing
        PgAffec.ParentPolyList = Nothing
        PgAffec.SelectedValue = Nothing
        PgAffec.SelectedValues = Nothing
        PgAffec.SimpleMenu = False
        PgAffec.Size = New Size(177, 25)
        PgAffec.SQLString = Nothing
        PgAffec.TabIndex = 5
        PgAffec.VisibilityFieldName = False
        PgAffec.VSVisible = False
        ' 
        ' Btn_Delete
        ' 
        Btn_Delete.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Btn_Delete.BackColor = SystemColors.ButtonFace
        Btn_Delete.Enabled = False
        Btn_Delete.FlatAppearance.BorderColor = Color.White
        Btn_Delete.FlatAppearance.BorderSize = 2
        Btn_Delete.FlatStyle = FlatStyle.Flat
        Btn_Delete.Font = New Font("Microsoft Sans Serif", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Btn_Delete.ForeColor = SystemColors.WindowText
        Btn_Delete.Image = My.Resources.Resources.DelRecord
        Btn_Delete.ImageAlign = ContentAlignment.MiddleLeft
        Btn_Delete.Location = New Point(23, 445)
        Btn_Delete.Margin = New Padding(2, 3, 2, 3)
        Btn_Delete.Name = "Btn_Delete"
        Btn_Delete.Size = New Size(165, 42)
        Btn_Delete.TabIndex = 56
        Btn_Delete.Text = "Annuler Saisie"
        Btn_Delete.TextAlign = ContentAlignment.MiddleRight
        Btn_Delete.UseVisualStyleBackColor = False
        ' 
        ' Gen_FSaisie
        ' 
        AutoScaleDimensions = New SizeF(9F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(694, 497)
        Controls.Add(Btn_Delete)
        Controls.Add(LblAffect)
        Controls.Add(LblCD)
        Controls.Add(BtnCancel)
        Controls.Add(BtnOk)
        Controls.Add(ChDimanche)
        Controls.Add(ChSamedi)
        Controls.Add(ChVendredi)
        Controls.Add(ChJeudi)
        Controls.Add(ChMercredi)
        Controls.Add(ChMardi)
        Controls.Add(ChLundi)
        Controls.Add(TxtComm)
        Controls.Add(Label6)
        Controls.Add(PgAffec)
        Controls.Add(Label5)
        Controls.Add(Label4)
        Controls.Add(TxtEnd)
        Controls.Add(Label3)
        Controls.Add(TxtStart)
        Controls.Add(Label2)
        Controls.Add(LlPeriod)
        Controls.Add(Label1)
        Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        IdSave = "Gen_FSaisie"
        Margin = New Padding(4, 5, 4, 5)
        MaximizeBox = False
        MinimizeBox = False
        MinimumSize = New Size(710, 536)
        Name = "Gen_FSaisie"
        StartPosition = FormStartPosition.Manual
        Text = "Générateur de saisie"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents LlPeriod As LinkLabel
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtStart As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TxtEnd As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents PgAffec As PolyGrid
    Friend WithEvents Label6 As Label
    Friend WithEvents TxtComm As TextBox
    Friend WithEvents ChLundi As CheckBox
    Friend WithEvents ChMardi As CheckBox
    Friend WithEvents ChMercredi As CheckBox
    Friend WithEvents ChJeudi As CheckBox
    Friend WithEvents ChVendredi As CheckBox
    Friend WithEvents ChSamedi As CheckBox
    Friend WithEvents ChDimanche As CheckBox
    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnOk As Button
    Friend WithEvents LblCD As Label
    Friend WithEvents LblAffect As Label
    Friend WithEvents Btn_Delete As Button
End Class
