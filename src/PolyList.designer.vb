<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyList
    Inherits BaseForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolyList))
        Me.TS = New System.Windows.Forms.ToolStrip()
        Me.Btn_Cancel = New System.Windows.Forms.ToolStripButton()
        Me.Btn_Apply = New System.Windows.Forms.ToolStripButton()
        Me.TS_SelectField = New System.Windows.Forms.ToolStripButton()
        Me.TS_Calcul = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.LblTitle = New System.Windows.Forms.ToolStripLabel()
        Me.LblAtt = New System.Windows.Forms.ToolStripLabel()
        Me.Btn_Apply_FieldSearch = New System.Windows.Forms.Button()
        Me.Pg_FieldSearch = New Sequoia_PX_NET.PolyGrid()
        Me.Sp = New System.Windows.Forms.SplitContainer()
        Me.Pg = New Sequoia_PX_NET.PolyGrid()
        Me.TS.SuspendLayout()
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Sp.Panel1.SuspendLayout()
        Me.Sp.Panel2.SuspendLayout()
        Me.Sp.SuspendLayout()
        Me.SuspendLayout()
        '
        'TS
        '
        Me.TS.BackColor = System.Drawing.SystemColors.Control
        Me.TS.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.TS.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Btn_Cancel, Me.Btn_Apply, Me.TS_SelectField, Me.TS_Calcul, Me.ToolStripSeparator1, Me.LblTitle, Me.LblAtt})
        Me.TS.Location = New System.Drawing.Point(0, 0)
        Me.TS.Name = "TS"
        Me.TS.Padding = New System.Windows.Forms.Padding(0)
        Me.TS.Size = New System.Drawing.Size(1299, 39)
        Me.TS.TabIndex = 7
        Me.TS.Text = "ToolStrip1"
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Btn_Cancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Btn_Cancel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Btn_Cancel.Image = CType(resources.GetObject("Btn_Cancel.Image"), System.Drawing.Image)
        Me.Btn_Cancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(127, 36)
        Me.Btn_Cancel.Text = "Abandonner"
        Me.Btn_Cancel.ToolTipText = "Quitter sans enregistrer"
        '
        'Btn_Apply
        '
        Me.Btn_Apply.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Btn_Apply.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Btn_Apply.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Btn_Apply.Image = CType(resources.GetObject("Btn_Apply.Image"), System.Drawing.Image)
        Me.Btn_Apply.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btn_Apply.Name = "Btn_Apply"
        Me.Btn_Apply.Size = New System.Drawing.Size(180, 36)
        Me.Btn_Apply.Text = "Valider (Ctrl+Entrée)"
        Me.Btn_Apply.ToolTipText = "Enregistrer et quitter."
        '
        'TS_SelectField
        '
        Me.TS_SelectField.Image = My.Resources.Resources.Modify
        Me.TS_SelectField.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_SelectField.Name = "TS_SelectField"
        Me.TS_SelectField.Size = New System.Drawing.Size(298, 36)
        Me.TS_SelectField.Text = "Sélectionner des champs de recherche"
        Me.TS_SelectField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TS_SelectField.ToolTipText = "Vous pouvez choisir les colonnes que vous souhaitez afficher dans votre moduel d" &
    "e recherche"
        Me.TS_SelectField.Visible = False
        '
        'TS_Calcul
        '
        Me.TS_Calcul.Image = My.Resources.Resources.Plus
        Me.TS_Calcul.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Calcul.Name = "TS_Calcul"
        Me.TS_Calcul.Size = New System.Drawing.Size(128, 36)
        Me.TS_Calcul.Text = "Mode Calcul"
        Me.TS_Calcul.ToolTipText = "le mode calcul vous permet de sélectionner des plages de cellules afin d'y effect" &
    "uer des calculs."
        Me.TS_Calcul.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'LblTitle
        '
        Me.LblTitle.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.LblTitle.ForeColor = System.Drawing.Color.RoyalBlue
        Me.LblTitle.Name = "LblTitle"
        Me.LblTitle.Size = New System.Drawing.Size(29, 36)
        Me.LblTitle.Text = "..."
        Me.LblTitle.Visible = False
        '
        'LblAtt
        '
        Me.LblAtt.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
        Me.LblAtt.ForeColor = System.Drawing.Color.Red
        Me.LblAtt.Image = My.Resources.Resources.Warning
        Me.LblAtt.Name = "LblAtt"
        Me.LblAtt.Size = New System.Drawing.Size(615, 32)
        Me.LblAtt.Text = "Attention, vous avez des champs images dans la recherche..."
        Me.LblAtt.ToolTipText = resources.GetString("LblAtt.ToolTipText")
        Me.LblAtt.Visible = False
        '
        'Btn_Apply_FieldSearch
        '
        Me.Btn_Apply_FieldSearch.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Btn_Apply_FieldSearch.Image = My.Resources.Resources.Ok
        Me.Btn_Apply_FieldSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Btn_Apply_FieldSearch.Location = New System.Drawing.Point(0, 60)
        Me.Btn_Apply_FieldSearch.Name = "Btn_Apply_FieldSearch"
        Me.Btn_Apply_FieldSearch.Size = New System.Drawing.Size(220, 40)
        Me.Btn_Apply_FieldSearch.TabIndex = 1
        Me.Btn_Apply_FieldSearch.Text = "Appliquer la sélection"
        Me.Btn_Apply_FieldSearch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Btn_Apply_FieldSearch.UseVisualStyleBackColor = True
        '
        'Pg_FieldSearch
        '
        Me.Pg_FieldSearch.AllowDrop = True
        Me.Pg_FieldSearch.BackColor = System.Drawing.SystemColors.Window
        Me.Pg_FieldSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pg_FieldSearch.CurrentCell = Nothing
        Me.Pg_FieldSearch.CurrentDr = Nothing
        Me.Pg_FieldSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pg_FieldSearch.FixedHeightLine = -1!
        Me.Pg_FieldSearch.Flashing = Nothing
        Me.Pg_FieldSearch.GED = False
        Me.Pg_FieldSearch.HSVisible = False
        Me.Pg_FieldSearch.IsActionQuery = False
        Me.Pg_FieldSearch.IsComboBox = False
        Me.Pg_FieldSearch.IsGrid = False
        Me.Pg_FieldSearch.Location = New System.Drawing.Point(0, 0)
        Me.Pg_FieldSearch.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Pg_FieldSearch.MaxHeightLine = -1!
        Me.Pg_FieldSearch.Name = "Pg_FieldSearch"
        Me.Pg_FieldSearch.ParentPolyCombo = Nothing
        Me.Pg_FieldSearch.ParentPolyList = Nothing
        Me.Pg_FieldSearch.SelectedValue = Nothing
        Me.Pg_FieldSearch.SelectedValues = Nothing
        Me.Pg_FieldSearch.SimpleMenu = False
        Me.Pg_FieldSearch.Size = New System.Drawing.Size(220, 60)
        Me.Pg_FieldSearch.SQLString = Nothing
        Me.Pg_FieldSearch.TabIndex = 10
        Me.Pg_FieldSearch.VisibilityFieldName = False
        Me.Pg_FieldSearch.VSVisible = False
        Me.Pg_FieldSearch.Xml = Nothing
        '
        'Sp
        '
        Me.Sp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Sp.Location = New System.Drawing.Point(0, 39)
        Me.Sp.Name = "Sp"
        '
        'Sp.Panel1
        '
        Me.Sp.Panel1.Controls.Add(Me.Pg_FieldSearch)
        Me.Sp.Panel1.Controls.Add(Me.Btn_Apply_FieldSearch)
        Me.Sp.Panel1Collapsed = True
        Me.Sp.Panel1MinSize = 0
        '
        'Sp.Panel2
        '
        Me.Sp.Panel2.Controls.Add(Me.Pg)
        Me.Sp.Panel2MinSize = 250
        Me.Sp.Size = New System.Drawing.Size(1299, 403)
        Me.Sp.SplitterDistance = 220
        Me.Sp.TabIndex = 9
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
        Me.Pg.Size = New System.Drawing.Size(1299, 403)
        Me.Pg.SQLString = Nothing
        Me.Pg.TabIndex = 8
        Me.Pg.VisibilityFieldName = False
        Me.Pg.VSVisible = False
        Me.Pg.Xml = Nothing
        '
        'PolyList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1299, 442)
        Me.Controls.Add(Me.Sp)
        Me.Controls.Add(Me.TS)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.IdSave = "PolyList"
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "PolyList"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "PolyList"
        Me.TS.ResumeLayout(False)
        Me.TS.PerformLayout()
        Me.Sp.Panel1.ResumeLayout(False)
        Me.Sp.Panel2.ResumeLayout(False)
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Sp.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TS As ToolStrip
    Friend WithEvents Btn_Cancel As ToolStripButton
    Friend WithEvents Btn_Apply As ToolStripButton
    Friend WithEvents TS_SelectField As ToolStripButton
    Friend WithEvents Btn_Apply_FieldSearch As Button
    Friend WithEvents Pg_FieldSearch As PolyGrid
    Friend WithEvents Sp As SplitContainer
    Friend WithEvents TS_Calcul As ToolStripButton
    Public WithEvents Pg As PolyGrid
    Friend WithEvents LblTitle As ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents LblAtt As ToolStripLabel
End Class
