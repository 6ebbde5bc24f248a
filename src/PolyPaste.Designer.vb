<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyPaste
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(PolyPaste))
        CHUpdateInsert = New CheckBox()
        Pb = New ProgressBar()
        BtnExec = New Button()
        ChFirstLine = New CheckBox()
        ChkPhysicalName = New CheckBox()
        SC = New SplitContainer()
        Pg = New PolyGrid()
        RTB = New RichTextBox()
        BtnClose = New Button()
        ToolTip1 = New ToolTip(components)
        InfoUpdate = New Label()
        CType(SC, ComponentModel.ISupportInitialize).BeginInit()
        SC.Panel1.SuspendLayout()
        SC.Panel2.SuspendLayout()
        SC.SuspendLayout()
        SuspendLayout()
        ' 
        ' CHUpdateInsert
        ' 
        CHUpdateInsert.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        CHUpdateInsert.AutoSize = True
        CHUpdateInsert.Location = New Point(709, 590)
        CHUpdateInsert.Margin = New Padding(6)
        CHUpdateInsert.Name = "CHUpdateInsert"
        CHUpdateInsert.Size = New Size(148, 24)
        CHUpdateInsert.TabIndex = 5
        CHUpdateInsert.Text = "Mode mise a jour"
        ToolTip1.SetToolTip(CHUpdateInsert, resources.GetString("CHUpdateInsert.ToolTip"))
        CHUpdateInsert.UseVisualStyleBackColor = True
        ' 
        ' Pb
        ' 
        Pb.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Pb.Location = New Point(887, 590)
        Pb.Margin = New Padding(6)
        Pb.Name = "Pb"
        Pb.Size = New Size(227, 13)
        Pb.TabIndex = 6
        ' 
        ' BtnExec
        ' 
        BtnExec.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnExec.Image = My.Resources.Resources.Execute
        BtnExec.ImageAlign = ContentAlignment.MiddleLeft
        BtnExec.Location = New Point(887, 616)
        BtnExec.Margin = New Padding(6)
        BtnExec.Name = "BtnExec"
        BtnExec.Size = New Size(236, 47)
        BtnExec.TabIndex = 7
        BtnExec.Text = "Exécuter le travail"
        BtnExec.TextAlign = ContentAlignment.MiddleRight
        BtnExec.UseVisualStyleBackColor = True
        ' 
        ' ChFirstLine
        ' 
        ChFirstLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        ChFirstLine.AutoSize = True
        ChFirstLine.Checked = True
        ChFirstLine.CheckState = CheckState.Checked
        ChFirstLine.Location = New Point(15, 590)
        ChFirstLine.Margin = New Padding(6)
        ChFirstLine.Name = "ChFirstLine"
        ChFirstLine.Size = New Size(227, 24)
        ChFirstLine.TabIndex = 8
        ChFirstLine.Text = "1ère ligne = Titre de colonne"
        ChFirstLine.UseVisualStyleBackColor = True
        ' 
        ' ChkPhysicalName
        ' 
        ChkPhysicalName.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        ChkPhysicalName.AutoSize = True
        ChkPhysicalName.Location = New Point(317, 590)
        ChkPhysicalName.Margin = New Padding(6)
        ChkPhysicalName.Name = "ChkPhysicalName"
        ChkPhysicalName.Size = New Size(308, 24)
        ChkPhysicalName.TabIndex = 9
        ChkPhysicalName.Text = "Utiliser les noms physiques des champs"
        ChkPhysicalName.UseVisualStyleBackColor = True
        ' 
        ' SC
        ' 
        SC.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        SC.FixedPanel = FixedPanel.Panel2
        SC.Location = New Point(15, 12)
        SC.Margin = New Padding(6)
        SC.Name = "SC"
        ' 
        ' SC.Panel1
        ' 
        SC.Panel1.Controls.Add(Pg)
        ' 
        ' SC.Panel2
        ' 
        SC.Panel2.BackColor = Color.White
        SC.Panel2.Controls.Add(RTB)
        SC.Panel2Collapsed = True
        SC.Size = New Size(1108, 567)
        SC.SplitterDistance = 659
        SC.SplitterWidth = 8
        SC.TabIndex = 10
        ' 
        ' Pg
        ' 
        Pg.AllowDrop = True
        Pg.BackColor = SystemColors.Window
        Pg.BorderStyle = BorderStyle.FixedSingle
        Pg.CurrentCell = Nothing
        Pg.CurrentDr = Nothing
        Pg.Dock = DockStyle.Fill
        Pg.FixedHeightLine = -1F
        Pg.Flashing = Nothing
        Pg.GED = False
        Pg.HSVisible = False
        Pg.IsActionQuery = False
        Pg.IsComboBox = False
        Pg.IsGrid = False
        Pg.Location = New Point(0, 0)
        Pg.Margin = New Padding(4, 3, 4, 3)
        Pg.MaxHeightLine = -1F
        Pg.Name = "Pg"
        Pg.ParentPolyCombo = Nothing
        Pg.ParentPolyList = Nothing
        Pg.SelectedValue = Nothing
        Pg.SelectedValues = Nothing
        Pg.SimpleMenu = False
        Pg.Size = New Size(1108, 567)
        Pg.SQLString = Nothing
        Pg.TabIndex = 0
        Pg.VisibilityFieldName = False
        Pg.VSVisible = False
        Pg.Xml = Nothing
        ' 
        ' RTB
        ' 
        RTB.BackColor = Color.White
        RTB.Dock = DockStyle.Fill
        RTB.Location = New Point(0, 0)
        RTB.Margin = New Padding(6)
        RTB.Name = "RTB"
        RTB.Size = New Size(96, 100)
        RTB.TabIndex = 0
        RTB.Text = ""
        ' 
        ' BtnClose
        ' 
        BtnClose.BackColor = Color.Transparent
        BtnClose.FlatStyle = FlatStyle.Flat
        BtnClose.ForeColor = Color.Transparent
        BtnClose.Image = CType(resources.GetObject("BtnClose.Image"), Image)
        BtnClose.Location = New Point(1458, 709)
        BtnClose.Margin = New Padding(6)
        BtnClose.Name = "BtnClose"
        BtnClose.Size = New Size(24, 23)
        BtnClose.TabIndex = 11
        ToolTip1.SetToolTip(BtnClose, "Fermer le Rapport")
        BtnClose.UseVisualStyleBackColor = False
        BtnClose.Visible = False
        ' 
        ' InfoUpdate
        ' 
        InfoUpdate.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        InfoUpdate.AutoSize = True
        InfoUpdate.ForeColor = Color.Red
        InfoUpdate.Location = New Point(12, 620)
        InfoUpdate.Name = "InfoUpdate"
        InfoUpdate.Size = New Size(728, 40)
        InfoUpdate.TabIndex = 12
        InfoUpdate.Text = "Attention, en mode mise a jour, le nom de la colonne clé primaire doit être identique " & vbCrLf & "a celle de la table (EX : Pour la base ARTICLE, l'en-tête de colonne externe doit se nommer ARTICLE)"
        InfoUpdate.Visible = False
        ' 
        ' PolyPaste
        ' 
        AutoScaleDimensions = New SizeF(9F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1138, 669)
        Controls.Add(InfoUpdate)
        Controls.Add(BtnClose)
        Controls.Add(SC)
        Controls.Add(ChkPhysicalName)
        Controls.Add(ChFirstLine)
        Controls.Add(BtnExec)
        Controls.Add(Pb)
        Controls.Add(CHUpdateInsert)
        Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        IdSave = "PolyPaste"
        KeyPreview = True
        Margin = New Padding(6)
        MinimizeBox = False
        MinimumSize = New Size(1154, 708)
        Name = "PolyPaste"
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Préparation de la liaison des données"
        SC.Panel1.ResumeLayout(False)
        SC.Panel2.ResumeLayout(False)
        CType(SC, ComponentModel.ISupportInitialize).EndInit()
        SC.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents CHUpdateInsert As CheckBox
    Friend WithEvents Pb As ProgressBar
    Friend WithEvents BtnExec As Button
    Friend WithEvents ChFirstLine As CheckBox
    Friend WithEvents ChkPhysicalName As CheckBox
    Friend WithEvents SC As SplitContainer
    Friend WithEvents RTB As RichTextBox
    Friend WithEvents BtnClose As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents InfoUpdate As Label
End Class
