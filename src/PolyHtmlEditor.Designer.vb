<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyHtmlEditor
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

    'Requise par le concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(PolyHtmlEditor))
        TS = New ToolStrip()
        TSUndo = New ToolStripButton()
        TSRedo = New ToolStripButton()
        ToolStripSeparator1 = New ToolStripSeparator()
        TSCut = New ToolStripButton()
        TSCopy = New ToolStripButton()
        TSPaste = New ToolStripButton()
        ToolStripSeparator2 = New ToolStripSeparator()
        CBFonts = New ToolStripComboBox()
        CBSize = New ToolStripComboBox()
        TSSizeMore = New ToolStripButton()
        TSSizeMinus = New ToolStripButton()
        TSBold = New ToolStripButton()
        TSItalic = New ToolStripButton()
        TSUnderline = New ToolStripButton()
        TSColor = New ToolStripButton()
        TSLeftAlign = New ToolStripButton()
        TSCenterAlign = New ToolStripButton()
        TSRightAlign = New ToolStripButton()
        TSCancel = New ToolStripButton()
        TSOk = New ToolStripButton()
        TSJutifyAlign = New ToolStripButton()
        TSSave = New ToolStripButton()
        TSOpen = New ToolStripButton()
        Wb = New Microsoft.Web.WebView2.WinForms.WebView2()
        TS.SuspendLayout()
        CType(Wb, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' TS
        ' 
        TS.BackColor = SystemColors.Control
        TS.ImageScalingSize = New Size(32, 32)
        TS.Items.AddRange(New ToolStripItem() {TSUndo, TSRedo, ToolStripSeparator1, TSCut, TSCopy, TSPaste, ToolStripSeparator2, CBFonts, CBSize, TSSizeMore, TSSizeMinus, TSBold, TSItalic, TSUnderline, TSColor, TSLeftAlign, TSCenterAlign, TSRightAlign, TSCancel, TSOk, TSJutifyAlign, TSSave, TSOpen})
        TS.Location = New Point(0, 0)
        TS.Name = "TS"
        TS.Padding = New Padding(0)
        TS.Size = New Size(1280, 39)
        TS.TabIndex = 7
        TS.Text = "ToolStrip1"
        ' 
        ' TSUndo
        ' 
        TSUndo.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSUndo.Image = My.Resources.Resources.Undo
        TSUndo.ImageTransparentColor = Color.Magenta
        TSUndo.Name = "TSUndo"
        TSUndo.Size = New Size(36, 36)
        TSUndo.Text = "ToolStripButton12"
        ' 
        ' TSRedo
        ' 
        TSRedo.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSRedo.Image = My.Resources.Resources.Redo
        TSRedo.ImageTransparentColor = Color.Magenta
        TSRedo.Name = "TSRedo"
        TSRedo.Size = New Size(36, 36)
        TSRedo.Text = "ToolStripButton13"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New Size(6, 39)
        ' 
        ' TSCut
        ' 
        TSCut.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSCut.Image = My.Resources.Resources.Cut
        TSCut.ImageTransparentColor = Color.Magenta
        TSCut.Name = "TSCut"
        TSCut.Size = New Size(36, 36)
        TSCut.Text = "ToolStripButton5"
        TSCut.ToolTipText = "Couper"
        ' 
        ' TSCopy
        ' 
        TSCopy.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSCopy.Image = My.Resources.Resources.Copy
        TSCopy.ImageTransparentColor = Color.Magenta
        TSCopy.Name = "TSCopy"
        TSCopy.Size = New Size(36, 36)
        TSCopy.Text = "ToolStripButton3"
        TSCopy.ToolTipText = "Copier"
        ' 
        ' TSPaste
        ' 
        TSPaste.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSPaste.Image = My.Resources.Resources.Paste
        TSPaste.ImageTransparentColor = Color.Magenta
        TSPaste.Name = "TSPaste"
        TSPaste.Size = New Size(36, 36)
        TSPaste.Text = "ToolStripButton4"
        TSPaste.ToolTipText = "Coller"
        ' 
        ' ToolStripSeparator2
        ' 
        ToolStripSeparator2.Name = "ToolStripSeparator2"
        ToolStripSeparator2.Size = New Size(6, 39)
        ' 
        ' CBFonts
        ' 
        CBFonts.DropDownHeight = 150
        CBFonts.DropDownStyle = ComboBoxStyle.DropDownList
        CBFonts.DropDownWidth = 120
        CBFonts.IntegralHeight = False
        CBFonts.Name = "CBFonts"
        CBFonts.Size = New Size(140, 39)
        CBFonts.ToolTipText = "Liste des polices de caractères" & vbCrLf & "présentent dans votre système."
        ' 
        ' CBSize
        ' 
        CBSize.DropDownHeight = 150
        CBSize.DropDownWidth = 50
        CBSize.IntegralHeight = False
        CBSize.Items.AddRange(New Object() {"6", "7", "8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "28", "30", "32", "36", "40", "48", "54", "60", "72"})
        CBSize.Name = "CBSize"
        CBSize.Size = New Size(87, 39)
        CBSize.ToolTipText = "Taille de la Police"
        ' 
        ' TSSizeMore
        ' 
        TSSizeMore.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSSizeMore.Image = My.Resources.Resources.Plus
        TSSizeMore.ImageTransparentColor = Color.Magenta
        TSSizeMore.Name = "TSSizeMore"
        TSSizeMore.Size = New Size(36, 36)
        TSSizeMore.Text = "ToolStripButton2"
        TSSizeMore.ToolTipText = "Agrandir la taille de la police"
        ' 
        ' TSSizeMinus
        ' 
        TSSizeMinus.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSSizeMinus.Image = My.Resources.Resources.Moins
        TSSizeMinus.ImageTransparentColor = Color.Magenta
        TSSizeMinus.Name = "TSSizeMinus"
        TSSizeMinus.Size = New Size(36, 36)
        TSSizeMinus.Text = "ToolStripButton1"
        TSSizeMinus.ToolTipText = "Réduire la taille de la police"
        ' 
        ' TSBold
        ' 
        TSBold.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSBold.Image = My.Resources.Resources.Bold
        TSBold.ImageTransparentColor = Color.Magenta
        TSBold.Name = "TSBold"
        TSBold.Size = New Size(36, 36)
        TSBold.Text = "ToolStripButton6"
        TSBold.ToolTipText = "Mettre en Gras la Sélection"
        ' 
        ' TSItalic
        ' 
        TSItalic.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSItalic.Image = My.Resources.Resources.Italic
        TSItalic.ImageTransparentColor = Color.Magenta
        TSItalic.Name = "TSItalic"
        TSItalic.Size = New Size(36, 36)
        TSItalic.Text = "ToolStripButton7"
        TSItalic.ToolTipText = "Mettre en Italique la Sélection"
        ' 
        ' TSUnderline
        ' 
        TSUnderline.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSUnderline.Image = My.Resources.Resources.Underline
        TSUnderline.ImageTransparentColor = Color.Magenta
        TSUnderline.Name = "TSUnderline"
        TSUnderline.Size = New Size(36, 36)
        TSUnderline.Text = "ToolStripButton8"
        TSUnderline.ToolTipText = "Souligné le texte sélectionné"
        ' 
        ' TSColor
        ' 
        TSColor.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSColor.Image = My.Resources.Resources.Color
        TSColor.ImageTransparentColor = Color.Magenta
        TSColor.Name = "TSColor"
        TSColor.Size = New Size(36, 36)
        TSColor.ToolTipText = "Appliquer une couleur" & vbCrLf & "à la sélection."
        ' 
        ' TSLeftAlign
        ' 
        TSLeftAlign.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSLeftAlign.Image = My.Resources.Resources.RightAlign
        TSLeftAlign.ImageTransparentColor = Color.Magenta
        TSLeftAlign.Name = "TSLeftAlign"
        TSLeftAlign.Size = New Size(36, 36)
        TSLeftAlign.Text = "ToolStripButton9"
        TSLeftAlign.ToolTipText = "Aligné le texte à gauche"
        ' 
        ' TSCenterAlign
        ' 
        TSCenterAlign.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSCenterAlign.Image = My.Resources.Resources.CenterAlign
        TSCenterAlign.ImageTransparentColor = Color.Magenta
        TSCenterAlign.Name = "TSCenterAlign"
        TSCenterAlign.Size = New Size(36, 36)
        TSCenterAlign.Text = "ToolStripButton10"
        TSCenterAlign.ToolTipText = "Aligner le texte au milieu"
        ' 
        ' TSRightAlign
        ' 
        TSRightAlign.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSRightAlign.Image = My.Resources.Resources.LeftAlign
        TSRightAlign.ImageTransparentColor = Color.Magenta
        TSRightAlign.Name = "TSRightAlign"
        TSRightAlign.Size = New Size(36, 36)
        TSRightAlign.Text = "ToolStripButton11"
        TSRightAlign.ToolTipText = "Aligner le texte à droite"
        ' 
        ' TSCancel
        ' 
        TSCancel.Alignment = ToolStripItemAlignment.Right
        TSCancel.BackColor = SystemColors.ButtonFace
        TSCancel.ForeColor = SystemColors.WindowText
        TSCancel.Image = CType(resources.GetObject("TSCancel.Image"), Image)
        TSCancel.ImageTransparentColor = Color.Magenta
        TSCancel.Name = "TSCancel"
        TSCancel.Size = New Size(109, 36)
        TSCancel.Text = "Abandonner"
        TSCancel.ToolTipText = "Quitter sans enregistrer"
        ' 
        ' TSOk
        ' 
        TSOk.Alignment = ToolStripItemAlignment.Right
        TSOk.BackColor = SystemColors.ButtonFace
        TSOk.ForeColor = SystemColors.WindowText
        TSOk.Image = CType(resources.GetObject("TSOk.Image"), Image)
        TSOk.ImageTransparentColor = Color.Magenta
        TSOk.Name = "TSOk"
        TSOk.Size = New Size(149, 36)
        TSOk.Text = "Valider (Ctrl+Entrée)"
        TSOk.ToolTipText = "Enregistrer et quitter."
        ' 
        ' TSJutifyAlign
        ' 
        TSJutifyAlign.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSJutifyAlign.Image = CType(resources.GetObject("TSJutifyAlign.Image"), Image)
        TSJutifyAlign.ImageTransparentColor = Color.Magenta
        TSJutifyAlign.Name = "TSJutifyAlign"
        TSJutifyAlign.Size = New Size(36, 36)
        TSJutifyAlign.Text = "ToolStripButton1"
        ' 
        ' TSSave
        ' 
        TSSave.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSSave.Image = My.Resources.Resources.Save
        TSSave.ImageTransparentColor = Color.Magenta
        TSSave.Name = "TSSave"
        TSSave.Size = New Size(36, 36)
        TSSave.ToolTipText = resources.GetString("TSSave.ToolTipText")
        ' 
        ' TSOpen
        ' 
        TSOpen.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSOpen.Image = My.Resources.Resources.Open
        TSOpen.ImageTransparentColor = Color.Magenta
        TSOpen.Name = "TSOpen"
        TSOpen.Size = New Size(36, 36)
        TSOpen.Text = "ToolStripButton2"
        TSOpen.ToolTipText = "Ouvre la liste des blocs de texte sauvegardés."
        ' 
        ' Wb
        ' 
        Wb.AllowExternalDrop = True
        Wb.CreationProperties = Nothing
        Wb.DefaultBackgroundColor = Color.White
        Wb.Dock = DockStyle.Fill
        Wb.Location = New Point(0, 39)
        Wb.Name = "Wb"
        Wb.Size = New Size(1280, 411)
        Wb.TabIndex = 8
        Wb.ZoomFactor = 1.0R
        ' 
        ' PolyHtmlEditor
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1280, 450)
        Controls.Add(Wb)
        Controls.Add(TS)
        Name = "PolyHtmlEditor"
        Text = "PolyHtmlEditor"
        TS.ResumeLayout(False)
        TS.PerformLayout()
        CType(Wb, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents TS As ToolStrip
    Friend WithEvents TSUndo As ToolStripButton
    Friend WithEvents TSRedo As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TSCut As ToolStripButton
    Friend WithEvents TSCopy As ToolStripButton
    Friend WithEvents TSPaste As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents CBFonts As ToolStripComboBox
    Friend WithEvents CBSize As ToolStripComboBox
    Friend WithEvents TSSizeMore As ToolStripButton
    Friend WithEvents TSSizeMinus As ToolStripButton
    Friend WithEvents TSBold As ToolStripButton
    Friend WithEvents TSItalic As ToolStripButton
    Friend WithEvents TSUnderline As ToolStripButton
    Friend WithEvents TSColor As ToolStripButton
    Friend WithEvents TSLeftAlign As ToolStripButton
    Friend WithEvents TSCenterAlign As ToolStripButton
    Friend WithEvents TSRightAlign As ToolStripButton
    Friend WithEvents TSCancel As ToolStripButton
    Friend WithEvents TSOk As ToolStripButton
    Friend WithEvents TSJutifyAlign As ToolStripButton
    Friend WithEvents TSSave As ToolStripButton
    Friend WithEvents TSOpen As ToolStripButton
    Friend WithEvents Wb As Microsoft.Web.WebView2.WinForms.WebView2
End Class
