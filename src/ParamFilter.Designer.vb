<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParamFilter
    Inherits System.Windows.Forms.Form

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
    Me.BtnCancel = New System.Windows.Forms.Button()
    Me.BtnApply = New System.Windows.Forms.Button()
    Me.Pg = New Sequoia_PX_NET.PolyGrid()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.TxtTitle = New System.Windows.Forms.TextBox()
    Me.SuspendLayout()
    '
    'BtnCancel
    '
    Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.BtnCancel.BackColor = System.Drawing.SystemColors.ButtonFace
    Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.BtnCancel.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Cancel
    Me.BtnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.BtnCancel.Location = New System.Drawing.Point(631, 540)
    Me.BtnCancel.Margin = New System.Windows.Forms.Padding(5, 6, 5, 6)
    Me.BtnCancel.Name = "BtnCancel"
    Me.BtnCancel.Size = New System.Drawing.Size(161, 62)
    Me.BtnCancel.TabIndex = 8
    Me.BtnCancel.Text = "Fermer"
    Me.BtnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.BtnCancel.UseVisualStyleBackColor = False
    '
    'BtnApply
    '
    Me.BtnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.BtnApply.BackColor = System.Drawing.SystemColors.ButtonFace
    Me.BtnApply.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.BtnApply.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Ok
    Me.BtnApply.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.BtnApply.Location = New System.Drawing.Point(460, 540)
    Me.BtnApply.Margin = New System.Windows.Forms.Padding(5, 6, 5, 6)
    Me.BtnApply.Name = "BtnApply"
    Me.BtnApply.Size = New System.Drawing.Size(165, 62)
    Me.BtnApply.TabIndex = 7
    Me.BtnApply.Text = "Appliquer"
    Me.BtnApply.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.BtnApply.UseVisualStyleBackColor = False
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
    Me.Pg.GED = False
    Me.Pg.HSVisible = False
    Me.Pg.IsActionQuery = False
    Me.Pg.IsComboBox = False
    Me.Pg.IsGrid = False
    Me.Pg.Location = New System.Drawing.Point(15, 13)
    Me.Pg.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
    Me.Pg.MaxHeightLine = -1.0!
    Me.Pg.Name = "Pg"
    Me.Pg.ParentPolyCombo = Nothing
    Me.Pg.ParentPolyList = Nothing
    Me.Pg.SelectedValue = Nothing
    Me.Pg.SelectedValues = Nothing
    Me.Pg.SimpleMenu = False
    Me.Pg.Size = New System.Drawing.Size(777, 517)
    Me.Pg.SQLString = Nothing
    Me.Pg.TabIndex = 2
    Me.Pg.VisibilityFieldName = False
    Me.Pg.VSVisible = False
    Me.Pg.Xml = Nothing
    '
    'Label1
    '
    Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(15, 534)
    Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(144, 20)
    Me.Label1.TabIndex = 10
    Me.Label1.Text = "Titre de votre filtre : "
    '
    'TxtTitle
    '
    Me.TxtTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TxtTitle.Location = New System.Drawing.Point(15, 569)
    Me.TxtTitle.Margin = New System.Windows.Forms.Padding(4)
    Me.TxtTitle.Name = "TxtTitle"
    Me.TxtTitle.Size = New System.Drawing.Size(435, 27)
    Me.TxtTitle.TabIndex = 1
    '
    'ParamFilter
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(809, 620)
    Me.Controls.Add(Me.TxtTitle)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.Pg)
    Me.Controls.Add(Me.BtnCancel)
    Me.Controls.Add(Me.BtnApply)
    Me.Font = New System.Drawing.Font("Segoe UI", 11.0!)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Margin = New System.Windows.Forms.Padding(5, 6, 5, 6)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(825, 659)
    Me.Name = "ParamFilter"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "ParamFilter"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Friend WithEvents BtnCancel As Button
  Friend WithEvents BtnApply As Button
  Friend WithEvents Pg As PolyGrid
  Friend WithEvents Label1 As Label
  Friend WithEvents TxtTitle As TextBox
End Class
