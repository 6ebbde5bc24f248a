<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyFormat
    Inherits BaseForm

    'Form réécrit la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        BtnCancel = New Button()
        BtnApply = New Button()
        Label1 = New Label()
        TxtFormat = New TextBox()
        Lb = New ListBox()
        Label2 = New Label()
        SuspendLayout()
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnCancel.BackColor = SystemColors.ButtonFace
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(573, 744)
        BtnCancel.Margin = New Padding(4, 5, 4, 5)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(129, 65)
        BtnCancel.TabIndex = 6
        BtnCancel.Text = "Fermer"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = False
        ' 
        ' BtnApply
        ' 
        BtnApply.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnApply.BackColor = SystemColors.ButtonFace
        BtnApply.Image = My.Resources.Resources.Ok
        BtnApply.ImageAlign = ContentAlignment.MiddleLeft
        BtnApply.Location = New Point(433, 744)
        BtnApply.Margin = New Padding(4, 5, 4, 5)
        BtnApply.Name = "BtnApply"
        BtnApply.Size = New Size(132, 65)
        BtnApply.TabIndex = 5
        BtnApply.Text = "Appliquer"
        BtnApply.TextAlign = ContentAlignment.MiddleRight
        BtnApply.UseVisualStyleBackColor = False
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(16, 14)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(204, 20)
        Label1.TabIndex = 7
        Label1.Text = "Chaine de Format de données : "
        ' 
        ' TxtFormat
        ' 
        TxtFormat.Location = New Point(235, 9)
        TxtFormat.Margin = New Padding(4, 5, 4, 5)
        TxtFormat.Name = "TxtFormat"
        TxtFormat.Size = New Size(467, 26)
        TxtFormat.TabIndex = 8
        ' 
        ' Lb
        ' 
        Lb.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Lb.FormattingEnabled = True
        Lb.Location = New Point(235, 49)
        Lb.Margin = New Padding(4, 5, 4, 5)
        Lb.Name = "Lb"
        Lb.Size = New Size(467, 684)
        Lb.TabIndex = 9
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(16, 49)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(106, 20)
        Label2.TabIndex = 10
        Label2.Text = "Format prédéfini"
        ' 
        ' PolyFormat
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(713, 822)
        Controls.Add(Label2)
        Controls.Add(Lb)
        Controls.Add(TxtFormat)
        Controls.Add(Label1)
        Controls.Add(BtnCancel)
        Controls.Add(BtnApply)
        Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        IdSave = "PolyFormat"
        Margin = New Padding(4, 5, 4, 5)
        MinimumSize = New Size(729, 861)
        Name = "PolyFormat"
        StartPosition = FormStartPosition.Manual
        Text = "PolyFormat"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnApply As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents TxtFormat As TextBox
    Friend WithEvents Lb As ListBox
    Friend WithEvents Label2 As Label
End Class
