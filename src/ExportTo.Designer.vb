<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ExportTo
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
        Button1 = New Button()
        Button4 = New Button()
        Button3 = New Button()
        Button2 = New Button()
        Button5 = New Button()
        SuspendLayout()
        '
        'Button1
        '
        Button1.DialogResult = DialogResult.OK
        Button1.Image = My.Resources.Resources.Copy
        Button1.ImageAlign = ContentAlignment.TopCenter
        Button1.Location = New Point(13, 23)
        Button1.Margin = New Padding(4, 5, 4, 5)
        Button1.Name = "Button1"
        Button1.Size = New Size(100, 69)
        Button1.TabIndex = 0
        Button1.Text = "Copier"
        Button1.TextAlign = ContentAlignment.BottomCenter
        Button1.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Button4.DialogResult = DialogResult.Retry
        Button4.Image = My.Resources.Resources.Mail
        Button4.ImageAlign = ContentAlignment.TopCenter
        Button4.Location = New Point(340, 23)
        Button4.Margin = New Padding(4, 5, 4, 5)
        Button4.Name = "Button4"
        Button4.Size = New Size(100, 69)
        Button4.TabIndex = 3
        Button4.Text = "Mail"
        Button4.TextAlign = ContentAlignment.BottomCenter
        Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Button3.DialogResult = DialogResult.No
        Button3.Image = My.Resources.Resources.Save
        Button3.ImageAlign = ContentAlignment.TopCenter
        Button3.Location = New Point(231, 23)
        Button3.Margin = New Padding(4, 5, 4, 5)
        Button3.Name = "Button3"
        Button3.Size = New Size(100, 69)
        Button3.TabIndex = 2
        Button3.Text = "Enregistrer"
        Button3.TextAlign = ContentAlignment.BottomCenter
        Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Button2.DialogResult = DialogResult.Yes
        Button2.Image = My.Resources.Resources.Open1
        Button2.ImageAlign = ContentAlignment.TopCenter
        Button2.Location = New Point(122, 23)
        Button2.Margin = New Padding(4, 5, 4, 5)
        Button2.Name = "Button2"
        Button2.Size = New Size(100, 69)
        Button2.TabIndex = 1
        Button2.Text = "Ouvrir"
        Button2.TextAlign = ContentAlignment.BottomCenter
        Button2.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Button5.DialogResult = DialogResult.Cancel
        Button5.Image = My.Resources.Resources.Cancel
        Button5.ImageAlign = ContentAlignment.TopCenter
        Button5.Location = New Point(449, 23)
        Button5.Margin = New Padding(4, 5, 4, 5)
        Button5.Name = "Button5"
        Button5.Size = New Size(100, 69)
        Button5.TabIndex = 4
        Button5.Text = "Annuler"
        Button5.TextAlign = ContentAlignment.BottomCenter
        Button5.UseVisualStyleBackColor = True
        '
        'ExportTo
        '
        AutoScaleDimensions = New SizeF(9F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = Button5
        ClientSize = New Size(563, 106)
        Controls.Add(Button5)
        Controls.Add(Button4)
        Controls.Add(Button3)
        Controls.Add(Button2)
        Controls.Add(Button1)
        Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        IdSave = "ExportTo"
        Margin = New Padding(4, 5, 4, 5)
        Name = "ExportTo"
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Exportation d'un document vers..."
        ResumeLayout(False)
    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
End Class
