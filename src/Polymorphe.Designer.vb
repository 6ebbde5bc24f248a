<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Polymorphe
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.Spc_Pol = New System.Windows.Forms.SplitContainer()
        Me.Gr = New PolyGrid()
        Me.Un = New PolyGrid()
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        Me.Spc = New System.Windows.Forms.SplitContainer()
        Me.Spc_Left = New System.Windows.Forms.SplitContainer()
        Me.Spc_Bottom = New System.Windows.Forms.SplitContainer()
        Me.Spc_Right = New System.Windows.Forms.SplitContainer()
        Me.PnlPolyDyn = New System.Windows.Forms.Panel()
        Me.PolT = New PolyTitle()
        CType(Me.Spc_Pol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Spc_Pol.Panel1.SuspendLayout()
        Me.Spc_Pol.Panel2.SuspendLayout()
        Me.Spc_Pol.SuspendLayout()
        CType(Me.Spc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Spc.Panel1.SuspendLayout()
        Me.Spc.Panel2.SuspendLayout()
        Me.Spc.SuspendLayout()
        CType(Me.Spc_Left, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Spc_Left.Panel1.SuspendLayout()
        Me.Spc_Left.Panel2.SuspendLayout()
        Me.Spc_Left.SuspendLayout()
        CType(Me.Spc_Bottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Spc_Bottom.SuspendLayout()
        CType(Me.Spc_Right, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Spc_Right.SuspendLayout()
        Me.SuspendLayout()
        '
        'Spc_Pol
        '
        Me.Spc_Pol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Spc_Pol.Location = New System.Drawing.Point(0, 0)
        Me.Spc_Pol.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Spc_Pol.Name = "Spc_Pol"
        Me.Spc_Pol.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'Spc_Pol.Panel1
        '
        Me.Spc_Pol.Panel1.Controls.Add(Me.Gr)
        Me.Spc_Pol.Panel1Collapsed = True
        '
        'Spc_Pol.Panel2
        '
        Me.Spc_Pol.Panel2.Controls.Add(Me.Un)
        Me.Spc_Pol.Size = New System.Drawing.Size(570, 424)
        Me.Spc_Pol.SplitterDistance = 331
        Me.Spc_Pol.SplitterWidth = 3
        Me.Spc_Pol.TabIndex = 1
        '
        'Gr
        '
        Me.Gr.AllowDrop = True
        Me.Gr.BackColor = System.Drawing.SystemColors.Window
        Me.Gr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Gr.CurrentCell = Nothing
        Me.Gr.CurrentDr = Nothing
        Me.Gr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Gr.Flashing = Nothing
        Me.Gr.HSVisible = False
        Me.Gr.IsComboBox = False
        Me.Gr.IsGrid = False
        Me.Gr.Location = New System.Drawing.Point(0, 0)
        Me.Gr.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Gr.Name = "Gr"
        Me.Gr.ParentPolyCombo = Nothing
        Me.Gr.ParentPolyList = Nothing
        Me.Gr.SelectedValue = Nothing
        Me.Gr.SimpleMenu = False
        Me.Gr.Size = New System.Drawing.Size(112, 269)
        Me.Gr.SQLString = Nothing
        Me.Gr.TabIndex = 0
        Me.Gr.VisibilityFieldName = False
        Me.Gr.VSVisible = False
        Me.Gr.Xml = Nothing
        '
        'Un
        '
        Me.Un.AllowDrop = True
        Me.Un.BackColor = System.Drawing.SystemColors.Window
        Me.Un.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Un.CurrentCell = Nothing
        Me.Un.CurrentDr = Nothing
        Me.Un.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Un.Flashing = Nothing
        Me.Un.HSVisible = False
        Me.Un.IsComboBox = False
        Me.Un.IsGrid = False
        Me.Un.Location = New System.Drawing.Point(0, 0)
        Me.Un.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Un.Name = "Un"
        Me.Un.ParentPolyCombo = Nothing
        Me.Un.ParentPolyList = Nothing
        Me.Un.SelectedValue = Nothing
        Me.Un.SimpleMenu = False
        Me.Un.Size = New System.Drawing.Size(570, 424)
        Me.Un.SQLString = Nothing
        Me.Un.TabIndex = 0
        Me.Un.VisibilityFieldName = False
        Me.Un.VSVisible = False
        Me.Un.Xml = Nothing
        '
        'Spc
        '
        Me.Spc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Spc.Location = New System.Drawing.Point(0, 68)
        Me.Spc.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Spc.Name = "Spc"
        '
        'Spc.Panel1
        '
        Me.Spc.Panel1.Controls.Add(Me.Spc_Left)
        '
        'Spc.Panel2
        '
        Me.Spc.Panel2.Controls.Add(Me.Spc_Right)
        Me.Spc.Panel2Collapsed = True
        Me.Spc.Size = New System.Drawing.Size(570, 424)
        Me.Spc.SplitterDistance = 400
        Me.Spc.SplitterWidth = 3
        Me.Spc.TabIndex = 2
        '
        'Spc_Left
        '
        Me.Spc_Left.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Spc_Left.Location = New System.Drawing.Point(0, 0)
        Me.Spc_Left.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Spc_Left.Name = "Spc_Left"
        Me.Spc_Left.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'Spc_Left.Panel1
        '
        Me.Spc_Left.Panel1.Controls.Add(Me.Spc_Pol)
        '
        'Spc_Left.Panel2
        '
        Me.Spc_Left.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Spc_Left.Panel2.Controls.Add(Me.Spc_Bottom)
        Me.Spc_Left.Panel2Collapsed = True
        Me.Spc_Left.Size = New System.Drawing.Size(570, 424)
        Me.Spc_Left.SplitterDistance = 316
        Me.Spc_Left.SplitterWidth = 3
        Me.Spc_Left.TabIndex = 1
        '
        'Spc_Bottom
        '
        Me.Spc_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me.Spc_Bottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Spc_Bottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Spc_Bottom.Location = New System.Drawing.Point(0, 0)
        Me.Spc_Bottom.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Spc_Bottom.Name = "Spc_Bottom"
        '
        'Spc_Bottom.Panel1
        '
        Me.Spc_Bottom.Panel1.BackColor = System.Drawing.SystemColors.Control
        '
        'Spc_Bottom.Panel2
        '
        Me.Spc_Bottom.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Spc_Bottom.Size = New System.Drawing.Size(570, 105)
        Me.Spc_Bottom.SplitterDistance = 246
        Me.Spc_Bottom.SplitterWidth = 3
        Me.Spc_Bottom.TabIndex = 1
        '
        'Spc_Right
        '
        Me.Spc_Right.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Spc_Right.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Spc_Right.Location = New System.Drawing.Point(0, 0)
        Me.Spc_Right.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Spc_Right.Name = "Spc_Right"
        Me.Spc_Right.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.Spc_Right.Size = New System.Drawing.Size(72, 81)
        Me.Spc_Right.SplitterDistance = 32
        Me.Spc_Right.SplitterWidth = 3
        Me.Spc_Right.TabIndex = 0
        '
        'PnlPolyDyn
        '
        Me.PnlPolyDyn.AllowDrop = True
        Me.PnlPolyDyn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlPolyDyn.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlPolyDyn.Location = New System.Drawing.Point(0, 8)
        Me.PnlPolyDyn.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.PnlPolyDyn.Name = "PnlPolyDyn"
        Me.PnlPolyDyn.Size = New System.Drawing.Size(570, 60)
        Me.PnlPolyDyn.TabIndex = 3
        Me.PnlPolyDyn.Visible = False
        '
        'PolT
        '
        Me.PolT.BackColor = System.Drawing.Color.Peru
        Me.PolT.Dock = System.Windows.Forms.DockStyle.Top
        Me.PolT.Location = New System.Drawing.Point(0, 0)
        Me.PolT.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.PolT.Name = "PolT"
        Me.PolT.Size = New System.Drawing.Size(570, 8)
        Me.PolT.TabIndex = 2
        Me.PolT.Visible = False
        '
        'Polymorphe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Spc)
        Me.Controls.Add(Me.PnlPolyDyn)
        Me.Controls.Add(Me.PolT)
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "Polymorphe"
        Me.Size = New System.Drawing.Size(570, 492)
        Me.Spc_Pol.Panel1.ResumeLayout(False)
        Me.Spc_Pol.Panel2.ResumeLayout(False)
        CType(Me.Spc_Pol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Spc_Pol.ResumeLayout(False)
        Me.Spc.Panel1.ResumeLayout(False)
        Me.Spc.Panel2.ResumeLayout(False)
        CType(Me.Spc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Spc.ResumeLayout(False)
        Me.Spc_Left.Panel1.ResumeLayout(False)
        Me.Spc_Left.Panel2.ResumeLayout(False)
        CType(Me.Spc_Left, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Spc_Left.ResumeLayout(False)
        CType(Me.Spc_Bottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Spc_Bottom.ResumeLayout(False)
        CType(Me.Spc_Right, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Spc_Right.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Spc_Pol As SplitContainer
    Friend WithEvents Gr As PolyGrid
    Friend WithEvents Un As PolyGrid
    Friend WithEvents Tp As ToolTip
    Friend WithEvents Spc As SplitContainer
    Friend WithEvents Spc_Left As SplitContainer
    Friend WithEvents Spc_Bottom As SplitContainer
    Friend WithEvents Spc_Right As SplitContainer
    Friend WithEvents PolT As PolyTitle
    Friend WithEvents PnlPolyDyn As Panel
End Class
