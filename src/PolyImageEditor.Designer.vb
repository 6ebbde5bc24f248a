<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyImageEditor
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TS = New System.Windows.Forms.ToolStrip()
        Me.TSOpen = New System.Windows.Forms.ToolStripButton()
        Me.TSPaste = New System.Windows.Forms.ToolStripButton()
        Me.TSDraw = New System.Windows.Forms.ToolStripButton()
        Me.TSClear = New System.Windows.Forms.ToolStripButton()
        Me.TSCancel = New System.Windows.Forms.ToolStripButton()
        Me.TSOk = New System.Windows.Forms.ToolStripButton()
        Me.PBox = New System.Windows.Forms.PictureBox()
        Me.TS.SuspendLayout()
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TS
        '
        Me.TS.Font = New System.Drawing.Font("Arial Narrow", 12.0!)
        Me.TS.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.TS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSOpen, Me.TSPaste, Me.TSDraw, Me.TSClear, Me.TSCancel, Me.TSOk})
        Me.TS.Location = New System.Drawing.Point(0, 0)
        Me.TS.Name = "TS"
        Me.TS.Size = New System.Drawing.Size(684, 31)
        Me.TS.TabIndex = 0
        '
        'TSOpen
        '
        Me.TSOpen.Image = My.Resources.Resources.Open
        Me.TSOpen.Name = "TSOpen"
        Me.TSOpen.Text = "Ouvrir"
        Me.TSOpen.ToolTipText = "Charger une image depuis un fichier"
        '
        'TSPaste
        '
        Me.TSPaste.Image = My.Resources.Resources.Paste
        Me.TSPaste.Name = "TSPaste"
        Me.TSPaste.Text = "Coller"
        Me.TSPaste.ToolTipText = "Coller l'image du presse-papier"
        '
        'TSDraw
        '
        Me.TSDraw.CheckOnClick = True
        Me.TSDraw.Name = "TSDraw"
        Me.TSDraw.Text = "Dessiner"
        Me.TSDraw.ToolTipText = "Dessiner à la souris sur l'image"
        '
        'TSClear
        '
        Me.TSClear.Name = "TSClear"
        Me.TSClear.Text = "Effacer"
        Me.TSClear.ToolTipText = "Vider la cellule"
        '
        'TSCancel
        '
        Me.TSCancel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSCancel.Image = My.Resources.Resources.Cancel
        Me.TSCancel.Name = "TSCancel"
        Me.TSCancel.Text = "Abandonner"
        Me.TSCancel.ToolTipText = "Quitter sans enregistrer"
        '
        'TSOk
        '
        Me.TSOk.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSOk.Image = My.Resources.Resources.Ok
        Me.TSOk.Name = "TSOk"
        Me.TSOk.Text = "Valider"
        Me.TSOk.ToolTipText = "Enregistrer et quitter."
        '
        'PBox
        '
        Me.PBox.BackColor = System.Drawing.Color.White
        Me.PBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PBox.Location = New System.Drawing.Point(0, 31)
        Me.PBox.Name = "PBox"
        Me.PBox.Size = New System.Drawing.Size(684, 430)
        Me.PBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBox.TabIndex = 1
        Me.PBox.TabStop = False
        '
        'PolyImageEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 461)
        Me.Controls.Add(Me.PBox)
        Me.Controls.Add(Me.TS)
        Me.KeyPreview = True
        Me.Name = "PolyImageEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Image"
        Me.TS.ResumeLayout(False)
        Me.TS.PerformLayout()
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TS As ToolStrip
    Friend WithEvents TSOpen As ToolStripButton
    Friend WithEvents TSPaste As ToolStripButton
    Friend WithEvents TSDraw As ToolStripButton
    Friend WithEvents TSClear As ToolStripButton
    Friend WithEvents TSCancel As ToolStripButton
    Friend WithEvents TSOk As ToolStripButton
    Friend WithEvents PBox As PictureBox
End Class
