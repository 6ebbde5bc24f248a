<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PrintPlanning
    Inherits Sequoia_PX_NET.BaseForm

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
        Me.PBox = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CbPaperSize = New System.Windows.Forms.ComboBox()
        Me.Rb1 = New System.Windows.Forms.RadioButton()
        Me.RB2 = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CbPrint = New System.Windows.Forms.ComboBox()
        Me.BtnPrint = New System.Windows.Forms.Button()
        Me.LblDates = New System.Windows.Forms.Label()
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PBox
        '
        Me.PBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBox.Location = New System.Drawing.Point(13, 14)
        Me.PBox.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PBox.Name = "PBox"
        Me.PBox.Size = New System.Drawing.Size(324, 366)
        Me.PBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBox.TabIndex = 0
        Me.PBox.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(345, 123)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(147, 25)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Taille du Papier"
        '
        'CbPaperSize
        '
        Me.CbPaperSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CbPaperSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbPaperSize.FormattingEnabled = True
        Me.CbPaperSize.Items.AddRange(New Object() {"A0", "A1", "A2", "A3", "A4", "A5"})
        Me.CbPaperSize.Location = New System.Drawing.Point(352, 153)
        Me.CbPaperSize.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.CbPaperSize.Name = "CbPaperSize"
        Me.CbPaperSize.Size = New System.Drawing.Size(284, 33)
        Me.CbPaperSize.TabIndex = 2
        '
        'Rb1
        '
        Me.Rb1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Rb1.AutoSize = True
        Me.Rb1.Checked = True
        Me.Rb1.Location = New System.Drawing.Point(359, 216)
        Me.Rb1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Rb1.Name = "Rb1"
        Me.Rb1.Size = New System.Drawing.Size(94, 29)
        Me.Rb1.TabIndex = 4
        Me.Rb1.TabStop = True
        Me.Rb1.Text = "Portrait"
        Me.Rb1.UseVisualStyleBackColor = True
        '
        'RB2
        '
        Me.RB2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RB2.AutoSize = True
        Me.RB2.Location = New System.Drawing.Point(492, 216)
        Me.RB2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.RB2.Name = "RB2"
        Me.RB2.Size = New System.Drawing.Size(110, 29)
        Me.RB2.TabIndex = 5
        Me.RB2.Text = "Paysage"
        Me.RB2.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(345, 44)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(108, 25)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Imprimante"
        '
        'CbPrint
        '
        Me.CbPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CbPrint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbPrint.FormattingEnabled = True
        Me.CbPrint.Location = New System.Drawing.Point(350, 74)
        Me.CbPrint.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.CbPrint.Name = "CbPrint"
        Me.CbPrint.Size = New System.Drawing.Size(286, 33)
        Me.CbPrint.TabIndex = 10
        '
        'BtnPrint
        '
        Me.BtnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPrint.Image = My.Resources.Resources.Print
        Me.BtnPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPrint.Location = New System.Drawing.Point(350, 269)
        Me.BtnPrint.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.BtnPrint.Name = "BtnPrint"
        Me.BtnPrint.Size = New System.Drawing.Size(286, 111)
        Me.BtnPrint.TabIndex = 11
        Me.BtnPrint.Text = "Imprimer"
        Me.BtnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnPrint.UseVisualStyleBackColor = True
        '
        'LblDates
        '
        Me.LblDates.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblDates.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDates.ForeColor = System.Drawing.Color.Blue
        Me.LblDates.Location = New System.Drawing.Point(347, 14)
        Me.LblDates.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblDates.Name = "LblDates"
        Me.LblDates.Size = New System.Drawing.Size(289, 25)
        Me.LblDates.TabIndex = 12
        Me.LblDates.Text = "Période"
        '
        'PrintPlanning
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(663, 395)
        Me.Controls.Add(Me.LblDates)
        Me.Controls.Add(Me.BtnPrint)
        Me.Controls.Add(Me.CbPrint)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.RB2)
        Me.Controls.Add(Me.Rb1)
        Me.Controls.Add(Me.CbPaperSize)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PBox)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(681, 442)
        Me.Name = "PrintPlanning"
        Me.Text = "Impression du planning"
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PBox As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents CbPaperSize As ComboBox
    Friend WithEvents Rb1 As RadioButton
    Friend WithEvents RB2 As RadioButton
    Friend WithEvents Label4 As Label
    Friend WithEvents CbPrint As ComboBox
    Friend WithEvents BtnPrint As Button
    Friend WithEvents LblDates As Label
End Class
