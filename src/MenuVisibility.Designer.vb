<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuVisibility
        Inherits Sequoia_PX_NET.BaseForm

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
        BtnCancel = New Button()
        BtnOk = New Button()
        Pg = New PolyGrid()
        RBV = New RadioButton()
        RBNV = New RadioButton()
        Label1 = New Label()
        SuspendLayout()
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnCancel.BackColor = SystemColors.ButtonFace
        BtnCancel.DialogResult = DialogResult.Cancel
        BtnCancel.FlatAppearance.BorderColor = Color.White
        BtnCancel.FlatAppearance.BorderSize = 2
        BtnCancel.FlatStyle = FlatStyle.Flat
        BtnCancel.Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtnCancel.ForeColor = SystemColors.WindowText
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(825, 404)
        BtnCancel.Margin = New Padding(3, 4, 3, 4)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(113, 50)
        BtnCancel.TabIndex = 54
        BtnCancel.Text = "Fermer"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = False
        ' 
        ' BtnOk
        ' 
        BtnOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnOk.BackColor = SystemColors.ButtonFace
        BtnOk.DialogResult = DialogResult.OK
        BtnOk.FlatAppearance.BorderColor = Color.White
        BtnOk.FlatAppearance.BorderSize = 2
        BtnOk.FlatStyle = FlatStyle.Flat
        BtnOk.Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtnOk.ForeColor = SystemColors.WindowText
        BtnOk.Image = My.Resources.Resources.Ok
        BtnOk.ImageAlign = ContentAlignment.MiddleLeft
        BtnOk.Location = New Point(692, 405)
        BtnOk.Margin = New Padding(3, 4, 3, 4)
        BtnOk.Name = "BtnOk"
        BtnOk.Size = New Size(128, 49)
        BtnOk.TabIndex = 53
        BtnOk.Text = "Appliquer"
        BtnOk.TextAlign = ContentAlignment.MiddleRight
        BtnOk.UseVisualStyleBackColor = False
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
        Pg.GED = False
        Pg.HSVisible = False
        Pg.IsActionQuery = False
        Pg.IsComboBox = False
        Pg.IsGrid = False
        Pg.Location = New Point(17, 76)
        Pg.Margin = New Padding(3, 2, 3, 2)
        Pg.MaxHeightLine = -1F
        Pg.Name = "Pg"
        Pg.ParentPolyCombo = Nothing
        Pg.ParentPolyList = Nothing
        Pg.SelectedValue = Nothing
        Pg.SelectedValues = Nothing
        Pg.SimpleMenu = False
        Pg.Size = New Size(922, 313)
        Pg.SQLString = Nothing
        Pg.TabIndex = 0
        Pg.VisibilityFieldName = False
        Pg.VSVisible = False
        Pg.Xml = Nothing
        ' 
        ' RBV
        ' 
        RBV.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        RBV.AutoSize = True
        RBV.CheckAlign = ContentAlignment.MiddleRight
        RBV.Checked = True
        RBV.Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RBV.ForeColor = SystemColors.ActiveCaptionText
        RBV.Location = New Point(862, 11)
        RBV.Margin = New Padding(1)
        RBV.Name = "RBV"
        RBV.Size = New Size(77, 28)
        RBV.TabIndex = 57
        RBV.TabStop = True
        RBV.Text = "Visible"
        RBV.TextAlign = ContentAlignment.MiddleRight
        RBV.UseVisualStyleBackColor = True
        ' 
        ' RBNV
        ' 
        RBNV.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        RBNV.AutoSize = True
        RBNV.CheckAlign = ContentAlignment.MiddleRight
        RBNV.Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        RBNV.ForeColor = SystemColors.ActiveCaptionText
        RBNV.Location = New Point(827, 43)
        RBNV.Margin = New Padding(1)
        RBNV.Name = "RBNV"
        RBNV.Size = New Size(112, 28)
        RBNV.TabIndex = 58
        RBNV.Text = "Non Visible"
        RBNV.TextAlign = ContentAlignment.MiddleRight
        RBNV.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label1.Location = New Point(17, 16)
        Label1.Margin = New Padding(1, 0, 1, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(550, 48)
        Label1.TabIndex = 59
        Label1.Text = "Sélectionnez un type de comportement ci-contre que vous " & vbCrLf & "souhaitez appliquer à un groupe utilisateur (Orange) ou un utilisateur (vert)."
        ' 
        ' MenuVisibility
        ' 
        AcceptButton = BtnOk
        AutoScaleDimensions = New SizeF(8F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = BtnCancel
        ClientSize = New Size(955, 462)
        Controls.Add(Label1)
        Controls.Add(RBNV)
        Controls.Add(RBV)
        Controls.Add(Pg)
        Controls.Add(BtnCancel)
        Controls.Add(BtnOk)
        IdSave = "MenuVisibility"
        Margin = New Padding(4, 4, 4, 4)
        Name = "MenuVisibility"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Visibilité"
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnOk As Button
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents RBV As RadioButton
    Friend WithEvents RBNV As RadioButton
    Friend WithEvents Label1 As Label
End Class
