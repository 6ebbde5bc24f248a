<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyMenu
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
        Cmnu = New ContextMenuStrip(components)
        TSAutoHidden = New ToolStripMenuItem()
        TSMenuOnLeft = New ToolStripMenuItem()
        TSSeparator = New ToolStripSeparator()
        TSNewAction = New ToolStripMenuItem()
        TSModifyAction = New ToolStripMenuItem()
        TSNewSubMenu = New ToolStripMenuItem()
        TSDeleteAction = New ToolStripMenuItem()
        Cmnu.SuspendLayout()
        SuspendLayout()
        ' 
        ' Cmnu
        ' 
        Cmnu.Items.AddRange(New ToolStripItem() {TSAutoHidden, TSMenuOnLeft, TSSeparator, TSNewAction, TSModifyAction, TSNewSubMenu, TSDeleteAction})
        Cmnu.Name = "Cmnu"
        Cmnu.Size = New Size(240, 142)
        ' 
        ' TSAutoHidden
        ' 
        TSAutoHidden.CheckOnClick = True
        TSAutoHidden.Name = "TSAutoHidden"
        TSAutoHidden.Size = New Size(239, 22)
        TSAutoHidden.Text = "Masquer automatiquement le menu"
        ' 
        ' TSMenuOnLeft
        ' 
        TSMenuOnLeft.Name = "TSMenuOnLeft"
        TSMenuOnLeft.Size = New Size(239, 22)
        TSMenuOnLeft.Text = "Menu à gauche de l'écran"
        ' 
        ' TSSeparator
        ' 
        TSSeparator.Name = "TSSeparator"
        TSSeparator.Size = New Size(236, 6)
        ' 
        ' TSNewAction
        ' 
        TSNewAction.Name = "TSNewAction"
        TSNewAction.Size = New Size(239, 22)
        TSNewAction.Text = "Nouvelle action"
        ' 
        ' TSModifyAction
        ' 
        TSModifyAction.Name = "TSModifyAction"
        TSModifyAction.Size = New Size(239, 22)
        TSModifyAction.Text = "Modifier l'action"
        ' 
        ' TSNewSubMenu
        ' 
        TSNewSubMenu.Name = "TSNewSubMenu"
        TSNewSubMenu.Size = New Size(239, 22)
        TSNewSubMenu.Text = "Créer un sous-menu sur l'action"
        ' 
        ' TSDeleteAction
        ' 
        TSDeleteAction.Name = "TSDeleteAction"
        TSDeleteAction.Size = New Size(239, 22)
        TSDeleteAction.Text = "Supprimer l'action"
        ' 
        ' PolyMenu
        ' 
        AutoScaleMode = AutoScaleMode.None
        ContextMenuStrip = Cmnu
        Font = New Font("Arial Narrow", 9.75F)
        Name = "PolyMenu"
        Size = New Size(400, 100)
        Cmnu.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents Cmnu As ContextMenuStrip
    Public WithEvents TSAutoHidden As ToolStripMenuItem
    Friend WithEvents TSMenuOnLeft As ToolStripMenuItem
    Friend WithEvents TSSeparator As ToolStripSeparator
    Friend WithEvents TSNewAction As ToolStripMenuItem
    Friend WithEvents TSModifyAction As ToolStripMenuItem
    Friend WithEvents TSNewSubMenu As ToolStripMenuItem
    Friend WithEvents TSDeleteAction As ToolStripMenuItem

End Class
