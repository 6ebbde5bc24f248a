<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActionGraph
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PgGraph = New Sequoia_PX_NET.PolyGrid()
        Me.PgSeries = New Sequoia_PX_NET.PolyGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PGr = New Sequoia_PX_NET.PolyGraph()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 195)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(124, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Paramètres des données"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(165, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Paramètres généraux du graphique"
        '
        'PgGraph
        '
        Me.PgGraph.AllowDrop = True
        Me.PgGraph.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PgGraph.BackColor = System.Drawing.SystemColors.Window
        Me.PgGraph.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PgGraph.CurrentCell = Nothing
        Me.PgGraph.CurrentDr = Nothing
        Me.PgGraph.Flashing = Nothing
        Me.PgGraph.HSVisible = False
        Me.PgGraph.IsComboBox = False
        Me.PgGraph.IsGrid = False
        Me.PgGraph.Location = New System.Drawing.Point(15, 31)
        Me.PgGraph.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.PgGraph.Name = "PgGraph"
        Me.PgGraph.ParentPolyCombo = Nothing
        Me.PgGraph.ParentPolyList = Nothing
        Me.PgGraph.SelectedValue = Nothing
        Me.PgGraph.SimpleMenu = False
        Me.PgGraph.Size = New System.Drawing.Size(395, 161)
        Me.PgGraph.SQLString = Nothing
        Me.PgGraph.TabIndex = 8
        Me.PgGraph.VisibilityFieldName = False
        Me.PgGraph.VSVisible = False
        Me.PgGraph.Xml = Nothing
        '
        'PgSeries
        '
        Me.PgSeries.AllowDrop = True
        Me.PgSeries.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PgSeries.BackColor = System.Drawing.SystemColors.Window
        Me.PgSeries.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PgSeries.CurrentCell = Nothing
        Me.PgSeries.CurrentDr = Nothing
        Me.PgSeries.Flashing = Nothing
        Me.PgSeries.HSVisible = False
        Me.PgSeries.IsComboBox = False
        Me.PgSeries.IsGrid = False
        Me.PgSeries.Location = New System.Drawing.Point(15, 210)
        Me.PgSeries.Margin = New System.Windows.Forms.Padding(2)
        Me.PgSeries.Name = "PgSeries"
        Me.PgSeries.ParentPolyCombo = Nothing
        Me.PgSeries.ParentPolyList = Nothing
        Me.PgSeries.SelectedValue = Nothing
        Me.PgSeries.SimpleMenu = False
        Me.PgSeries.Size = New System.Drawing.Size(395, 161)
        Me.PgSeries.SQLString = Nothing
        Me.PgSeries.TabIndex = 11
        Me.PgSeries.VisibilityFieldName = False
        Me.PgSeries.VSVisible = False
        Me.PgSeries.Xml = Nothing
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 373)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Résultat"
        '
        'PGr
        '
        Me.PGr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PGr.Data = Nothing
        Me.PGr.Location = New System.Drawing.Point(15, 389)
        Me.PGr.Name = "PGr"
        Me.PGr.Series = Nothing
        Me.PGr.Size = New System.Drawing.Size(395, 320)
        Me.PGr.TabIndex = 14
        Me.PGr.Title = Nothing
        Me.PGr.TitleX = ""
        Me.PGr.TitleY = ""
        '
        'ActionGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PGr)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PgSeries)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PgGraph)
        Me.Name = "ActionGraph"
        Me.Size = New System.Drawing.Size(424, 724)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PgGraph As PolyGrid
    Friend WithEvents PgSeries As PolyGrid
    Friend WithEvents Label1 As Label
    Friend WithEvents PGr As PolyGraph

End Class
