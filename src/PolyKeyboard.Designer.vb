<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyKeyboard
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
        Me.components = New System.ComponentModel.Container()
        Me.Pnl = New System.Windows.Forms.Panel()
        Me.Lbl = New System.Windows.Forms.Label()
        Me.BtnClear = New System.Windows.Forms.Button()
        Me.Btn_DeleteCar = New System.Windows.Forms.Button()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.Pnl1 = New System.Windows.Forms.Panel()
        Me.ChAuto = New System.Windows.Forms.CheckBox()
        Me.ChEmpty = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Cb_Liste = New System.Windows.Forms.ComboBox()
        Me.UD_NBLine = New System.Windows.Forms.NumericUpDown()
        Me.UD_NbCol = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtList = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PkP = New Sequoia_PX_NET.PolyKeyBoardPave()
        Me.Pnl.SuspendLayout()
        Me.Pnl1.SuspendLayout()
        CType(Me.UD_NBLine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UD_NbCol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pnl
        '
        Me.Pnl.Controls.Add(Me.Lbl)
        Me.Pnl.Controls.Add(Me.BtnClear)
        Me.Pnl.Controls.Add(Me.Btn_DeleteCar)
        Me.Pnl.Controls.Add(Me.BtnOk)
        Me.Pnl.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pnl.Location = New System.Drawing.Point(0, 0)
        Me.Pnl.Margin = New System.Windows.Forms.Padding(4)
        Me.Pnl.Name = "Pnl"
        Me.Pnl.Size = New System.Drawing.Size(459, 60)
        Me.Pnl.TabIndex = 0
        '
        'Lbl
        '
        Me.Lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lbl.Font = New System.Drawing.Font("Arial Narrow", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl.Location = New System.Drawing.Point(81, 0)
        Me.Lbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl.Name = "Lbl"
        Me.Lbl.Size = New System.Drawing.Size(226, 60)
        Me.Lbl.TabIndex = 19
        Me.Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnClear
        '
        Me.BtnClear.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnClear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnClear.Location = New System.Drawing.Point(0, 0)
        Me.BtnClear.Margin = New System.Windows.Forms.Padding(5, 6, 5, 6)
        Me.BtnClear.Name = "BtnClear"
        Me.BtnClear.Size = New System.Drawing.Size(81, 60)
        Me.BtnClear.TabIndex = 18
        Me.BtnClear.Text = "Effacer"
        Me.ToolTip1.SetToolTip(Me.BtnClear, "Effacer le contenu")
        Me.BtnClear.UseVisualStyleBackColor = True
        '
        'Btn_DeleteCar
        '
        Me.Btn_DeleteCar.Dock = System.Windows.Forms.DockStyle.Right
        Me.Btn_DeleteCar.Image = My.Resources.Resources.GoBack1
        Me.Btn_DeleteCar.Location = New System.Drawing.Point(307, 0)
        Me.Btn_DeleteCar.Margin = New System.Windows.Forms.Padding(5, 6, 5, 6)
        Me.Btn_DeleteCar.Name = "Btn_DeleteCar"
        Me.Btn_DeleteCar.Size = New System.Drawing.Size(56, 60)
        Me.Btn_DeleteCar.TabIndex = 17
        Me.Btn_DeleteCar.UseVisualStyleBackColor = True
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnOk.Image = My.Resources.Resources.Ok
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(363, 0)
        Me.BtnOk.Margin = New System.Windows.Forms.Padding(5, 6, 5, 6)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(96, 60)
        Me.BtnOk.TabIndex = 16
        Me.BtnOk.Text = "Ok"
        Me.BtnOk.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'Pnl1
        '
        Me.Pnl1.Controls.Add(Me.ChAuto)
        Me.Pnl1.Controls.Add(Me.ChEmpty)
        Me.Pnl1.Controls.Add(Me.Label4)
        Me.Pnl1.Controls.Add(Me.Cb_Liste)
        Me.Pnl1.Controls.Add(Me.UD_NBLine)
        Me.Pnl1.Controls.Add(Me.UD_NbCol)
        Me.Pnl1.Controls.Add(Me.Label3)
        Me.Pnl1.Controls.Add(Me.TxtList)
        Me.Pnl1.Controls.Add(Me.Label2)
        Me.Pnl1.Controls.Add(Me.Label1)
        Me.Pnl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pnl1.Location = New System.Drawing.Point(0, 60)
        Me.Pnl1.Margin = New System.Windows.Forms.Padding(4)
        Me.Pnl1.Name = "Pnl1"
        Me.Pnl1.Size = New System.Drawing.Size(459, 132)
        Me.Pnl1.TabIndex = 1
        '
        'ChAuto
        '
        Me.ChAuto.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ChAuto.Location = New System.Drawing.Point(299, 103)
        Me.ChAuto.Margin = New System.Windows.Forms.Padding(4)
        Me.ChAuto.Name = "ChAuto"
        Me.ChAuto.Size = New System.Drawing.Size(141, 21)
        Me.ChAuto.TabIndex = 11
        Me.ChAuto.Text = "Ouverture Auto"
        Me.ChAuto.UseVisualStyleBackColor = True
        '
        'ChEmpty
        '
        Me.ChEmpty.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ChEmpty.Location = New System.Drawing.Point(299, 74)
        Me.ChEmpty.Margin = New System.Windows.Forms.Padding(4)
        Me.ChEmpty.Name = "ChEmpty"
        Me.ChEmpty.Size = New System.Drawing.Size(141, 21)
        Me.ChEmpty.TabIndex = 10
        Me.ChEmpty.Text = "Vide à l'ouverture"
        Me.ChEmpty.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 42)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Liste pré-établie"
        '
        'Cb_Liste
        '
        Me.Cb_Liste.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_Liste.FormattingEnabled = True
        Me.Cb_Liste.Items.AddRange(New Object() {"Numérique", "Alpha", "AlphaNumérique"})
        Me.Cb_Liste.Location = New System.Drawing.Point(20, 62)
        Me.Cb_Liste.Margin = New System.Windows.Forms.Padding(4)
        Me.Cb_Liste.Name = "Cb_Liste"
        Me.Cb_Liste.Size = New System.Drawing.Size(160, 24)
        Me.Cb_Liste.TabIndex = 8
        '
        'UD_NBLine
        '
        Me.UD_NBLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UD_NBLine.Location = New System.Drawing.Point(392, 42)
        Me.UD_NBLine.Margin = New System.Windows.Forms.Padding(4)
        Me.UD_NBLine.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.UD_NBLine.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UD_NBLine.Name = "UD_NBLine"
        Me.UD_NBLine.Size = New System.Drawing.Size(56, 22)
        Me.UD_NBLine.TabIndex = 6
        Me.UD_NBLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.UD_NBLine.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'UD_NbCol
        '
        Me.UD_NbCol.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UD_NbCol.Location = New System.Drawing.Point(392, 10)
        Me.UD_NbCol.Margin = New System.Windows.Forms.Padding(4)
        Me.UD_NbCol.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.UD_NbCol.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UD_NbCol.Name = "UD_NbCol"
        Me.UD_NbCol.Size = New System.Drawing.Size(56, 22)
        Me.UD_NbCol.TabIndex = 5
        Me.UD_NbCol.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.UD_NbCol.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 14)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(189, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Liste des caractères du clavier"
        '
        'TxtList
        '
        Me.TxtList.AcceptsReturn = True
        Me.TxtList.Location = New System.Drawing.Point(225, 6)
        Me.TxtList.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtList.Multiline = True
        Me.TxtList.Name = "TxtList"
        Me.TxtList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtList.Size = New System.Drawing.Size(72, 118)
        Me.TxtList.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.TxtList, "La lilste doit être séparé par des ; et chaque valeur doit être mise entre guille" &
                "ment Ex : ""1"";""2"";""3""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(301, 44)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Nb Ligne"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(301, 12)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nb Colonne"
        '
        'PkP
        '
        Me.PkP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PkP.Location = New System.Drawing.Point(0, 192)
        Me.PkP.Margin = New System.Windows.Forms.Padding(4)
        Me.PkP.Name = "PkP"
        Me.PkP.Size = New System.Drawing.Size(459, 398)
        Me.PkP.TabIndex = 2
        '
        'PolyKeyboard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(459, 590)
        Me.Controls.Add(Me.PkP)
        Me.Controls.Add(Me.Pnl1)
        Me.Controls.Add(Me.Pnl)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.IdSave = "PolyKeyboard"
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(474, 356)
        Me.Name = "PolyKeyboard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "PolyKeyboard"
        Me.Pnl.ResumeLayout(False)
        Me.Pnl1.ResumeLayout(False)
        Me.Pnl1.PerformLayout()
        CType(Me.UD_NBLine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UD_NbCol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Pnl As Panel
    Friend WithEvents BtnClear As Button
    Friend WithEvents Btn_DeleteCar As Button
    Friend WithEvents BtnOk As Button
    Friend WithEvents Pnl1 As Panel
    Friend WithEvents UD_NBLine As NumericUpDown
    Friend WithEvents UD_NbCol As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents TxtList As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Label4 As Label
    Friend WithEvents Cb_Liste As ComboBox
    Friend WithEvents Lbl As Label
    Friend WithEvents ChEmpty As CheckBox
    Friend WithEvents PkP As PolyKeyBoardPave
    Friend WithEvents ChAuto As CheckBox
End Class
