<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SMTP_SendMail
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
        components = New ComponentModel.Container()
        BtnOk = New Button()
        BtnCancel = New Button()
        SplitContainer1 = New SplitContainer()
        Pg = New PolyGrid()
        PgF = New PolyGrid()
        CType(SplitContainer1, ComponentModel.ISupportInitialize).BeginInit()
        SplitContainer1.Panel1.SuspendLayout()
        SplitContainer1.Panel2.SuspendLayout()
        SplitContainer1.SuspendLayout()
        SuspendLayout()
        ' 
        ' BtnOk
        ' 
        BtnOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnOk.DialogResult = DialogResult.OK
        BtnOk.Image = My.Resources.Resources.Ok
        BtnOk.ImageAlign = ContentAlignment.MiddleLeft
        BtnOk.Location = New Point(539, 531)
        BtnOk.Margin = New Padding(6)
        BtnOk.Name = "BtnOk"
        BtnOk.Size = New Size(134, 40)
        BtnOk.TabIndex = 10
        BtnOk.Text = "Valider"
        BtnOk.TextAlign = ContentAlignment.MiddleRight
        BtnOk.UseVisualStyleBackColor = True
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnCancel.DialogResult = DialogResult.Cancel
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(694, 531)
        BtnCancel.Margin = New Padding(6)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(132, 40)
        BtnCancel.TabIndex = 11
        BtnCancel.Text = "Annuler"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = True
        ' 
        ' SplitContainer1
        ' 
        SplitContainer1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        SplitContainer1.Location = New Point(19, 9)
        SplitContainer1.Name = "SplitContainer1"
        SplitContainer1.Orientation = Orientation.Horizontal
        ' 
        ' SplitContainer1.Panel1
        ' 
        SplitContainer1.Panel1.Controls.Add(Pg)
        ' 
        ' SplitContainer1.Panel2
        ' 
        SplitContainer1.Panel2.Controls.Add(PgF)
        SplitContainer1.Size = New Size(810, 513)
        SplitContainer1.SplitterDistance = 392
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
        Pg.Size = New Size(810, 392)
        Pg.SQLString = Nothing
        Pg.TabIndex = 0
        Pg.VisibilityFieldName = False
        Pg.VSVisible = False
        Pg.Xml = Nothing
        ' 
        ' PgF
        ' 
        PgF.AllowDrop = True
        PgF.BackColor = SystemColors.Window
        PgF.BorderStyle = BorderStyle.FixedSingle
        PgF.CurrentCell = Nothing
        PgF.CurrentDr = Nothing
        PgF.Dock = DockStyle.Fill
        PgF.FixedHeightLine = -1F
        PgF.Flashing = Nothing
        PgF.GED = False
        PgF.HSVisible = False
        PgF.IsActionQuery = False
        PgF.IsComboBox = False
        PgF.IsGrid = False
        PgF.Location = New Point(0, 0)
        PgF.Margin = New Padding(3, 2, 3, 2)
        PgF.MaxHeightLine = -1F
        PgF.Name = "PgF"
        PgF.ParentPolyCombo = Nothing
        PgF.ParentPolyList = Nothing
        PgF.SelectedValue = Nothing
        PgF.SelectedValues = Nothing
        PgF.SimpleMenu = False
        PgF.Size = New Size(810, 117)
        PgF.SQLString = Nothing
        PgF.TabIndex = 0
        PgF.VisibilityFieldName = False
        PgF.VSVisible = False
        PgF.Xml = Nothing
        ' 
        ' SMTP_SendMail
        ' 
        AutoScaleDimensions = New SizeF(9F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(841, 582)
        Controls.Add(SplitContainer1)
        Controls.Add(BtnOk)
        Controls.Add(BtnCancel)
        Font = New Font("Microsoft Sans Serif", 12F)
        IdSave = "SMTP_SendMail"
        Margin = New Padding(6)
        MinimizeBox = False
        Name = "SMTP_SendMail"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "SMTP_SendMail"
        SplitContainer1.Panel1.ResumeLayout(False)
        SplitContainer1.Panel2.ResumeLayout(False)
        CType(SplitContainer1, ComponentModel.ISupportInitialize).EndInit()
        SplitContainer1.ResumeLayout(False)
        ResumeLayout(False)
    End Sub
    Friend WithEvents BtnOk As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents PgF As PolyGrid
End Class
