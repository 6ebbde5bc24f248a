<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyMsg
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
        TxtMessage = New Windows.Forms.TextBox()
        FL = New Windows.Forms.FlowLayoutPanel()
        BtnCancel = New Windows.Forms.Button()
        BtnNo = New Windows.Forms.Button()
        BtnOk = New Windows.Forms.Button()
        PBox = New Windows.Forms.PictureBox()
        Pnl = New Windows.Forms.Panel()
        BtnDel = New Windows.Forms.Button()
        PnlTxt = New Windows.Forms.Panel()
        TxtInput = New Windows.Forms.TextBox()
        FL.SuspendLayout()
        CType(PBox, System.ComponentModel.ISupportInitialize).BeginInit()
        PnlTxt.SuspendLayout()
        SuspendLayout()
        ' 
        ' TxtMessage
        ' 
        TxtMessage.Anchor = Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Left Or Windows.Forms.AnchorStyles.Right
        TxtMessage.BackColor = SystemColors.Control
        TxtMessage.BorderStyle = Windows.Forms.BorderStyle.None
        TxtMessage.Font = New Font("Microsoft Sans Serif", 12F)
        TxtMessage.Location = New Point(63, 10)
        TxtMessage.Margin = New Padding(2)
        TxtMessage.Multiline = True
        TxtMessage.Name = "TxtMessage"
        TxtMessage.ReadOnly = True
        TxtMessage.ScrollBars = Windows.Forms.ScrollBars.Both
        TxtMessage.Size = New Size(897, 145)
        TxtMessage.TabIndex = 19
        TxtMessage.TabStop = False
        TxtMessage.TextAlign = HorizontalAlignment.Center
        ' 
        ' FL
        ' 
        FL.Anchor = Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Right
        FL.Controls.Add(BtnCancel)
        FL.Controls.Add(BtnNo)
        FL.Controls.Add(BtnOk)
        FL.FlowDirection = Windows.Forms.FlowDirection.RightToLeft
        FL.Location = New Point(566, 214)
        FL.Margin = New Padding(2)
        FL.Name = "FL"
        FL.Size = New Size(395, 56)
        FL.TabIndex = 20
        ' 
        ' BtnCancel
        ' 
        BtnCancel.DialogResult = Windows.Forms.DialogResult.Cancel
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(295, 5)
        BtnCancel.Margin = New Padding(4, 5, 4, 5)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(96, 48)
        BtnCancel.TabIndex = 22
        BtnCancel.Text = "Annuler"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = True
        BtnCancel.Visible = False
        ' 
        ' BtnNo
        ' 
        BtnNo.DialogResult = Windows.Forms.DialogResult.No
        BtnNo.Image = My.Resources.Resources.No
        BtnNo.ImageAlign = ContentAlignment.MiddleLeft
        BtnNo.Location = New Point(157, 5)
        BtnNo.Margin = New Padding(4, 5, 4, 5)
        BtnNo.Name = "BtnNo"
        BtnNo.Size = New Size(130, 48)
        BtnNo.TabIndex = 21
        BtnNo.Text = "Non"
        BtnNo.TextAlign = ContentAlignment.MiddleRight
        BtnNo.UseVisualStyleBackColor = True
        BtnNo.Visible = False
        ' 
        ' BtnOk
        ' 
        BtnOk.DialogResult = Windows.Forms.DialogResult.Yes
        BtnOk.Image = My.Resources.Resources.Ok
        BtnOk.ImageAlign = ContentAlignment.MiddleLeft
        BtnOk.Location = New Point(19, 5)
        BtnOk.Margin = New Padding(4, 5, 4, 5)
        BtnOk.Name = "BtnOk"
        BtnOk.Size = New Size(130, 48)
        BtnOk.TabIndex = 20
        BtnOk.Text = "Oui"
        BtnOk.TextAlign = ContentAlignment.MiddleRight
        BtnOk.UseVisualStyleBackColor = True
        BtnOk.Visible = False
        ' 
        ' PBox
        ' 
        PBox.Location = New Point(11, 10)
        PBox.Margin = New Padding(2)
        PBox.Name = "PBox"
        PBox.Size = New Size(48, 48)
        PBox.TabIndex = 21
        PBox.TabStop = False
        ' 
        ' Pnl
        ' 
        Pnl.Anchor = Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Left Or Windows.Forms.AnchorStyles.Right
        Pnl.Location = New Point(11, 214)
        Pnl.Name = "Pnl"
        Pnl.Size = New Size(550, 56)
        Pnl.TabIndex = 22
        ' 
        ' BtnDel
        ' 
        BtnDel.Dock = Windows.Forms.DockStyle.Right
        BtnDel.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Bold)
        BtnDel.Location = New Point(912, 0)
        BtnDel.Name = "BtnDel"
        BtnDel.Size = New Size(34, 34)
        BtnDel.TabIndex = 25
        BtnDel.TabStop = False
        BtnDel.Text = "<"
        BtnDel.UseVisualStyleBackColor = True
        ' 
        ' PnlTxt
        ' 
        PnlTxt.Controls.Add(TxtInput)
        PnlTxt.Controls.Add(BtnDel)
        PnlTxt.Location = New Point(11, 160)
        PnlTxt.Name = "PnlTxt"
        PnlTxt.Size = New Size(946, 34)
        PnlTxt.TabIndex = 0
        ' 
        ' TxtInput
        ' 
        TxtInput.Dock = DockStyle.Fill
        TxtInput.Font = New Font("Microsoft Sans Serif", 14F)
        TxtInput.Location = New Point(0, 0)
        TxtInput.Margin = New Padding(2)
        TxtInput.Name = "TxtInput"
        TxtInput.Size = New Size(912, 29)
        TxtInput.TabIndex = 24
        ' 
        ' PolyMsg
        ' 
        AutoScaleDimensions = New SizeF(8F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(972, 281)
        ControlBox = False
        Controls.Add(PnlTxt)
        Controls.Add(Pnl)
        Controls.Add(PBox)
        Controls.Add(FL)
        Controls.Add(TxtMessage)
        Font = New Font("Microsoft Sans Serif", 10F)
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        IdSave = "PolyMsg"
        KeyPreview = True
        Margin = New Padding(3, 4, 3, 4)
        MaximizeBox = False
        MinimizeBox = False
        Name = "PolyMsg"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "PolyMsg"
        FL.ResumeLayout(False)
        CType(PBox, System.ComponentModel.ISupportInitialize).EndInit()
        PnlTxt.ResumeLayout(False)
        PnlTxt.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnOk As Button
    Friend WithEvents BtnNo As Button
    Friend WithEvents TxtMessage As TextBox
    Friend WithEvents FL As FlowLayoutPanel
    Friend WithEvents PBox As PictureBox
    Friend WithEvents Pnl As Panel
    Friend WithEvents BtnDel As Button
    Friend WithEvents PnlTxt As Panel
    Friend WithEvents TxtInput As TextBox
    Friend WithEvents Pkp As PolyKeyBoardPave
End Class
