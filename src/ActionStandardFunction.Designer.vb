<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActionStandardFunction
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
        Label3 = New Label()
        PgParam = New PolyGrid()
        PgFunctions = New PolyGrid()
        Label1 = New Label()
        LblHelp = New Label()
        SuspendLayout()
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(2, 87)
        Label3.Name = "Label3"
        Label3.Size = New Size(167, 24)
        Label3.TabIndex = 112
        Label3.Text = "Paramètres de liaison"
        ' 
        ' PgParam
        ' 
        PgParam.AllowDrop = True
        PgParam.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        PgParam.BackColor = SystemColors.Window
        PgParam.BorderStyle = BorderStyle.FixedSingle
        PgParam.CurrentCell = Nothing
        PgParam.CurrentDr = Nothing
        PgParam.FixedHeightLine = -1F
        PgParam.Flashing = Nothing
        PgParam.HSVisible = False
        PgParam.IsComboBox = False
        PgParam.IsGrid = False
        PgParam.Location = New Point(5, 120)
        PgParam.Margin = New Padding(8, 9, 8, 9)
        PgParam.MaxHeightLine = -1F
        PgParam.Name = "PgParam"
        PgParam.ParentPolyCombo = Nothing
        PgParam.ParentPolyList = Nothing
        PgParam.SelectedValue = Nothing
        PgParam.SelectedValues = Nothing
        PgParam.SimpleMenu = False
        PgParam.Size = New Size(524, 376)
        PgParam.SQLString = Nothing
        PgParam.TabIndex = 111
        PgParam.VisibilityFieldName = False
        PgParam.VSVisible = False
        ' 
        ' PgFunctions
        ' 
        PgFunctions.AllowDrop = True
        PgFunctions.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        PgFunctions.BackColor = SystemColors.Window
        PgFunctions.BorderStyle = BorderStyle.FixedSingle
        PgFunctions.CurrentCell = Nothing
        PgFunctions.CurrentDr = Nothing
        PgFunctions.FixedHeightLine = -1F
        PgFunctions.Flashing = Nothing
        PgFunctions.HSVisible = False
        PgFunctions.IsComboBox = True
        PgFunctions.IsGrid = False
        PgFunctions.Location = New Point(6, 37)
        PgFunctions.Margin = New Padding(6)
        PgFunctions.MaxHeightLine = -1F
        PgFunctions.Name = "PgFunctions"
        PgFunctions.ParentPolyCombo = Nothing
        PgFunctions.ParentPolyList = Nothing
        PgFunctions.SelectedValue = Nothing
        PgFunctions.SelectedValues = Nothing
        PgFunctions.SimpleMenu = False
        PgFunctions.Size = New Size(525, 33)
        PgFunctions.SQLString = Nothing
        PgFunctions.TabIndex = 110
        PgFunctions.VisibilityFieldName = False
        PgFunctions.VSVisible = False
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(0, 7)
        Label1.Name = "Label1"
        Label1.Size = New Size(206, 24)
        Label1.TabIndex = 109
        Label1.Text = "Sélectionnez votre fonction"
        ' 
        ' LblHelp
        ' 
        LblHelp.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        LblHelp.Location = New Point(5, 505)
        LblHelp.Name = "LblHelp"
        LblHelp.Size = New Size(526, 67)
        LblHelp.TabIndex = 113
        LblHelp.Text = "..."
        ' 
        ' ActionStandardFunction
        ' 
        AutoScaleDimensions = New SizeF(10F, 24F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(LblHelp)
        Controls.Add(Label3)
        Controls.Add(PgParam)
        Controls.Add(PgFunctions)
        Controls.Add(Label1)
        Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Margin = New Padding(3, 4, 3, 4)
        Name = "ActionStandardFunction"
        Size = New Size(537, 583)
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents Label3 As Label
    Friend WithEvents PgParam As PolyGrid
    Friend WithEvents PgFunctions As PolyGrid
    Friend WithEvents Label1 As Label
    Friend WithEvents LblHelp As Label
End Class
