<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolySearch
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtSearch = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CbSearch = New System.Windows.Forms.ComboBox()
        Me.ChCase = New System.Windows.Forms.CheckBox()
        Me.ChEntire = New System.Windows.Forms.CheckBox()
        Me.BtnPrevious = New System.Windows.Forms.Button()
        Me.BtnNext = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Chaine à rechercher : "
        '
        'TxtSearch
        '
        Me.TxtSearch.Location = New System.Drawing.Point(130, 6)
        Me.TxtSearch.Name = "TxtSearch"
        Me.TxtSearch.Size = New System.Drawing.Size(315, 20)
        Me.TxtSearch.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Rechercher dans :"
        '
        'CbSearch
        '
        Me.CbSearch.FormattingEnabled = True
        Me.CbSearch.Location = New System.Drawing.Point(130, 32)
        Me.CbSearch.Name = "CbSearch"
        Me.CbSearch.Size = New System.Drawing.Size(315, 21)
        Me.CbSearch.TabIndex = 3
        '
        'ChCase
        '
        Me.ChCase.AutoSize = True
        Me.ChCase.Location = New System.Drawing.Point(130, 59)
        Me.ChCase.Name = "ChCase"
        Me.ChCase.Size = New System.Drawing.Size(117, 17)
        Me.ChCase.TabIndex = 4
        Me.ChCase.Text = "Respecter la casse"
        Me.ChCase.UseVisualStyleBackColor = True
        '
        'ChEntire
        '
        Me.ChEntire.AutoSize = True
        Me.ChEntire.Location = New System.Drawing.Point(262, 59)
        Me.ChEntire.Name = "ChEntire"
        Me.ChEntire.Size = New System.Drawing.Size(73, 17)
        Me.ChEntire.TabIndex = 5
        Me.ChEntire.Text = "Mot entier"
        Me.ChEntire.UseVisualStyleBackColor = True
        '
        'BtnPrevious
        '
        Me.BtnPrevious.Location = New System.Drawing.Point(470, 4)
        Me.BtnPrevious.Name = "BtnPrevious"
        Me.BtnPrevious.Size = New System.Drawing.Size(75, 23)
        Me.BtnPrevious.TabIndex = 6
        Me.BtnPrevious.Text = "Précédent"
        Me.BtnPrevious.UseVisualStyleBackColor = True
        '
        'BtnNext
        '
        Me.BtnNext.Location = New System.Drawing.Point(470, 30)
        Me.BtnNext.Name = "BtnNext"
        Me.BtnNext.Size = New System.Drawing.Size(75, 23)
        Me.BtnNext.TabIndex = 7
        Me.BtnNext.Text = "Suivant"
        Me.BtnNext.UseVisualStyleBackColor = True
        '
        'PolySearch
        '
        Me.AcceptButton = Me.BtnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(556, 85)
        Me.Controls.Add(Me.BtnNext)
        Me.Controls.Add(Me.BtnPrevious)
        Me.Controls.Add(Me.ChEntire)
        Me.Controls.Add(Me.ChCase)
        Me.Controls.Add(Me.CbSearch)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtSearch)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Name = "PolySearch"
        Me.Text = "Recherche de texte"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtSearch As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CbSearch As System.Windows.Forms.ComboBox
    Friend WithEvents ChCase As System.Windows.Forms.CheckBox
    Friend WithEvents ChEntire As System.Windows.Forms.CheckBox
    Friend WithEvents BtnPrevious As System.Windows.Forms.Button
    Friend WithEvents BtnNext As System.Windows.Forms.Button
End Class
