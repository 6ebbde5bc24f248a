<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyTrad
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
        LblWord = New Label()
        CBLang = New ComboBox()
        Label3 = New Label()
        Label4 = New Label()
        TxtTrans = New TextBox()
        BtnTrad = New Button()
        BtnOk = New Button()
        BtnCancel = New Button()
        SuspendLayout()
        ' 
        ' LblWord
        ' 
        LblWord.Dock = DockStyle.Top
        LblWord.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point)
        LblWord.Location = New Point(0, 0)
        LblWord.Margin = New Padding(1, 0, 1, 0)
        LblWord.Name = "LblWord"
        LblWord.Size = New Size(708, 87)
        LblWord.TabIndex = 99
        LblWord.Text = "..."
        LblWord.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' CBLang
        ' 
        CBLang.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        CBLang.DropDownStyle = ComboBoxStyle.DropDownList
        CBLang.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point)
        CBLang.FormattingEnabled = True
        CBLang.Location = New Point(113, 93)
        CBLang.Margin = New Padding(1)
        CBLang.Name = "CBLang"
        CBLang.Size = New Size(577, 28)
        CBLang.TabIndex = 3
        ' 
        ' Label3
        ' 
        Label3.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point)
        Label3.Location = New Point(0, 91)
        Label3.Margin = New Padding(1, 0, 1, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(100, 27)
        Label3.TabIndex = 1
        Label3.Text = "Langue"
        Label3.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label4
        ' 
        Label4.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point)
        Label4.Location = New Point(0, 133)
        Label4.Margin = New Padding(1, 0, 1, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(100, 27)
        Label4.TabIndex = 2
        Label4.Text = "Traduction"
        Label4.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' TxtTrans
        ' 
        TxtTrans.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TxtTrans.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point)
        TxtTrans.Location = New Point(113, 135)
        TxtTrans.Margin = New Padding(1)
        TxtTrans.Multiline = True
        TxtTrans.Name = "TxtTrans"
        TxtTrans.Size = New Size(577, 217)
        TxtTrans.TabIndex = 0
        ' 
        ' BtnTrad
        ' 
        BtnTrad.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnTrad.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point)
        BtnTrad.Image = My.Resources.Resources.Langue
        BtnTrad.ImageAlign = ContentAlignment.MiddleLeft
        BtnTrad.Location = New Point(140, 361)
        BtnTrad.Margin = New Padding(4, 3, 4, 3)
        BtnTrad.Name = "BtnTrad"
        BtnTrad.Size = New Size(260, 72)
        BtnTrad.TabIndex = 7
        BtnTrad.Text = "SIte de Traduction"
        BtnTrad.TextAlign = ContentAlignment.MiddleRight
        BtnTrad.UseVisualStyleBackColor = True
        ' 
        ' BtnOk
        ' 
        BtnOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnOk.DialogResult = DialogResult.OK
        BtnOk.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point)
        BtnOk.Image = My.Resources.Resources.Ok
        BtnOk.ImageAlign = ContentAlignment.MiddleLeft
        BtnOk.Location = New Point(423, 361)
        BtnOk.Margin = New Padding(4, 3, 4, 3)
        BtnOk.Name = "BtnOk"
        BtnOk.Size = New Size(139, 72)
        BtnOk.TabIndex = 8
        BtnOk.Text = "Valider"
        BtnOk.TextAlign = ContentAlignment.MiddleRight
        BtnOk.UseVisualStyleBackColor = True
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnCancel.DialogResult = DialogResult.Cancel
        BtnCancel.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point)
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(569, 361)
        BtnCancel.Margin = New Padding(4, 3, 4, 3)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(119, 72)
        BtnCancel.TabIndex = 9
        BtnCancel.Text = "Fermer"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = True
        ' 
        ' PolyTrad
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(708, 448)
        Controls.Add(BtnTrad)
        Controls.Add(BtnOk)
        Controls.Add(BtnCancel)
        Controls.Add(TxtTrans)
        Controls.Add(CBLang)
        Controls.Add(Label4)
        Controls.Add(Label3)
        Controls.Add(LblWord)
        FormBorderStyle = FormBorderStyle.FixedDialog
        IdSave = "PolyTrad"
        Margin = New Padding(1)
        MaximizeBox = False
        MinimizeBox = False
        Name = "PolyTrad"
        ShowIcon = False
        ShowInTaskbar = False
        SizeGripStyle = SizeGripStyle.Hide
        StartPosition = FormStartPosition.Manual
        Text = "Module de Traduction"
        ResumeLayout(False)
        PerformLayout()
    End Sub


    Friend WithEvents LblWord As Label
    Friend WithEvents CBLang As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents TxtTrans As System.Windows.Forms.TextBox
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnTrad As System.Windows.Forms.Button
End Class
