<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SaveText
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.Pg = New Sequoia_PX_NET.PolyGrid()
        Me.SuspendLayout
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.BtnOk.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BtnOk.Image = My.Resources.Resources.Ok
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(129, 348)
        Me.BtnOk.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(107, 47)
        Me.BtnOk.TabIndex = 6
        Me.BtnOk.Enabled = false
        Me.BtnOk.Text = "Valider"
        Me.BtnOk.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnOk.UseVisualStyleBackColor = false
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BtnCancel.Image = My.Resources.Resources.Cancel
        Me.BtnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCancel.Location = New System.Drawing.Point(244, 348)
        Me.BtnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(104, 47)
        Me.BtnCancel.TabIndex = 5
        Me.BtnCancel.Text = "Annuler"
        Me.BtnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnCancel.UseVisualStyleBackColor = false
        '
        'Pg
        '
        Me.Pg.AllowDrop = true
        Me.Pg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Pg.BackColor = System.Drawing.SystemColors.Window
        Me.Pg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pg.CurrentCell = Nothing
        Me.Pg.CurrentDr = Nothing
        Me.Pg.FixedHeightLine = -1!
        Me.Pg.Flashing = Nothing
        Me.Pg.GED = false
        Me.Pg.HSVisible = false
        Me.Pg.IsComboBox = false
        Me.Pg.IsGrid = false
        Me.Pg.Location = New System.Drawing.Point(13, 13)
        Me.Pg.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Pg.MaxHeightLine = -1!
        Me.Pg.Name = "Pg"
        Me.Pg.ParentPolyCombo = Nothing
        Me.Pg.ParentPolyList = Nothing
        Me.Pg.SelectedValue = Nothing
        Me.Pg.SelectedValues = Nothing
        Me.Pg.SimpleMenu = false
        Me.Pg.Size = New System.Drawing.Size(335, 328)
        Me.Pg.SQLString = Nothing
        Me.Pg.TabIndex = 7
        Me.Pg.VisibilityFieldName = false
        Me.Pg.VSVisible = false
        Me.Pg.Xml = Nothing
        '
        'SaveText
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10!, 24!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(361, 408)
        Me.Controls.Add(Me.Pg)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.BtnCancel)
        Me.Font = New System.Drawing.Font("Arial Narrow", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "SaveText"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Sauvegarder un bloc de texte"
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnOk As Button
    Friend WithEvents Pg As PolyGrid
End Class
