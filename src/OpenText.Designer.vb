<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpenText
    Inherits Sequoia_PX_NET.BaseForm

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OpenText))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BtnModify = New System.Windows.Forms.Button()
        Me.BtnDelete = New System.Windows.Forms.Button()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.Sp = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Pgg = New PolyGrid()
        Me.Pg = New PolyGrid()
        Me.Rtb = New System.Windows.Forms.RichTextBox()
        Me.BS = New System.Windows.Forms.BindingSource(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Sp.Panel1.SuspendLayout()
        Me.Sp.Panel2.SuspendLayout()
        Me.Sp.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.BS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BtnModify)
        Me.Panel1.Controls.Add(Me.BtnDelete)
        Me.Panel1.Controls.Add(Me.BtnOk)
        Me.Panel1.Controls.Add(Me.BtnCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 342)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(601, 46)
        Me.Panel1.TabIndex = 1
        '
        'BtnModify
        '
        Me.BtnModify.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnModify.Image = CType(resources.GetObject("BtnModify.Image"), System.Drawing.Image)
        Me.BtnModify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnModify.Location = New System.Drawing.Point(104, 7)
        Me.BtnModify.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnModify.Name = "BtnModify"
        Me.BtnModify.Size = New System.Drawing.Size(78, 32)
        Me.BtnModify.TabIndex = 6
        Me.BtnModify.Text = "Modifier"
        Me.BtnModify.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnModify.UseVisualStyleBackColor = True
        '
        'BtnDelete
        '
        Me.BtnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelete.Image = CType(resources.GetObject("BtnDelete.Image"), System.Drawing.Image)
        Me.BtnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnDelete.Location = New System.Drawing.Point(4, 7)
        Me.BtnDelete.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(94, 32)
        Me.BtnDelete.TabIndex = 4
        Me.BtnDelete.Text = "Supprimer"
        Me.BtnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnDelete.UseVisualStyleBackColor = True
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Image = CType(resources.GetObject("BtnOk.Image"), System.Drawing.Image)
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(425, 7)
        Me.BtnOk.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(78, 32)
        Me.BtnOk.TabIndex = 2
        Me.BtnOk.Text = "Valider"
        Me.BtnOk.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Image = CType(resources.GetObject("BtnCancel.Image"), System.Drawing.Image)
        Me.BtnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCancel.Location = New System.Drawing.Point(510, 7)
        Me.BtnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(77, 32)
        Me.BtnCancel.TabIndex = 3
        Me.BtnCancel.Text = "Fermer"
        Me.BtnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'Sp
        '
        Me.Sp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Sp.Location = New System.Drawing.Point(0, 0)
        Me.Sp.Margin = New System.Windows.Forms.Padding(4)
        Me.Sp.Name = "Sp"
        '
        'Sp.Panel1
        '
        Me.Sp.Panel1.Controls.Add(Me.SplitContainer1)
        '
        'Sp.Panel2
        '
        Me.Sp.Panel2.Controls.Add(Me.Rtb)
        Me.Sp.Size = New System.Drawing.Size(601, 342)
        Me.Sp.SplitterDistance = 177
        Me.Sp.TabIndex = 2
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Pgg)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Pg)
        Me.SplitContainer1.Size = New System.Drawing.Size(177, 342)
        Me.SplitContainer1.SplitterDistance = 25
        Me.SplitContainer1.TabIndex = 0
        '
        'Pgg
        '
        Me.Pgg.AllowDrop = True
        Me.Pgg.BackColor = System.Drawing.SystemColors.Window
        Me.Pgg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pgg.CurrentCell = Nothing
        Me.Pgg.CurrentDr = Nothing
        Me.Pgg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pgg.FixedHeightLine = -1!
        Me.Pgg.Flashing = Nothing
        Me.Pgg.GED = False
        Me.Pgg.HSVisible = False
        Me.Pgg.IsActionQuery = False
        Me.Pgg.IsComboBox = True
        Me.Pgg.IsGrid = False
        Me.Pgg.Location = New System.Drawing.Point(0, 0)
        Me.Pgg.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Pgg.MaxHeightLine = -1!
        Me.Pgg.Name = "Pgg"
        Me.Pgg.ParentPolyCombo = Nothing
        Me.Pgg.ParentPolyList = Nothing
        Me.Pgg.SelectedValue = Nothing
        Me.Pgg.SelectedValues = Nothing
        Me.Pgg.SimpleMenu = False
        Me.Pgg.Size = New System.Drawing.Size(177, 25)
        Me.Pgg.SQLString = Nothing
        Me.Pgg.TabIndex = 1
        Me.Pgg.VisibilityFieldName = False
        Me.Pgg.VSVisible = False
        '
        'Pg
        '
        Me.Pg.AllowDrop = True
        Me.Pg.BackColor = System.Drawing.SystemColors.Window
        Me.Pg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pg.CurrentCell = Nothing
        Me.Pg.CurrentDr = Nothing
        Me.Pg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pg.FixedHeightLine = -1!
        Me.Pg.Flashing = Nothing
        Me.Pg.GED = False
        Me.Pg.HSVisible = False
        Me.Pg.IsActionQuery = False
        Me.Pg.IsComboBox = False
        Me.Pg.IsGrid = False
        Me.Pg.Location = New System.Drawing.Point(0, 0)
        Me.Pg.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Pg.MaxHeightLine = -1!
        Me.Pg.Name = "Pg"
        Me.Pg.ParentPolyCombo = Nothing
        Me.Pg.ParentPolyList = Nothing
        Me.Pg.SelectedValue = Nothing
        Me.Pg.SelectedValues = Nothing
        Me.Pg.SimpleMenu = False
        Me.Pg.Size = New System.Drawing.Size(177, 313)
        Me.Pg.SQLString = Nothing
        Me.Pg.TabIndex = 0
        Me.Pg.VisibilityFieldName = False
        Me.Pg.VSVisible = False
        Me.Pg.Xml = Nothing
        '
        'Rtb
        '
        Me.Rtb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Rtb.Location = New System.Drawing.Point(0, 0)
        Me.Rtb.Margin = New System.Windows.Forms.Padding(4)
        Me.Rtb.Name = "Rtb"
        Me.Rtb.ReadOnly = True
        Me.Rtb.Size = New System.Drawing.Size(420, 342)
        Me.Rtb.TabIndex = 0
        Me.Rtb.Text = ""
        Me.Rtb.UseWaitCursor = True
        '
        'OpenText
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(601, 388)
        Me.Controls.Add(Me.Sp)
        Me.Controls.Add(Me.Panel1)
        Me.IdSave = "OpenText"
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(617, 427)
        Me.Name = "OpenText"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "OpenText"
        Me.Panel1.ResumeLayout(False)
        Me.Sp.Panel1.ResumeLayout(False)
        Me.Sp.Panel2.ResumeLayout(False)
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Sp.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.BS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents Sp As SplitContainer
    Friend WithEvents Rtb As RichTextBox
    Friend WithEvents BtnOk As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnDelete As Button
    Friend WithEvents BS As BindingSource
    Friend WithEvents BtnModify As Button
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents Pgg As PolyGrid
End Class
