<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyColumns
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
        Tp = New ToolTip(components)
        BtnCancel = New Button()
        BtnReinit = New Button()
        BtnApply = New Button()
        Label1 = New Label()
        SplitContainer1 = New SplitContainer()
        Pg = New PolyGrid()
        CType(SplitContainer1, ComponentModel.ISupportInitialize).BeginInit()
        SplitContainer1.Panel1.SuspendLayout()
        SplitContainer1.Panel2.SuspendLayout()
        SplitContainer1.SuspendLayout()
        SuspendLayout()
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnCancel.BackColor = SystemColors.ButtonFace
        BtnCancel.DialogResult = DialogResult.Cancel
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(424, 10)
        BtnCancel.Margin = New Padding(4, 5, 4, 5)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(103, 47)
        BtnCancel.TabIndex = 8
        BtnCancel.Text = "Fermer"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = False
        ' 
        ' BtnReinit
        ' 
        BtnReinit.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        BtnReinit.BackColor = SystemColors.ButtonFace
        BtnReinit.DialogResult = DialogResult.Ignore
        BtnReinit.Image = My.Resources.Resources.Modify
        BtnReinit.ImageAlign = ContentAlignment.MiddleLeft
        BtnReinit.Location = New Point(12, 10)
        BtnReinit.Margin = New Padding(4, 5, 4, 5)
        BtnReinit.Name = "BtnReinit"
        BtnReinit.Size = New Size(101, 47)
        BtnReinit.TabIndex = 10
        BtnReinit.Text = "Réinit"
        BtnReinit.TextAlign = ContentAlignment.MiddleRight
        BtnReinit.UseVisualStyleBackColor = False
        ' 
        ' BtnApply
        ' 
        BtnApply.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnApply.BackColor = SystemColors.ButtonFace
        BtnApply.DialogResult = DialogResult.OK
        BtnApply.Image = My.Resources.Resources.Ok
        BtnApply.ImageAlign = ContentAlignment.MiddleLeft
        BtnApply.Location = New Point(267, 10)
        BtnApply.Margin = New Padding(4, 5, 4, 5)
        BtnApply.Name = "BtnApply"
        BtnApply.Size = New Size(129, 47)
        BtnApply.TabIndex = 7
        BtnApply.Text = "Appliquer"
        BtnApply.TextAlign = ContentAlignment.MiddleRight
        BtnApply.UseVisualStyleBackColor = False
        ' 
        ' Label1
        ' 
        Label1.Dock = DockStyle.Bottom
        Label1.Location = New Point(0, 535)
        Label1.Name = "Label1"
        Label1.Size = New Size(531, 45)
        Label1.TabIndex = 11
        Label1.Text = "Vous pouvez modifier l'ordre de vos colonnes en appuyant sur la touche ALT et en déplacant votre souris avec le bouton gauche maintenu."
        ' 
        ' SplitContainer1
        ' 
        SplitContainer1.Dock = DockStyle.Fill
        SplitContainer1.IsSplitterFixed = True
        SplitContainer1.Location = New Point(0, 0)
        SplitContainer1.Name = "SplitContainer1"
        SplitContainer1.Orientation = Orientation.Horizontal
        ' 
        ' SplitContainer1.Panel1
        ' 
        SplitContainer1.Panel1.Controls.Add(Pg)
        SplitContainer1.Panel1.Controls.Add(Label1)
        ' 
        ' SplitContainer1.Panel2
        ' 
        SplitContainer1.Panel2.Controls.Add(BtnCancel)
        SplitContainer1.Panel2.Controls.Add(BtnReinit)
        SplitContainer1.Panel2.Controls.Add(BtnApply)
        SplitContainer1.Size = New Size(531, 651)
        SplitContainer1.SplitterDistance = 580
        SplitContainer1.TabIndex = 12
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
        Pg.Margin = New Padding(3, 2, 3, 2)
        Pg.MaxHeightLine = -1F
        Pg.Name = "Pg"
        Pg.ParentPolyCombo = Nothing
        Pg.ParentPolyList = Nothing
        Pg.SelectedValue = Nothing
        Pg.SelectedValues = Nothing
        Pg.SimpleMenu = False
        Pg.Size = New Size(531, 535)
        Pg.SQLString = Nothing
        Pg.TabIndex = 12
        Pg.VisibilityFieldName = False
        Pg.VSVisible = False
        Pg.Xml = Nothing
        ' 
        ' PolyColumns
        ' 
        AcceptButton = BtnApply
        AutoScaleDimensions = New SizeF(8F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = BtnCancel
        ClientSize = New Size(531, 651)
        Controls.Add(SplitContainer1)
        IdSave = "PolyColumns"
        Margin = New Padding(3, 2, 3, 2)
        Name = "PolyColumns"
        StartPosition = FormStartPosition.Manual
        Text = "Paramétrage de mes colonnes"
        SplitContainer1.Panel1.ResumeLayout(False)
        SplitContainer1.Panel2.ResumeLayout(False)
        CType(SplitContainer1, ComponentModel.ISupportInitialize).EndInit()
        SplitContainer1.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnApply As Button
    Friend WithEvents BtnReinit As Button
    Friend WithEvents Tp As ToolTip
    Friend WithEvents Label1 As Label
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents Pg As PolyGrid
End Class
