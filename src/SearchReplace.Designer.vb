<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SearchReplace
    Inherits System.Windows.Forms.Form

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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtSearch = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtReplace = New System.Windows.Forms.TextBox()
        Me.BtnNext = New System.Windows.Forms.Button()
        Me.BtnReplace = New System.Windows.Forms.Button()
        Me.BtnCancelReplace = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Rechercher :"
        '
        'TxtSearch
        '
        Me.TxtSearch.Location = New System.Drawing.Point(100, 12)
        Me.TxtSearch.Name = "TxtSearch"
        Me.TxtSearch.Size = New System.Drawing.Size(220, 20)
        Me.TxtSearch.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Remplacer par :"
        '
        'TxtReplace
        '
        Me.TxtReplace.Location = New System.Drawing.Point(100, 38)
        Me.TxtReplace.Name = "TxtReplace"
        Me.TxtReplace.Size = New System.Drawing.Size(220, 20)
        Me.TxtReplace.TabIndex = 3
        '
        'BtnNext
        '
        Me.BtnNext.Location = New System.Drawing.Point(12, 68)
        Me.BtnNext.Name = "BtnNext"
        Me.BtnNext.Size = New System.Drawing.Size(72, 26)
        Me.BtnNext.TabIndex = 4
        Me.BtnNext.Text = "Suivant"
        Me.BtnNext.UseVisualStyleBackColor = True
        '
        'BtnReplace
        '
        Me.BtnReplace.Location = New System.Drawing.Point(90, 68)
        Me.BtnReplace.Name = "BtnReplace"
        Me.BtnReplace.Size = New System.Drawing.Size(72, 26)
        Me.BtnReplace.TabIndex = 5
        Me.BtnReplace.Text = "Remplacer"
        Me.BtnReplace.UseVisualStyleBackColor = True
        '
        'BtnCancelReplace
        '
        Me.BtnCancelReplace.Location = New System.Drawing.Point(168, 68)
        Me.BtnCancelReplace.Name = "BtnCancelReplace"
        Me.BtnCancelReplace.Size = New System.Drawing.Size(74, 26)
        Me.BtnCancelReplace.TabIndex = 6
        Me.BtnCancelReplace.Text = "Rétablir"
        Me.BtnCancelReplace.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Location = New System.Drawing.Point(248, 68)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(72, 26)
        Me.BtnClose.TabIndex = 7
        Me.BtnClose.Text = "Fermer"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'SearchReplace
        '
        Me.AcceptButton = Me.BtnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnClose
        Me.ClientSize = New System.Drawing.Size(334, 106)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnCancelReplace)
        Me.Controls.Add(Me.BtnReplace)
        Me.Controls.Add(Me.BtnNext)
        Me.Controls.Add(Me.TxtReplace)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtSearch)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SearchReplace"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Recherche & Remplace"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents TxtSearch As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtReplace As TextBox
    Friend WithEvents BtnNext As Button
    Friend WithEvents BtnReplace As Button
    Friend WithEvents BtnCancelReplace As Button
    Friend WithEvents BtnClose As Button
End Class
