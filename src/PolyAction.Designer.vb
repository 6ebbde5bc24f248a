<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyAction
    Inherits Sequoia_PX_NET.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolyAction))
        Tp = New ToolTip(components)
        Label1 = New Label()
        BtnVisibility = New Button()
        Btn_Icon = New Button()
        BtnProg = New Button()
        BtnAuto = New Button()
        DataGridViewCheckBoxColumn1 = New DataGridViewCheckBoxColumn()
        Tps = New Timer(components)
        DataGridViewTextBoxColumn1 = New DataGridViewTextBoxColumn()
        Pnl = New Panel()
        Sp = New SplitContainer()
        Pg_ActionList = New PolyGrid()
        Pg = New PolyGrid()
        BtnCancel = New Button()
        BtnApply = New Button()
        CType(Sp, ComponentModel.ISupportInitialize).BeginInit()
        Sp.Panel1.SuspendLayout()
        Sp.Panel2.SuspendLayout()
        Sp.SuspendLayout()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Dock = DockStyle.Top
        Label1.Location = New Point(0, 308)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(194, 20)
        Label1.TabIndex = 114
        Label1.Text = "Liste des actions du menu"
        Tp.SetToolTip(Label1, resources.GetString("Label1.ToolTip"))
        ' 
        ' BtnVisibility
        ' 
        BtnVisibility.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        BtnVisibility.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Regular, GraphicsUnit.Point)
        BtnVisibility.Image = My.Resources.Resources.CreateHidden32
        BtnVisibility.ImageAlign = ContentAlignment.MiddleLeft
        BtnVisibility.Location = New Point(171, 547)
        BtnVisibility.Margin = New Padding(4, 5, 4, 5)
        BtnVisibility.Name = "BtnVisibility"
        BtnVisibility.Size = New Size(164, 41)
        BtnVisibility.TabIndex = 118
        BtnVisibility.Text = "Visibilité de l'action"
        BtnVisibility.TextAlign = ContentAlignment.MiddleRight
        Tp.SetToolTip(BtnVisibility, "Vous permet de définir les personnes ou groupes n'ayant pas de visibilité sur cette action.")
        BtnVisibility.UseVisualStyleBackColor = True
        ' 
        ' Btn_Icon
        ' 
        Btn_Icon.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Btn_Icon.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Regular, GraphicsUnit.Point)
        Btn_Icon.Image = CType(resources.GetObject("Btn_Icon.Image"), Image)
        Btn_Icon.ImageAlign = ContentAlignment.MiddleLeft
        Btn_Icon.Location = New Point(12, 547)
        Btn_Icon.Margin = New Padding(4, 5, 4, 5)
        Btn_Icon.Name = "Btn_Icon"
        Btn_Icon.Size = New Size(151, 41)
        Btn_Icon.TabIndex = 117
        Btn_Icon.Text = "Icône Séquoia"
        Btn_Icon.TextAlign = ContentAlignment.MiddleRight
        Tp.SetToolTip(Btn_Icon, "Vous permet d'appliquer une icône de Séquoia dans votre bouton.")
        Btn_Icon.UseVisualStyleBackColor = True
        ' 
        ' BtnProg
        ' 
        BtnProg.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnProg.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Regular, GraphicsUnit.Point)
        BtnProg.Image = CType(resources.GetObject("BtnProg.Image"), Image)
        BtnProg.ImageAlign = ContentAlignment.MiddleLeft
        BtnProg.Location = New Point(564, 547)
        BtnProg.Margin = New Padding(4, 5, 4, 5)
        BtnProg.Name = "BtnProg"
        BtnProg.Size = New Size(139, 41)
        BtnProg.TabIndex = 100
        BtnProg.Text = "Programmer"
        BtnProg.TextAlign = ContentAlignment.MiddleRight
        Tp.SetToolTip(BtnProg, "En cliquant sur ce button" & vbCrLf & "vous aurez la possibilité de programmer " & vbCrLf & "votre action. Afin qu'elle se déclenche" & vbCrLf & "automatiquement à une certaine heure, " & vbCrLf & "et selon une certaine fréquence.")
        BtnProg.UseVisualStyleBackColor = True
        ' 
        ' BtnAuto
        ' 
        BtnAuto.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        BtnAuto.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Regular, GraphicsUnit.Point)
        BtnAuto.Image = My.Resources.Resources.Attention
        BtnAuto.ImageAlign = ContentAlignment.MiddleLeft
        BtnAuto.Location = New Point(343, 547)
        BtnAuto.Margin = New Padding(4, 5, 4, 5)
        BtnAuto.Name = "BtnAuto"
        BtnAuto.Size = New Size(141, 41)
        BtnAuto.TabIndex = 119
        BtnAuto.Text = "Démarrage Auto"
        BtnAuto.TextAlign = ContentAlignment.MiddleRight
        Tp.SetToolTip(BtnAuto, "Vous pouvez définir une exécution automatique de l'action à l'ouverture de Séquoia, " & vbCrLf & "pour un utilisateur ou un groupe d'utilisateurs.")
        BtnAuto.UseVisualStyleBackColor = True
        ' 
        ' DataGridViewCheckBoxColumn1
        ' 
        DataGridViewCheckBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCheckBoxColumn1.FillWeight = 50F
        DataGridViewCheckBoxColumn1.HeaderText = "Confirmer"
        DataGridViewCheckBoxColumn1.MinimumWidth = 12
        DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        ' 
        ' DataGridViewTextBoxColumn1
        ' 
        DataGridViewTextBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DataGridViewTextBoxColumn1.FillWeight = 50F
        DataGridViewTextBoxColumn1.HeaderText = "N° Ordre"
        DataGridViewTextBoxColumn1.MinimumWidth = 12
        DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        ' 
        ' Pnl
        ' 
        Pnl.Dock = DockStyle.Fill
        Pnl.Location = New Point(0, 0)
        Pnl.Name = "Pnl"
        Pnl.Size = New Size(499, 527)
        Pnl.TabIndex = 115
        ' 
        ' Sp
        ' 
        Sp.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Sp.Location = New Point(12, 12)
        Sp.Name = "Sp"
        ' 
        ' Sp.Panel1
        ' 
        Sp.Panel1.Controls.Add(Pg_ActionList)
        Sp.Panel1.Controls.Add(Label1)
        Sp.Panel1.Controls.Add(Pg)
        ' 
        ' Sp.Panel2
        ' 
        Sp.Panel2.Controls.Add(Pnl)
        Sp.Size = New Size(973, 527)
        Sp.SplitterDistance = 470
        Sp.TabIndex = 116
        ' 
        ' Pg_ActionList
        ' 
        Pg_ActionList.AllowDrop = True
        Pg_ActionList.BackColor = SystemColors.Window
        Pg_ActionList.BorderStyle = BorderStyle.FixedSingle
        Pg_ActionList.CurrentCell = Nothing
        Pg_ActionList.CurrentDr = Nothing
        Pg_ActionList.Dock = DockStyle.Fill
        Pg_ActionList.FixedHeightLine = -1F
        Pg_ActionList.Flashing = Nothing
        Pg_ActionList.GED = False
        Pg_ActionList.HSVisible = False
        Pg_ActionList.IsActionQuery = False
        Pg_ActionList.IsComboBox = False
        Pg_ActionList.IsGrid = False
        Pg_ActionList.Location = New Point(0, 328)
        Pg_ActionList.Margin = New Padding(6, 5, 6, 5)
        Pg_ActionList.MaxHeightLine = -1F
        Pg_ActionList.Name = "Pg_ActionList"
        Pg_ActionList.ParentPolyCombo = Nothing
        Pg_ActionList.ParentPolyList = Nothing
        Pg_ActionList.SelectedValue = Nothing
        Pg_ActionList.SelectedValues = Nothing
        Pg_ActionList.SimpleMenu = False
        Pg_ActionList.Size = New Size(470, 199)
        Pg_ActionList.SQLString = Nothing
        Pg_ActionList.TabIndex = 115
        Pg_ActionList.VisibilityFieldName = False
        Pg_ActionList.VSVisible = False
        Pg_ActionList.Xml = Nothing
        ' 
        ' Pg
        ' 
        Pg.AllowDrop = True
        Pg.BackColor = SystemColors.Window
        Pg.BorderStyle = BorderStyle.FixedSingle
        Pg.CurrentCell = Nothing
        Pg.CurrentDr = Nothing
        Pg.Dock = DockStyle.Top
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
        Pg.Size = New Size(470, 308)
        Pg.SQLString = Nothing
        Pg.TabIndex = 1
        Pg.VisibilityFieldName = False
        Pg.VSVisible = False
        Pg.Xml = Nothing
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnCancel.DialogResult = DialogResult.Cancel
        BtnCancel.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Regular, GraphicsUnit.Point)
        BtnCancel.Image = CType(resources.GetObject("BtnCancel.Image"), Image)
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(849, 547)
        BtnCancel.Margin = New Padding(4, 5, 4, 5)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(135, 41)
        BtnCancel.TabIndex = 104
        BtnCancel.Text = "Annuler"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = True
        ' 
        ' BtnApply
        ' 
        BtnApply.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnApply.DialogResult = DialogResult.OK
        BtnApply.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Regular, GraphicsUnit.Point)
        BtnApply.Image = CType(resources.GetObject("BtnApply.Image"), Image)
        BtnApply.ImageAlign = ContentAlignment.MiddleLeft
        BtnApply.Location = New Point(711, 547)
        BtnApply.Margin = New Padding(4, 5, 4, 5)
        BtnApply.Name = "BtnApply"
        BtnApply.Size = New Size(130, 41)
        BtnApply.TabIndex = 102
        BtnApply.Text = "Appliquer"
        BtnApply.TextAlign = ContentAlignment.MiddleRight
        BtnApply.UseVisualStyleBackColor = True
        ' 
        ' PolyAction
        ' 
        AutoScaleDimensions = New SizeF(9F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(997, 595)
        Controls.Add(BtnAuto)
        Controls.Add(BtnVisibility)
        Controls.Add(Btn_Icon)
        Controls.Add(Sp)
        Controls.Add(BtnProg)
        Controls.Add(BtnCancel)
        Controls.Add(BtnApply)
        Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point)
        IdSave = "PolyAction"
        Margin = New Padding(4, 5, 4, 5)
        MinimizeBox = False
        MinimumSize = New Size(1013, 634)
        Name = "PolyAction"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Propriétés du menu"
        Sp.Panel1.ResumeLayout(False)
        Sp.Panel1.PerformLayout()
        Sp.Panel2.ResumeLayout(False)
        CType(Sp, ComponentModel.ISupportInitialize).EndInit()
        Sp.ResumeLayout(False)
        ResumeLayout(False)
    End Sub
    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnApply As Button
    Friend WithEvents Tp As ToolTip
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn1 As DataGridViewCheckBoxColumn
    Friend WithEvents Tps As Timer
    Friend WithEvents BtnProg As Button
    Friend WithEvents Pnl As Panel
    Friend WithEvents Sp As SplitContainer
    Friend WithEvents Pg_ActionList As PolyGrid
    Friend WithEvents Label1 As Label
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents Btn_Icon As Button
    Friend WithEvents BtnVisibility As Button
    Friend WithEvents BtnAuto As Button
End Class
