<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyProg
    Inherits System.Windows.Forms.Form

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
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(PolyProg))
        Label6 = New Label()
        Tp = New ToolTip(components)
        BtnProg = New Button()
        Pg = New PolyGrid()
        BtnCancel = New Button()
        BtnApply = New Button()
        SuspendLayout()
        ' 
        ' Label6
        ' 
        Label6.Dock = DockStyle.Bottom
        Label6.ForeColor = Color.Blue
        Label6.ImageAlign = ContentAlignment.TopLeft
        Label6.Location = New Point(0, 698)
        Label6.Margin = New Padding(10, 0, 10, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(582, 55)
        Label6.TabIndex = 16
        Label6.Text = "Attention, les actions que vous programmez, ne seront exécutées que si vous avez installé le service Séquia sur le serveur."
        Label6.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' BtnProg
        ' 
        BtnProg.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        BtnProg.DialogResult = DialogResult.Abort
        BtnProg.Image = My.Resources.Resources._Stop
        BtnProg.ImageAlign = ContentAlignment.MiddleLeft
        BtnProg.Location = New Point(4, 621)
        BtnProg.Margin = New Padding(4, 5, 4, 5)
        BtnProg.Name = "BtnProg"
        BtnProg.Size = New Size(183, 72)
        BtnProg.TabIndex = 105
        BtnProg.Text = "Supprimer la programmation"
        BtnProg.TextAlign = ContentAlignment.MiddleRight
        Tp.SetToolTip(BtnProg, "En cliquant sur ce button" & vbCrLf & "vous aurez la possibilité de programmer " & vbCrLf & "votre action. Afin qu'elle se déclenche" & vbCrLf & "automatiquement à une certaine heure, " & vbCrLf & "et selon une certaine fréquence.")
        BtnProg.UseVisualStyleBackColor = True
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
        Pg.Margin = New Padding(6, 7, 6, 7)
        Pg.MaxHeightLine = -1F
        Pg.Name = "Pg"
        Pg.ParentPolyCombo = Nothing
        Pg.ParentPolyList = Nothing
        Pg.SelectedValue = Nothing
        Pg.SimpleMenu = False
        Pg.Size = New Size(582, 609)
        Pg.SQLString = Nothing
        Pg.TabIndex = 17
        Pg.VisibilityFieldName = False
        Pg.VSVisible = False
        Pg.Xml = Nothing
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnCancel.DialogResult = DialogResult.Cancel
        BtnCancel.Image = CType(resources.GetObject("BtnCancel.Image"), Image)
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(456, 621)
        BtnCancel.Margin = New Padding(4, 5, 4, 5)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(113, 72)
        BtnCancel.TabIndex = 107
        BtnCancel.Text = "Annuler"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = True
        ' 
        ' BtnApply
        ' 
        BtnApply.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnApply.DialogResult = DialogResult.OK
        BtnApply.Image = CType(resources.GetObject("BtnApply.Image"), Image)
        BtnApply.ImageAlign = ContentAlignment.MiddleLeft
        BtnApply.Location = New Point(325, 621)
        BtnApply.Margin = New Padding(4, 5, 4, 5)
        BtnApply.Name = "BtnApply"
        BtnApply.Size = New Size(120, 72)
        BtnApply.TabIndex = 106
        BtnApply.Text = "Appliquer"
        BtnApply.TextAlign = ContentAlignment.MiddleRight
        BtnApply.UseVisualStyleBackColor = True
        ' 
        ' PolyProg
        ' 
        AutoScaleMode = AutoScaleMode.None
        ClientSize = New Size(582, 753)
        Controls.Add(BtnProg)
        Controls.Add(BtnCancel)
        Controls.Add(BtnApply)
        Controls.Add(Pg)
        Controls.Add(Label6)
        Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Margin = New Padding(10, 12, 10, 12)
        MaximizeBox = False
        MaximumSize = New Size(600, 800)
        MinimumSize = New Size(600, 800)
        Name = "PolyProg"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Programmation d'une Action"
        ResumeLayout(False)
    End Sub

    Friend WithEvents Label6 As Label
    Friend WithEvents Tp As ToolTip
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents BtnProg As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnApply As Button

End Class
