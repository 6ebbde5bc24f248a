<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyFilter
    Inherits Sequoia_PX_NET.BaseForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: the following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Pg = New PolyGrid()
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnFilterForeColor = New System.Windows.Forms.Button()
        Me.BtnFilterBackColor = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnPeriod = New System.Windows.Forms.Button()
        Me.BtnApply = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Pg
        '
        Me.Pg.AllowDrop = True
        Me.Pg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pg.BackColor = System.Drawing.SystemColors.Window
        Me.Pg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pg.CurrentCell = Nothing
        Me.Pg.CurrentDr = Nothing
        Me.Pg.FixedHeightLine = -1.0!
        Me.Pg.Flashing = Nothing
        Me.Pg.HSVisible = False
        Me.Pg.IsComboBox = False
        Me.Pg.IsGrid = False
        Me.Pg.Location = New System.Drawing.Point(2, 2)
        Me.Pg.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Pg.MaxHeightLine = -1.0!
        Me.Pg.Name = "Pg"
        Me.Pg.ParentPolyCombo = Nothing
        Me.Pg.ParentPolyList = Nothing
        Me.Pg.SelectedValue = Nothing
        Me.Pg.SelectedValues = Nothing
        Me.Pg.SimpleMenu = False
        Me.Pg.Size = New System.Drawing.Size(462, 448)
        Me.Pg.SQLString = Nothing
        Me.Pg.TabIndex = 9
        Me.Pg.VisibilityFieldName = False
        Me.Pg.VSVisible = False
        Me.Pg.Xml = Nothing
        '
        'BtnFilterForeColor
        '
        Me.BtnFilterForeColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnFilterForeColor.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnFilterForeColor.Image = My.Resources.Resources.ForeColor
        Me.BtnFilterForeColor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnFilterForeColor.Location = New System.Drawing.Point(134, 456)
        Me.BtnFilterForeColor.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnFilterForeColor.Name = "BtnFilterForeColor"
        Me.BtnFilterForeColor.Size = New System.Drawing.Size(40, 38)
        Me.BtnFilterForeColor.TabIndex = 12
        Me.BtnFilterForeColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Tp.SetToolTip(Me.BtnFilterForeColor, "Filtre par couleur de police de caractère")
        Me.BtnFilterForeColor.UseVisualStyleBackColor = False
        Me.BtnFilterForeColor.Visible = False
        '
        'BtnFilterBackColor
        '
        Me.BtnFilterBackColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnFilterBackColor.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnFilterBackColor.Image = My.Resources.Resources.CreateColor
        Me.BtnFilterBackColor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnFilterBackColor.Location = New System.Drawing.Point(2, 457)
        Me.BtnFilterBackColor.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnFilterBackColor.Name = "BtnFilterBackColor"
        Me.BtnFilterBackColor.Size = New System.Drawing.Size(40, 38)
        Me.BtnFilterBackColor.TabIndex = 11
        Me.BtnFilterBackColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Tp.SetToolTip(Me.BtnFilterBackColor, "Filtre par couleur de fond")
        Me.BtnFilterBackColor.UseVisualStyleBackColor = False
        Me.BtnFilterBackColor.Visible = False
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Image = My.Resources.Resources.Cancel
        Me.BtnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCancel.Location = New System.Drawing.Point(386, 457)
        Me.BtnCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(77, 38)
        Me.BtnCancel.TabIndex = 8
        Me.BtnCancel.Text = "Fermer"
        Me.BtnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnCancel.UseVisualStyleBackColor = False
        '
        'BtnPeriod
        '
        Me.BtnPeriod.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPeriod.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnPeriod.DialogResult = System.Windows.Forms.DialogResult.None
        Me.BtnPeriod.Image = My.Resources.Resources.Modify
        Me.BtnPeriod.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPeriod.Location = New System.Drawing.Point(48, 456)
        Me.BtnPeriod.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnPeriod.Name = "BtnPeriod"
        Me.BtnPeriod.Size = New System.Drawing.Size(80, 38)
        Me.BtnPeriod.TabIndex = 10
        Me.BtnPeriod.Text = "Période"
        Me.BtnPeriod.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnPeriod.UseVisualStyleBackColor = False
        '
        'BtnApply
        '
        Me.BtnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnApply.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnApply.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnApply.Image = My.Resources.Resources.Ok
        Me.BtnApply.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnApply.Location = New System.Drawing.Point(283, 457)
        Me.BtnApply.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnApply.Name = "BtnApply"
        Me.BtnApply.Size = New System.Drawing.Size(97, 38)
        Me.BtnApply.TabIndex = 7
        Me.BtnApply.Text = "Appliquer"
        Me.BtnApply.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnApply.UseVisualStyleBackColor = False
        '
        'PolyFilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(464, 498)
        Me.Controls.Add(Me.BtnFilterForeColor)
        Me.Controls.Add(Me.BtnFilterBackColor)
        Me.Controls.Add(Me.BtnPeriod)
        Me.Controls.Add(Me.Pg)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnApply)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.IdSave = "PolyFilter"
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "PolyFilter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "PolyFilter"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnApply As Button
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents BtnPeriod As Button
    Friend WithEvents BtnFilterBackColor As Button
    Friend WithEvents Tp As ToolTip
    Friend WithEvents BtnFilterForeColor As Button
End Class
