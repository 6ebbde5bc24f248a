<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyCombo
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
        Me.components = New System.ComponentModel.Container()
        Me.Cmnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSSource = New System.Windows.Forms.ToolStripMenuItem()
        Me.Pg = New Sequoia_PX_NET.PolyGrid()
        Me.TSSelectCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cmnu
        '
        Me.Cmnu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Cmnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSRefresh, Me.TSSelectCell, Me.ToolStripSeparator1, Me.TSSource})
        Me.Cmnu.Name = "ContextMenuStrip1"
        Me.Cmnu.Size = New System.Drawing.Size(330, 116)
        '
        'TSRefresh
        '
        Me.TSRefresh.Image = My.Resources.Resources.icon_refresh
        Me.TSRefresh.Name = "TSRefresh"
        Me.TSRefresh.Size = New System.Drawing.Size(329, 26)
        Me.TSRefresh.Text = "Actualiser"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(326, 6)
        '
        'TSSource
        '
        Me.TSSource.Image = My.Resources.Resources.message
        Me.TSSource.Name = "TSSource"
        Me.TSSource.Size = New System.Drawing.Size(329, 26)
        Me.TSSource.Text = "Source de la liste"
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
        Me.Pg.Size = New System.Drawing.Size(283, 254)
        Me.Pg.SQLString = Nothing
        Me.Pg.TabIndex = 0
        Me.Pg.VisibilityFieldName = False
        Me.Pg.VSVisible = False
        Me.Pg.Xml = Nothing
        '
        'TSSelectCell
        '
        Me.TSSelectCell.Image = My.Resources.Resources.Ok
        Me.TSSelectCell.Name = "TSSelectCell"
        Me.TSSelectCell.Size = New System.Drawing.Size(329, 26)
        Me.TSSelectCell.Text = "Sélectionner les lignes en surbrillance"
        Me.TSSelectCell.Visible = False
        '
        'PolyCombo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(283, 254)
        Me.Controls.Add(Me.Pg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.IdSave = "PolyCombo"
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "PolyCombo"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "PolyCombo"
        Me.Cmnu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Pg As PolyGrid
    Friend WithEvents Cmnu As ContextMenuStrip
    Friend WithEvents TSRefresh As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TSSource As ToolStripMenuItem
    Friend WithEvents TSSelectCell As ToolStripMenuItem
End Class
