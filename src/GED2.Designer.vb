<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class GED2
    Inherits BaseForm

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
        TS = New ToolStrip()
        TSNew = New ToolStripButton()
        TSUp = New ToolStripButton()
        TSRoot = New ToolStripButton()
        TSOpen = New ToolStripButton()
        TxtLink = New ToolStripTextBox()
        Panel1 = New Panel()
        TS.SuspendLayout()
        SuspendLayout()
        ' 
        ' TS
        ' 
        TS.ImageScalingSize = New Size(36, 36)
        TS.Items.AddRange(New ToolStripItem() {TSNew, TSUp, TSRoot, TSOpen, TxtLink})
        TS.Location = New Point(0, 0)
        TS.Name = "TS"
        TS.Padding = New Padding(0, 0, 4, 0)
        TS.Size = New Size(2053, 48)
        TS.TabIndex = 0
        TS.Text = "ToolStrip1"
        ' 
        ' TSNew
        ' 
        TSNew.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSNew.Image = My.Resources.Resources._New
        TSNew.ImageTransparentColor = Color.Magenta
        TSNew.Name = "TSNew"
        TSNew.Size = New Size(58, 41)
        TSNew.Text = "Nouveau"
        ' 
        ' TSUp
        ' 
        TSUp.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSUp.Image = My.Resources.Resources.Arrow_Up
        TSUp.ImageTransparentColor = Color.Magenta
        TSUp.Name = "TSUp"
        TSUp.Size = New Size(58, 41)
        TSUp.Text = "Remonter"
        ' 
        ' TSRoot
        ' 
        TSRoot.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSRoot.Image = My.Resources.Resources.FirstPage
        TSRoot.ImageTransparentColor = Color.Magenta
        TSRoot.Name = "TSRoot"
        TSRoot.Size = New Size(58, 41)
        TSRoot.Text = "Racine"
        ' 
        ' TSOpen
        ' 
        TSOpen.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSOpen.Image = My.Resources.Resources.Open
        TSOpen.ImageTransparentColor = Color.Magenta
        TSOpen.Name = "TSOpen"
        TSOpen.Size = New Size(58, 41)
        TSOpen.Text = "Ouvrir dans l'explorateur Windows"
        ' 
        ' TxtLink
        ' 
        TxtLink.AutoSize = False
        TxtLink.Name = "TxtLink"
        TxtLink.Size = New Size(846, 47)
        ' 
        ' Panel1
        ' 
        Panel1.Dock = DockStyle.Fill
        Panel1.Location = New Point(0, 48)
        Panel1.Margin = New Padding(4, 4, 4, 4)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(2053, 1385)
        Panel1.TabIndex = 1
        ' 
        ' GED2
        ' 
        AutoScaleDimensions = New SizeF(17F, 41F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(2053, 1433)
        Controls.Add(Panel1)
        Controls.Add(TS)
        IdSave = "GED2"
        Margin = New Padding(4, 2, 4, 2)
        Name = "GED2"
        StartPosition = FormStartPosition.Manual
        Text = "GED2"
        TS.ResumeLayout(False)
        TS.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents TS As ToolStrip
    Friend WithEvents TSNew As ToolStripButton
    Friend WithEvents TSUp As ToolStripButton
    Friend WithEvents TSRoot As ToolStripButton
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TSOpen As ToolStripButton
    Friend WithEvents TxtLink As ToolStripTextBox
End Class
