<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActionPolymorphe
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
    components = New System.ComponentModel.Container()
    Btn_ReadOnly = New Button()
    Btn_Insert = New Button()
    Btn_Delete = New Button()
    Label1 = New Label()
    Pg = New PolyGrid()
    Btn_Export = New Button()
    SuspendLayout()
    ' 
    ' Btn_ReadOnly
    ' 
    Btn_ReadOnly.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    Btn_ReadOnly.Location = New Point(11, 661)
    Btn_ReadOnly.Name = "Btn_ReadOnly"
    Btn_ReadOnly.Size = New Size(107, 33)
    Btn_ReadOnly.TabIndex = 5
    Btn_ReadOnly.Text = "Lecture Seule"
    Btn_ReadOnly.UseVisualStyleBackColor = True
    ' 
    ' Btn_Insert
    ' 
    Btn_Insert.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    Btn_Insert.Location = New Point(124, 661)
    Btn_Insert.Name = "Btn_Insert"
    Btn_Insert.Size = New Size(81, 33)
    Btn_Insert.TabIndex = 6
    Btn_Insert.Text = "Insertion"
    Btn_Insert.UseVisualStyleBackColor = True
    ' 
    ' Btn_Delete
    ' 
    Btn_Delete.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    Btn_Delete.Location = New Point(212, 661)
    Btn_Delete.Name = "Btn_Delete"
    Btn_Delete.Size = New Size(93, 33)
    Btn_Delete.TabIndex = 7
    Btn_Delete.Text = "Suppression"
    Btn_Delete.UseVisualStyleBackColor = True
    ' 
    ' Label1
    ' 
    Label1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    Label1.AutoSize = True
    Label1.BackColor = Color.Transparent
    Label1.ForeColor = Color.Blue
    Label1.Location = New Point(7, 630)
    Label1.Name = "Label1"
    Label1.Size = New Size(146, 20)
    Label1.TabIndex = 8
    Label1.Text = "Propriété par utilisateur"
    ' 
    ' Pg
    ' 
    Pg.AllowDrop = True
    Pg.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
    Pg.BackColor = SystemColors.Window
    Pg.BorderStyle = BorderStyle.FixedSingle
    Pg.CurrentCell = Nothing
    Pg.CurrentDr = Nothing
    Pg.FixedHeightLine = -1F
    Pg.Flashing = Nothing
    Pg.HSVisible = False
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
    Pg.Size = New Size(410, 627)
    Pg.SQLString = Nothing
    Pg.TabIndex = 4
    Pg.VisibilityFieldName = False
    Pg.VSVisible = False
    Pg.Xml = Nothing
    ' 
    ' Btn_Export
    ' 
    Btn_Export.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    Btn_Export.Location = New Point(311, 661)
    Btn_Export.Name = "Btn_Export"
    Btn_Export.Size = New Size(81, 33)
    Btn_Export.TabIndex = 9
    Btn_Export.Text = "Export"
    Btn_Export.UseVisualStyleBackColor = True
    ' 
    ' ActionPolymorphe
    ' 
    AutoScaleDimensions = New SizeF(8F, 20F)
    AutoScaleMode = AutoScaleMode.Font
    Controls.Add(Btn_Export)
    Controls.Add(Label1)
    Controls.Add(Btn_Delete)
    Controls.Add(Btn_Insert)
    Controls.Add(Btn_ReadOnly)
    Controls.Add(Pg)
    Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
    Margin = New Padding(4)
    Name = "ActionPolymorphe"
    Size = New Size(410, 703)
    ResumeLayout(False)
    PerformLayout()
  End Sub
  Friend WithEvents Pg As PolyGrid
  Friend WithEvents Btn_ReadOnly As Button
  Friend WithEvents Btn_Insert As Button
  Friend WithEvents Btn_Delete As Button
  Friend WithEvents Label1 As Label
  Friend WithEvents Btn_Export As Button

End Class
