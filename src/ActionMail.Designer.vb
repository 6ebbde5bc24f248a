<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ActionMail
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Pg = New PolyGrid()
        SuspendLayout()
        ' 
        ' Pg
        ' 
        Pg.AllowDrop = True
        Pg.BorderStyle = BorderStyle.FixedSingle
        Pg.CurrentCell = Nothing
        Pg.CurrentDr = Nothing
        Pg.Dock = DockStyle.Fill
        Pg.IsComboBox = False
        Pg.IsGrid = False
        Pg.Location = New Point(0, 0)
        Pg.Name = "Pg"
        Pg.ParentPolyList = Nothing
        Pg.SelectedValue = Nothing
        Pg.Size = New Size(445, 655)
        Pg.TabIndex = 0
        Pg.VisibilityFieldName = False
        Pg.Xml = Nothing
        ' 
        ' ActionQuery
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(Pg)
        Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Margin = New Padding(4)
        Name = "ActionQuery"
        Size = New Size(445, 655)
        ResumeLayout(False)
    End Sub

    Friend WithEvents Pg As PolyGrid

End Class
