<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActionXlsLink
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
        Label1 = New Label()
        Label2 = New Label()
        PgLink = New PolyGrid()
        PgParam = New PolyGrid()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(3, 4)
        Label1.Name = "Label1"
        Label1.Size = New Size(137, 20)
        Label1.TabIndex = 1
        Label1.Text = "Paramètres généraux"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(5, 238)
        Label2.Name = "Label2"
        Label2.Size = New Size(135, 20)
        Label2.TabIndex = 2
        Label2.Text = "Liaisons de données"
        ' 
        ' PgLink
        ' 
        PgLink.AllowDrop = True
        PgLink.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        PgLink.BackColor = SystemColors.Window
        PgLink.BorderStyle = BorderStyle.FixedSingle
        PgLink.CurrentCell = Nothing
        PgLink.CurrentDr = Nothing
        PgLink.IsComboBox = False
        PgLink.IsGrid = False
        PgLink.Location = New Point(7, 264)
        PgLink.Margin = New Padding(2, 2, 2, 2)
        PgLink.Name = "PgLink"
        PgLink.ParentPolyCombo = Nothing
        PgLink.ParentPolyList = Nothing
        PgLink.SelectedValue = Nothing
        PgLink.SimpleMenu = False
        PgLink.Size = New Size(503, 299)
        PgLink.SQLString = Nothing
        PgLink.TabIndex = 3
        PgLink.VisibilityFieldName = False
        PgLink.Xml = Nothing
        ' 
        ' PgParam
        ' 
        PgParam.AllowDrop = True
        PgParam.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        PgParam.BackColor = SystemColors.Window
        PgParam.BorderStyle = BorderStyle.FixedSingle
        PgParam.CurrentCell = Nothing
        PgParam.CurrentDr = Nothing
        PgParam.IsComboBox = False
        PgParam.IsGrid = False
        PgParam.Location = New Point(7, 29)
        PgParam.Margin = New Padding(2, 1, 2, 1)
        PgParam.Name = "PgParam"
        PgParam.ParentPolyCombo = Nothing
        PgParam.ParentPolyList = Nothing
        PgParam.SelectedValue = Nothing
        PgParam.SimpleMenu = False
        PgParam.Size = New Size(503, 208)
        PgParam.SQLString = Nothing
        PgParam.TabIndex = 0
        PgParam.VisibilityFieldName = False
        PgParam.Xml = Nothing
        ' 
        ' ActionXlsLink
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(PgLink)
        Controls.Add(Label2)
        Controls.Add(Label1)
        Controls.Add(PgParam)
        Font = New Font("Arial Narrow", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Margin = New Padding(4)
        Name = "ActionXlsLink"
        Size = New Size(513, 566)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents PgParam As PolyGrid
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents PgLink As PolyGrid
End Class
