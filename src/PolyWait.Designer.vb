<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyWait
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
        Me.LblInfos = New System.Windows.Forms.Label()
        Me.PRB = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'LblInfos
        '
        Me.LblInfos.AutoSize = True
        Me.LblInfos.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.LblInfos.Location = New System.Drawing.Point(5, 9)
        Me.LblInfos.Margin = New System.Windows.Forms.Padding(8, 0, 8, 0)
        Me.LblInfos.Name = "LblInfos"
        Me.LblInfos.Size = New System.Drawing.Size(159, 20)
        Me.LblInfos.TabIndex = 0
        Me.LblInfos.Text = "Veuillez Patientez...."
        '
        'PRB
        '
        Me.PRB.Location = New System.Drawing.Point(5, 46)
        Me.PRB.Name = "PRB"
        Me.PRB.Size = New System.Drawing.Size(567, 23)
        Me.PRB.Step = 5
        Me.PRB.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PRB.TabIndex = 1
        '
        'PolyWait
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 81)
        Me.ControlBox = False
        Me.Controls.Add(Me.PRB)
        Me.Controls.Add(Me.LblInfos)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Margin = New System.Windows.Forms.Padding(8, 6, 8, 6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PolyWait"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Séquoia PX.NET"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblInfos As Label
    Friend WithEvents PRB As ProgressBar
End Class
