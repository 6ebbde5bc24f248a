<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ActionPerso
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur de composants Windows
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur de composants Windows
    'Elle peut être modifiée à l'aide du Concepteur de composants Windows.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Txt_Name = New Windows.Forms.TextBox()
        Label1 = New Windows.Forms.Label()
        SuspendLayout()
        ' 
        ' Txt_Name
        ' 
        Txt_Name.Anchor = CType((((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Bottom) Or Windows.Forms.AnchorStyles.Left) Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Txt_Name.Location = New Drawing.Point(8, 39)
        Txt_Name.Margin = New Windows.Forms.Padding(4)
        Txt_Name.Name = "Txt_Name"
        Txt_Name.Size = New Drawing.Size(456, 30)
        Txt_Name.TabIndex = 7
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Drawing.Point(4, 11)
        Label1.Margin = New Windows.Forms.Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Drawing.Size(333, 24)
        Label1.TabIndex = 6
        Label1.Text = "Nom de la fonction personnalisée à exécuter"
        ' 
        ' ActionPerso
        ' 
        AutoScaleDimensions = New Drawing.SizeF(10F, 24F)
        AutoScaleMode = Windows.Forms.AutoScaleMode.Font
        Controls.Add(Txt_Name)
        Controls.Add(Label1)
        Font = New Drawing.Font("Arial Narrow", 12F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Margin = New Windows.Forms.Padding(4)
        Name = "ActionPerso"
        Size = New Drawing.Size(481, 624)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Txt_Name As Windows.Forms.TextBox
    Friend WithEvents Label1 As Windows.Forms.Label

End Class
