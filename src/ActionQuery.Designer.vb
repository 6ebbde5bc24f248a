<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActionQuery
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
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
