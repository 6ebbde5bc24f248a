<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlashCB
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
        Label1 = New Label()
        Txt_CB = New TextBox()
        Lbl_Infos = New Label()
        Label2 = New Label()
        Txt_Qte = New TextBox()
        Button1 = New Button()
        Button2 = New Button()
        Button3 = New Button()
        Button4 = New Button()
        Button5 = New Button()
        Button6 = New Button()
        Button7 = New Button()
        Button8 = New Button()
        Button9 = New Button()
        Button10 = New Button()
        Button11 = New Button()
        Button12 = New Button()
        Button13 = New Button()
        PnlQty = New Panel()
        Button14 = New Button()
        BtnCancel = New Button()
        Txt_CB0 = New TextBox()
        Label3 = New Label()
        LblCB0 = New Label()
        Pnl1 = New Panel()
        Pnl2 = New Panel()
        Pnl3 = New Panel()
        Lbl_Qte_Infos = New Label()
        PnlQty.SuspendLayout()
        Pnl1.SuspendLayout()
        Pnl2.SuspendLayout()
        Pnl3.SuspendLayout()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label1.Location = New Point(5, 9)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(98, 65)
        Label1.TabIndex = 0
        Label1.Text = "Badgez votre Code barre : "
        ' 
        ' Txt_CB
        ' 
        Txt_CB.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Txt_CB.Location = New Point(104, 6)
        Txt_CB.Name = "Txt_CB"
        Txt_CB.Size = New Size(415, 26)
        Txt_CB.TabIndex = 2
        ' 
        ' Lbl_Infos
        ' 
        Lbl_Infos.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Lbl_Infos.Font = New Font("Microsoft Sans Serif", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Lbl_Infos.ForeColor = Color.Blue
        Lbl_Infos.Location = New Point(104, 39)
        Lbl_Infos.Margin = New Padding(4, 0, 4, 0)
        Lbl_Infos.Name = "Lbl_Infos"
        Lbl_Infos.Size = New Size(415, 201)
        Lbl_Infos.TabIndex = 2
        Lbl_Infos.Text = "..."
        ' 
        ' Label2
        ' 
        Label2.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label2.Location = New Point(5, 9)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(92, 25)
        Label2.TabIndex = 3
        Label2.Text = "Quantité : "
        ' 
        ' Txt_Qte
        ' 
        Txt_Qte.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Txt_Qte.Font = New Font("Microsoft Sans Serif", 20F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Txt_Qte.Location = New Point(104, 6)
        Txt_Qte.Name = "Txt_Qte"
        Txt_Qte.Size = New Size(195, 38)
        Txt_Qte.TabIndex = 4
        ' 
        ' Button1
        ' 
        Button1.Location = New Point(3, 3)
        Button1.Name = "Button1"
        Button1.Size = New Size(47, 46)
        Button1.TabIndex = 5
        Button1.Text = "1"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' Button2
        ' 
        Button2.Location = New Point(56, 3)
        Button2.Name = "Button2"
        Button2.Size = New Size(47, 46)
        Button2.TabIndex = 6
        Button2.Text = "2"
        Button2.UseVisualStyleBackColor = True
        ' 
        ' Button3
        ' 
        Button3.Location = New Point(111, 3)
        Button3.Name = "Button3"
        Button3.Size = New Size(47, 46)
        Button3.TabIndex = 7
        Button3.Text = "3"
        Button3.UseVisualStyleBackColor = True
        ' 
        ' Button4
        ' 
        Button4.Location = New Point(111, 55)
        Button4.Name = "Button4"
        Button4.Size = New Size(47, 46)
        Button4.TabIndex = 10
        Button4.Text = "6"
        Button4.UseVisualStyleBackColor = True
        ' 
        ' Button5
        ' 
        Button5.Location = New Point(56, 55)
        Button5.Name = "Button5"
        Button5.Size = New Size(47, 46)
        Button5.TabIndex = 9
        Button5.Text = "5"
        Button5.UseVisualStyleBackColor = True
        ' 
        ' Button6
        ' 
        Button6.Location = New Point(3, 55)
        Button6.Name = "Button6"
        Button6.Size = New Size(47, 46)
        Button6.TabIndex = 8
        Button6.Text = "4"
        Button6.UseVisualStyleBackColor = True
        ' 
        ' Button7
        ' 
        Button7.Location = New Point(111, 107)
        Button7.Name = "Button7"
        Button7.Size = New Size(47, 46)
        Button7.TabIndex = 13
        Button7.Text = "9"
        Button7.UseVisualStyleBackColor = True
        ' 
        ' Button8
        ' 
        Button8.Location = New Point(56, 107)
        Button8.Name = "Button8"
        Button8.Size = New Size(47, 46)
        Button8.TabIndex = 12
        Button8.Text = "8"
        Button8.UseVisualStyleBackColor = True
        ' 
        ' Button9
        ' 
        Button9.Location = New Point(3, 107)
        Button9.Name = "Button9"
        Button9.Size = New Size(47, 46)
        Button9.TabIndex = 11
        Button9.Text = "7"
        Button9.UseVisualStyleBackColor = True
        ' 
        ' Button10
        ' 
        Button10.Location = New Point(164, 107)
        Button10.Name = "Button10"
        Button10.Size = New Size(47, 46)
        Button10.TabIndex = 18
        Button10.Text = "<"
        Button10.UseVisualStyleBackColor = True
        ' 
        ' Button11
        ' 
        Button11.Location = New Point(56, 159)
        Button11.Name = "Button11"
        Button11.Size = New Size(47, 46)
        Button11.TabIndex = 15
        Button11.Text = "."
        Button11.UseVisualStyleBackColor = True
        ' 
        ' Button12
        ' 
        Button12.Location = New Point(3, 159)
        Button12.Name = "Button12"
        Button12.Size = New Size(47, 46)
        Button12.TabIndex = 14
        Button12.Text = "0"
        Button12.UseVisualStyleBackColor = True
        ' 
        ' Button13
        ' 
        Button13.Font = New Font("Microsoft Sans Serif", 16F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button13.Image = My.Resources.Resources.Ok
        Button13.Location = New Point(164, 3)
        Button13.Name = "Button13"
        Button13.Size = New Size(47, 98)
        Button13.TabIndex = 17
        Button13.UseVisualStyleBackColor = True
        ' 
        ' PnlQty
        ' 
        PnlQty.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        PnlQty.Controls.Add(Button14)
        PnlQty.Controls.Add(BtnCancel)
        PnlQty.Controls.Add(Button1)
        PnlQty.Controls.Add(Button13)
        PnlQty.Controls.Add(Button2)
        PnlQty.Controls.Add(Button10)
        PnlQty.Controls.Add(Button3)
        PnlQty.Controls.Add(Button11)
        PnlQty.Controls.Add(Button6)
        PnlQty.Controls.Add(Button12)
        PnlQty.Controls.Add(Button5)
        PnlQty.Controls.Add(Button7)
        PnlQty.Controls.Add(Button4)
        PnlQty.Controls.Add(Button8)
        PnlQty.Controls.Add(Button9)
        PnlQty.Location = New Point(305, 6)
        PnlQty.Name = "PnlQty"
        PnlQty.Size = New Size(215, 209)
        PnlQty.TabIndex = 18
        ' 
        ' Button14
        ' 
        Button14.Location = New Point(111, 159)
        Button14.Name = "Button14"
        Button14.Size = New Size(47, 46)
        Button14.TabIndex = 16
        Button14.Text = "-"
        Button14.UseVisualStyleBackColor = True
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Font = New Font("Microsoft Sans Serif", 16F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.Location = New Point(164, 159)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(47, 46)
        BtnCancel.TabIndex = 19
        BtnCancel.UseVisualStyleBackColor = True
        ' 
        ' Txt_CB0
        ' 
        Txt_CB0.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Txt_CB0.Location = New Point(104, 12)
        Txt_CB0.Name = "Txt_CB0"
        Txt_CB0.Size = New Size(415, 26)
        Txt_CB0.TabIndex = 1
        ' 
        ' Label3
        ' 
        Label3.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label3.Location = New Point(5, 15)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(98, 55)
        Label3.TabIndex = 19
        Label3.Text = "Code Barre OF"
        ' 
        ' LblCB0
        ' 
        LblCB0.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        LblCB0.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblCB0.ForeColor = SystemColors.ControlDark
        LblCB0.Location = New Point(104, 45)
        LblCB0.Margin = New Padding(4, 0, 4, 0)
        LblCB0.Name = "LblCB0"
        LblCB0.Size = New Size(415, 25)
        LblCB0.TabIndex = 20
        ' 
        ' Pnl1
        ' 
        Pnl1.Controls.Add(Txt_CB0)
        Pnl1.Controls.Add(LblCB0)
        Pnl1.Controls.Add(Label3)
        Pnl1.Dock = DockStyle.Top
        Pnl1.Location = New Point(0, 0)
        Pnl1.Name = "Pnl1"
        Pnl1.Size = New Size(532, 83)
        Pnl1.TabIndex = 21
        ' 
        ' Pnl2
        ' 
        Pnl2.Controls.Add(Txt_CB)
        Pnl2.Controls.Add(Label1)
        Pnl2.Controls.Add(Lbl_Infos)
        Pnl2.Dock = DockStyle.Top
        Pnl2.Location = New Point(0, 83)
        Pnl2.Name = "Pnl2"
        Pnl2.Size = New Size(532, 250)
        Pnl2.TabIndex = 22
        ' 
        ' Pnl3
        ' 
        Pnl3.Controls.Add(Lbl_Qte_Infos)
        Pnl3.Controls.Add(Txt_Qte)
        Pnl3.Controls.Add(Label2)
        Pnl3.Controls.Add(PnlQty)
        Pnl3.Dock = DockStyle.Bottom
        Pnl3.Location = New Point(0, 339)
        Pnl3.Name = "Pnl3"
        Pnl3.Size = New Size(532, 226)
        Pnl3.TabIndex = 23
        ' 
        ' Lbl_Qte_Infos
        ' 
        Lbl_Qte_Infos.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Lbl_Qte_Infos.ForeColor = Color.Blue
        Lbl_Qte_Infos.Location = New Point(13, 73)
        Lbl_Qte_Infos.Margin = New Padding(4, 0, 4, 0)
        Lbl_Qte_Infos.Name = "Lbl_Qte_Infos"
        Lbl_Qte_Infos.Size = New Size(272, 144)
        Lbl_Qte_Infos.TabIndex = 19
        Lbl_Qte_Infos.Text = "..."
        ' 
        ' FlashCB
        ' 
        AutoScaleDimensions = New SizeF(9F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(532, 565)
        Controls.Add(Pnl3)
        Controls.Add(Pnl2)
        Controls.Add(Pnl1)
        Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        IdSave = "FlashCB"
        Margin = New Padding(4, 5, 4, 5)
        MaximizeBox = False
        MinimizeBox = False
        MinimumSize = New Size(200, 100)
        Name = "FlashCB"
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Text = "Flash CB For Séquoia Polymorphic'Xperience"
        TopMost = True
        PnlQty.ResumeLayout(False)
        Pnl1.ResumeLayout(False)
        Pnl1.PerformLayout()
        Pnl2.ResumeLayout(False)
        Pnl2.PerformLayout()
        Pnl3.ResumeLayout(False)
        Pnl3.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Txt_CB As TextBox
    Friend WithEvents Lbl_Infos As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Txt_Qte As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button9 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents Button12 As Button
    Friend WithEvents Button13 As Button
    Friend WithEvents PnlQty As System.Windows.Forms.Panel
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents Button14 As Button
    Friend WithEvents Txt_CB0 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents LblCB0 As Label
    Friend WithEvents Pnl1 As Panel
    Friend WithEvents Pnl2 As Panel
    Friend WithEvents Pnl3 As Panel
    Friend WithEvents Lbl_Qte_Infos As Label
End Class
