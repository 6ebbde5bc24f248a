<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyPivot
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
        Label3 = New Label()
        PgPDef = New PolyGrid()
        BtnCancel = New Button()
        BtnApply = New Button()
        PgP = New PolyGrid()
        Label1 = New Label()
        SuspendLayout()
        ' 
        ' Label3
        ' 
        Label3.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Label3.Location = New Point(14, 174)
        Label3.Name = "Label3"
        Label3.Size = New Size(368, 24)
        Label3.TabIndex = 4
        Label3.Text = "Liste des champs renseignables dans le PIVOT"
        ' 
        ' PgPDef
        ' 
        PgPDef.AllowDrop = True
        PgPDef.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        PgPDef.BackColor = SystemColors.Window
        PgPDef.BorderStyle = BorderStyle.FixedSingle
        PgPDef.CurrentCell = Nothing
        PgPDef.CurrentDr = Nothing
        PgPDef.Flashing = Nothing
        PgPDef.HSVisible = False
        PgPDef.IsComboBox = False
        PgPDef.IsGrid = False
        PgPDef.Location = New Point(18, 208)
        PgPDef.Margin = New Padding(2)
        PgPDef.Name = "PgPDef"
        PgPDef.ParentPolyCombo = Nothing
        PgPDef.ParentPolyList = Nothing
        PgPDef.SelectedValue = Nothing
        PgPDef.SimpleMenu = False
        PgPDef.Size = New Size(584, 151)
        PgPDef.SQLString = Nothing
        PgPDef.TabIndex = 5
        PgPDef.VisibilityFieldName = False
        PgPDef.VSVisible = False
        PgPDef.Xml = Nothing
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnCancel.BackColor = SystemColors.ButtonFace
        BtnCancel.DialogResult = DialogResult.Cancel
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(513, 375)
        BtnCancel.Margin = New Padding(3, 4, 3, 4)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(89, 38)
        BtnCancel.TabIndex = 10
        BtnCancel.Text = "Fermer"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = False
        ' 
        ' BtnApply
        ' 
        BtnApply.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnApply.BackColor = SystemColors.ButtonFace
        BtnApply.DialogResult = DialogResult.OK
        BtnApply.Image = My.Resources.Resources.Ok
        BtnApply.ImageAlign = ContentAlignment.MiddleLeft
        BtnApply.Location = New Point(402, 375)
        BtnApply.Margin = New Padding(3, 4, 3, 4)
        BtnApply.Name = "BtnApply"
        BtnApply.Size = New Size(105, 38)
        BtnApply.TabIndex = 9
        BtnApply.Text = "Appliquer"
        BtnApply.TextAlign = ContentAlignment.MiddleRight
        BtnApply.UseVisualStyleBackColor = False
        ' 
        ' PgP
        ' 
        PgP.AllowDrop = True
        PgP.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        PgP.BackColor = SystemColors.Window
        PgP.BorderStyle = BorderStyle.FixedSingle
        PgP.CurrentCell = Nothing
        PgP.CurrentDr = Nothing
        PgP.Flashing = Nothing
        PgP.HSVisible = False
        PgP.IsComboBox = False
        PgP.IsGrid = False
        PgP.Location = New Point(18, 41)
        PgP.Margin = New Padding(2)
        PgP.Name = "PgP"
        PgP.ParentPolyCombo = Nothing
        PgP.ParentPolyList = Nothing
        PgP.SelectedValue = Nothing
        PgP.SimpleMenu = False
        PgP.Size = New Size(584, 124)
        PgP.SQLString = Nothing
        PgP.TabIndex = 11
        PgP.VisibilityFieldName = False
        PgP.VSVisible = False
        PgP.Xml = Nothing
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(368, 24)
        Label1.TabIndex = 12
        Label1.Text = "Informations de liaisons de votre champ PIVOT"
        ' 
        ' PolyPivot
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(614, 416)
        Controls.Add(Label1)
        Controls.Add(PgP)
        Controls.Add(BtnCancel)
        Controls.Add(BtnApply)
        Controls.Add(PgPDef)
        Controls.Add(Label3)
        Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        Margin = New Padding(4, 5, 4, 5)
        MinimumSize = New Size(630, 455)
        Name = "PolyPivot"
        Text = "PolyPivot"
        ResumeLayout(False)
    End Sub
    Friend WithEvents Label3 As Label
    Friend WithEvents PgPDef As PolyGrid
    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnApply As Button
    Friend WithEvents PgP As PolyGrid
    Friend WithEvents Label1 As Label
End Class
