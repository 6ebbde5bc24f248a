<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyCal3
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolyCal3))
        Me.TS = New System.Windows.Forms.ToolStrip()
        Me.TSCancel = New System.Windows.Forms.ToolStripButton()
        Me.TSApply = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.CBYear = New System.Windows.Forms.ToolStripComboBox()
        Me.TsPlus = New System.Windows.Forms.ToolStripButton()
        Me.TSMoins = New System.Windows.Forms.ToolStripButton()
        Me.TSToday = New System.Windows.Forms.ToolStripButton()
        Me.TsNullValue = New System.Windows.Forms.ToolStripButton()
        Me.LblDate = New System.Windows.Forms.ToolStripLabel()
        Me.TS.SuspendLayout()
        Me.SuspendLayout()
        '
        'TS
        '
        Me.TS.BackColor = System.Drawing.SystemColors.Control
        Me.TS.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.TS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSCancel, Me.TSApply, Me.ToolStripLabel1, Me.CBYear, Me.TsPlus, Me.TSMoins, Me.TSToday, Me.TsNullValue, Me.LblDate})
        Me.TS.Location = New System.Drawing.Point(0, 0)
        Me.TS.Name = "TS"
        Me.TS.Padding = New System.Windows.Forms.Padding(0)
        Me.TS.Size = New System.Drawing.Size(1171, 39)
        Me.TS.TabIndex = 8
        Me.TS.Text = "ToolStrip1"
        '
        'TSCancel
        '
        Me.TSCancel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TSCancel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TSCancel.Image = CType(resources.GetObject("TSCancel.Image"), System.Drawing.Image)
        Me.TSCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSCancel.Name = "TSCancel"
        Me.TSCancel.Size = New System.Drawing.Size(127, 36)
        Me.TSCancel.Text = "Abandonner"
        Me.TSCancel.ToolTipText = "Quitter sans enregistrer"
        '
        'TSApply
        '
        Me.TSApply.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSApply.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TSApply.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TSApply.Image = CType(resources.GetObject("TSApply.Image"), System.Drawing.Image)
        Me.TSApply.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSApply.Name = "TSApply"
        Me.TSApply.Size = New System.Drawing.Size(180, 36)
        Me.TSApply.Text = "Valider (Ctrl+Entrée)"
        Me.TSApply.ToolTipText = "Enregistrer et quitter."
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(51, 36)
        Me.ToolStripLabel1.Text = "Année"
        '
        'CBYear
        '
        Me.CBYear.AutoSize = False
        Me.CBYear.DropDownHeight = 200
        Me.CBYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBYear.DropDownWidth = 120
        Me.CBYear.IntegralHeight = False
        Me.CBYear.Name = "CBYear"
        Me.CBYear.Size = New System.Drawing.Size(62, 28)
        Me.CBYear.ToolTipText = "Pour Sélectionner des dates début fin sur 2 années, n'oubliez pas d'appuyer sur l" &
    "a touche Majuscule avant de passer à une autre année."
        '
        'TsPlus
        '
        Me.TsPlus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsPlus.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Plus
        Me.TsPlus.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsPlus.Name = "TsPlus"
        Me.TsPlus.Size = New System.Drawing.Size(36, 36)
        Me.TsPlus.Text = "ToolStripButton1"
        '
        'TSMoins
        '
        Me.TSMoins.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSMoins.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Moins
        Me.TSMoins.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSMoins.Name = "TSMoins"
        Me.TSMoins.Size = New System.Drawing.Size(36, 36)
        Me.TSMoins.Text = "ToolStripButton2"
        '
        'TSToday
        '
        Me.TSToday.ForeColor = System.Drawing.Color.Blue
        Me.TSToday.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Clock
        Me.TSToday.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TSToday.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSToday.Name = "TSToday"
        Me.TSToday.Size = New System.Drawing.Size(121, 36)
        Me.TSToday.Text = "Aujourd'hui"
        Me.TSToday.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TsNullValue
        '
        Me.TsNullValue.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TsNullValue.Image = Global.Sequoia_PX_NET.My.Resources.Resources.NullValue
        Me.TsNullValue.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsNullValue.Name = "TsNullValue"
        Me.TsNullValue.Size = New System.Drawing.Size(125, 36)
        Me.TsNullValue.Text = "Valeur Nulle"
        Me.TsNullValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblDate
        '
        Me.LblDate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.LblDate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LblDate.Name = "LblDate"
        Me.LblDate.Size = New System.Drawing.Size(18, 36)
        Me.LblDate.Text = "..."
        '
        'PolyCal3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1171, 555)
        Me.Controls.Add(Me.TS)
        Me.DoubleBuffered = True
        Me.IdSave = "PolyCal3"
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MinimizeBox = False
        Me.Name = "PolyCal3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "PolyCal3"
        Me.TS.ResumeLayout(False)
        Me.TS.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TS As ToolStrip
    Friend WithEvents TSCancel As ToolStripButton
    Friend WithEvents TSApply As ToolStripButton
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents CBYear As ToolStripComboBox
    Friend WithEvents TSToday As ToolStripButton
    Friend WithEvents TsNullValue As ToolStripButton
    Friend WithEvents LblDate As ToolStripLabel
    Friend WithEvents TsPlus As ToolStripButton
    Friend WithEvents TSMoins As ToolStripButton
End Class
