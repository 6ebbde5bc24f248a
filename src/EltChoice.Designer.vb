<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EltChoice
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
        Label1 = New Label()
        LB = New ListBox()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label1.Location = New Point(14, 16)
        Label1.Margin = New Padding(1, 0, 1, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(466, 60)
        Label1.TabIndex = 0
        Label1.Text = "Votre sélection comporte plusieurs éléments différents." & vbCrLf & "Quel type d'éléments souhaitez-vous incorporer à votre sélection." & vbCrLf & "Vous pouvez en sélectionner plusieurs."
        ' 
        ' LB
        ' 
        LB.Font = New Font("Microsoft Sans Serif", 16F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LB.FormattingEnabled = True
        LB.ItemHeight = 25
        LB.Location = New Point(16, 85)
        LB.Margin = New Padding(1, 1, 1, 1)
        LB.Name = "LB"
        LB.SelectionMode = SelectionMode.MultiExtended
        LB.Size = New Size(464, 179)
        LB.TabIndex = 1
        ' 
        ' EltChoice
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(499, 287)
        Controls.Add(LB)
        Controls.Add(Label1)
        Margin = New Padding(1, 1, 1, 1)
        Name = "EltChoice"
        Text = "EltChoice"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents LB As ListBox
End Class
