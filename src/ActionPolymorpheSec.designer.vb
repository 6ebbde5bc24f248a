<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActionPolymorpheSec
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PgLink = New Sequoia_PX_NET.PolyGrid()
        Me.Pg = New Sequoia_PX_NET.PolyGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Btn_Delete = New System.Windows.Forms.Button()
        Me.Btn_Insert = New System.Windows.Forms.Button()
        Me.Btn_ReadOnly = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(3, 464)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(296, 24)
        Me.Label3.TabIndex = 108
        Me.Label3.Text = "Liaison avec votre polymorphe principal"
        '
        'PgLink
        '
        Me.PgLink.AllowDrop = True
        Me.PgLink.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PgLink.BackColor = System.Drawing.SystemColors.Window
        Me.PgLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PgLink.CurrentCell = Nothing
        Me.PgLink.CurrentDr = Nothing
        Me.PgLink.Flashing = Nothing
        Me.PgLink.HSVisible = False
        Me.PgLink.IsComboBox = False
        Me.PgLink.IsGrid = False
        Me.PgLink.Location = New System.Drawing.Point(5, 492)
        Me.PgLink.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.PgLink.Name = "PgLink"
        Me.PgLink.ParentPolyCombo = Nothing
        Me.PgLink.ParentPolyList = Nothing
        Me.PgLink.SelectedValue = Nothing
        Me.PgLink.SimpleMenu = False
        Me.PgLink.Size = New System.Drawing.Size(386, 141)
        Me.PgLink.SQLString = Nothing
        Me.PgLink.TabIndex = 107
        Me.PgLink.VisibilityFieldName = False
        Me.PgLink.VSVisible = False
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
        Me.Pg.Flashing = Nothing
        Me.Pg.HSVisible = False
        Me.Pg.IsComboBox = False
        Me.Pg.IsGrid = False
        Me.Pg.Location = New System.Drawing.Point(6, 3)
        Me.Pg.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Pg.Name = "Pg"
        Me.Pg.ParentPolyCombo = Nothing
        Me.Pg.ParentPolyList = Nothing
        Me.Pg.SelectedValue = Nothing
        Me.Pg.SimpleMenu = False
        Me.Pg.Size = New System.Drawing.Size(386, 385)
        Me.Pg.SQLString = Nothing
        Me.Pg.TabIndex = 109
        Me.Pg.VisibilityFieldName = False
        Me.Pg.VSVisible = False
        Me.Pg.Xml = Nothing
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(3, 397)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 24)
        Me.Label1.TabIndex = 113
        Me.Label1.Text = "Propriété par utilisateur"
        '
        'Btn_Delete
        '
        Me.Btn_Delete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Delete.Location = New System.Drawing.Point(267, 428)
        Me.Btn_Delete.Name = "Btn_Delete"
        Me.Btn_Delete.Size = New System.Drawing.Size(124, 33)
        Me.Btn_Delete.TabIndex = 112
        Me.Btn_Delete.Text = "Suppression"
        Me.Btn_Delete.UseVisualStyleBackColor = True
        '
        'Btn_Insert
        '
        Me.Btn_Insert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Insert.Location = New System.Drawing.Point(137, 428)
        Me.Btn_Insert.Name = "Btn_Insert"
        Me.Btn_Insert.Size = New System.Drawing.Size(124, 33)
        Me.Btn_Insert.TabIndex = 111
        Me.Btn_Insert.Text = "Insertion"
        Me.Btn_Insert.UseVisualStyleBackColor = True
        '
        'Btn_ReadOnly
        '
        Me.Btn_ReadOnly.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_ReadOnly.Location = New System.Drawing.Point(7, 428)
        Me.Btn_ReadOnly.Name = "Btn_ReadOnly"
        Me.Btn_ReadOnly.Size = New System.Drawing.Size(124, 33)
        Me.Btn_ReadOnly.TabIndex = 110
        Me.Btn_ReadOnly.Text = "Lecture Seule"
        Me.Btn_ReadOnly.UseVisualStyleBackColor = True
        '
        'ActionPolymorpheSec
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Btn_Delete)
        Me.Controls.Add(Me.Btn_Insert)
        Me.Controls.Add(Me.Btn_ReadOnly)
        Me.Controls.Add(Me.Pg)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PgLink)
        Me.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ActionPolymorpheSec"
        Me.Size = New System.Drawing.Size(399, 641)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PgLink As PolyGrid
    Friend WithEvents Label3 As Label
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents Label1 As Label
    Friend WithEvents Btn_Delete As Button
    Friend WithEvents Btn_Insert As Button
    Friend WithEvents Btn_ReadOnly As Button
End Class
