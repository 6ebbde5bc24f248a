<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class GED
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
        Sp = New SplitContainer()
        Pg = New PolyGrid()
        Pn = New PolyNavigator()
        Lbl = New Label()
        CType(Sp, ComponentModel.ISupportInitialize).BeginInit()
        Sp.Panel1.SuspendLayout()
        Sp.Panel2.SuspendLayout()
        Sp.SuspendLayout()
        SuspendLayout()
        ' 
        ' Sp
        ' 
        Sp.Dock = DockStyle.Fill
        Sp.Location = New Point(0, 0)
        Sp.Margin = New Padding(4)
        Sp.Name = "Sp"
        Sp.Orientation = Orientation.Horizontal
        ' 
        ' Sp.Panel1
        ' 
        Sp.Panel1.Controls.Add(Pg)
        ' 
        ' Sp.Panel2
        ' 
        Sp.Panel2.Controls.Add(Pn)
        Sp.Panel2.Controls.Add(Lbl)
        Sp.Size = New Size(591, 329)
        Sp.SplitterDistance = 136
        Sp.SplitterWidth = 5
        Sp.TabIndex = 0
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
        Pg.Size = New Size(591, 136)
        Pg.SQLString = Nothing
        Pg.TabIndex = 0
        Pg.VisibilityFieldName = False
        Pg.VSVisible = False
        Pg.Xml = Nothing
        ' 
        ' Pn
        ' 
        Pn.Dock = DockStyle.Fill
        Pn.Location = New Point(0, 25)
        Pn.Margin = New Padding(4, 4, 4, 4)
        Pn.Name = "Pn"
        Pn.Size = New Size(591, 163)
        Pn.TabIndex = 1
        ' 
        ' Lbl
        ' 
        Lbl.Dock = DockStyle.Top
        Lbl.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Lbl.ForeColor = Color.RosyBrown
        Lbl.Location = New Point(0, 0)
        Lbl.Margin = New Padding(4, 0, 4, 0)
        Lbl.Name = "Lbl"
        Lbl.Size = New Size(591, 25)
        Lbl.TabIndex = 0
        Lbl.Text = "Liens Existants à partir du document"
        Lbl.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' GED
        ' 
        AutoScaleDimensions = New SizeF(8F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(591, 329)
        Controls.Add(Sp)
        IdSave = "GED"
        Margin = New Padding(4)
        Name = "GED"
        ShowIcon = False
        StartPosition = FormStartPosition.Manual
        Text = "Gestion électronique de documents - Séquoia Px.NET"
        TopMost = True
        Sp.Panel1.ResumeLayout(False)
        Sp.Panel2.ResumeLayout(False)
        CType(Sp, ComponentModel.ISupportInitialize).EndInit()
        Sp.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents Sp As SplitContainer
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents Lbl As Label
    Friend WithEvents Pn As PolyNavigator
End Class
