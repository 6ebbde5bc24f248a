<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyEditor
    Inherits BaseForm

    'Form écrase la méthode Dispose pour nettoyer la liste des composants.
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
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolyEditor))
    Me.TS = New System.Windows.Forms.ToolStrip()
    Me.T = New System.Windows.Forms.ToolStripButton()
    Me.TSRedo = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.TSCut = New System.Windows.Forms.ToolStripButton()
    Me.TSCopy = New System.Windows.Forms.ToolStripButton()
    Me.TSPaste = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.CBFonts = New System.Windows.Forms.ToolStripComboBox()
    Me.CBSize = New System.Windows.Forms.ToolStripComboBox()
    Me.TSSizeMore = New System.Windows.Forms.ToolStripButton()
    Me.TSSizeMinus = New System.Windows.Forms.ToolStripButton()
    Me.TSBold = New System.Windows.Forms.ToolStripButton()
    Me.TSItalic = New System.Windows.Forms.ToolStripButton()
    Me.TSUnderline = New System.Windows.Forms.ToolStripButton()
    Me.TSColor = New System.Windows.Forms.ToolStripButton()
    Me.TSLeftAlign = New System.Windows.Forms.ToolStripButton()
    Me.TSCenterAlign = New System.Windows.Forms.ToolStripButton()
    Me.TSRightAlign = New System.Windows.Forms.ToolStripButton()
    Me.TSCancel = New System.Windows.Forms.ToolStripButton()
    Me.TSOk = New System.Windows.Forms.ToolStripButton()
    Me.TSJutifyAlign = New System.Windows.Forms.ToolStripButton()
    Me.TSWord = New System.Windows.Forms.ToolStripButton()
    Me.TSSave = New System.Windows.Forms.ToolStripButton()
    Me.TSOpen = New System.Windows.Forms.ToolStripButton()
    Me.TSMicroPhone = New System.Windows.Forms.ToolStripButton()
    Me.TSSound = New System.Windows.Forms.ToolStripButton()
    Me.RTB = New System.Windows.Forms.RichTextBox()
    Me.Cmnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.CmnuCut = New System.Windows.Forms.ToolStripMenuItem()
    Me.CmnuCopy = New System.Windows.Forms.ToolStripMenuItem()
    Me.CmnuPaste = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
    Me.CmnuUndo = New System.Windows.Forms.ToolStripMenuItem()
    Me.CmnuRedo = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
    Me.TSUpperLower = New System.Windows.Forms.ToolStripMenuItem()
    Me.Tps = New System.Windows.Forms.Timer(Me.components)
    Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
    Me.TS.SuspendLayout()
    Me.Cmnu.SuspendLayout()
    Me.SuspendLayout()
    '
    'TS
    '
    Me.TS.BackColor = System.Drawing.SystemColors.Control
    Me.TS.ImageScalingSize = New System.Drawing.Size(32, 32)
    Me.TS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.T, Me.TSRedo, Me.ToolStripSeparator1, Me.TSCut, Me.TSCopy, Me.TSPaste, Me.ToolStripSeparator2, Me.CBFonts, Me.CBSize, Me.TSSizeMore, Me.TSSizeMinus, Me.TSBold, Me.TSItalic, Me.TSUnderline, Me.TSColor, Me.TSLeftAlign, Me.TSCenterAlign, Me.TSRightAlign, Me.TSCancel, Me.TSOk, Me.TSJutifyAlign, Me.TSWord, Me.TSSave, Me.TSOpen, Me.TSMicroPhone, Me.TSSound})
    Me.TS.Location = New System.Drawing.Point(0, 0)
    Me.TS.Name = "TS"
    Me.TS.Padding = New System.Windows.Forms.Padding(0)
    Me.TS.Size = New System.Drawing.Size(1241, 39)
    Me.TS.TabIndex = 6
    Me.TS.Text = "ToolStrip1"
    '
    'T
    '
    Me.T.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.T.Image = My.Resources.Resources.Undo
    Me.T.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.T.Name = "T"
    Me.T.Size = New System.Drawing.Size(36, 36)
    Me.T.Text = "ToolStripButton12"
    '
    'TSRedo
    '
    Me.TSRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSRedo.Image = My.Resources.Resources.Redo
    Me.TSRedo.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSRedo.Name = "TSRedo"
    Me.TSRedo.Size = New System.Drawing.Size(36, 36)
    Me.TSRedo.Text = "ToolStripButton13"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
    '
    'TSCut
    '
    Me.TSCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSCut.Image = My.Resources.Resources.Cut
    Me.TSCut.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSCut.Name = "TSCut"
    Me.TSCut.Size = New System.Drawing.Size(36, 36)
    Me.TSCut.Text = "ToolStripButton5"
    Me.TSCut.ToolTipText = "Couper"
    '
    'TSCopy
    '
    Me.TSCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSCopy.Image = My.Resources.Resources.Copy
    Me.TSCopy.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSCopy.Name = "TSCopy"
    Me.TSCopy.Size = New System.Drawing.Size(36, 36)
    Me.TSCopy.Text = "ToolStripButton3"
    Me.TSCopy.ToolTipText = "Copier"
    '
    'TSPaste
    '
    Me.TSPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSPaste.Image = My.Resources.Resources.Paste
    Me.TSPaste.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSPaste.Name = "TSPaste"
    Me.TSPaste.Size = New System.Drawing.Size(36, 36)
    Me.TSPaste.Text = "ToolStripButton4"
    Me.TSPaste.ToolTipText = "Coller"
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
    '
    'CBFonts
    '
    Me.CBFonts.DropDownHeight = 150
    Me.CBFonts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.CBFonts.DropDownWidth = 120
    Me.CBFonts.IntegralHeight = False
    Me.CBFonts.Name = "CBFonts"
    Me.CBFonts.Size = New System.Drawing.Size(140, 39)
    Me.CBFonts.ToolTipText = "Liste des polices de caractères" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "présentent dans votre système."
    '
    'CBSize
    '
    Me.CBSize.DropDownHeight = 150
    Me.CBSize.DropDownWidth = 50
    Me.CBSize.IntegralHeight = False
    Me.CBSize.Items.AddRange(New Object() {"6", "7", "8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "28", "30", "32", "36", "40", "48", "54", "60", "72"})
    Me.CBSize.Name = "CBSize"
    Me.CBSize.Size = New System.Drawing.Size(87, 39)
    Me.CBSize.ToolTipText = "Taille de la Police"
    '
    'TSSizeMore
    '
    Me.TSSizeMore.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSSizeMore.Image = My.Resources.Resources.Plus
    Me.TSSizeMore.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSSizeMore.Name = "TSSizeMore"
    Me.TSSizeMore.Size = New System.Drawing.Size(36, 36)
    Me.TSSizeMore.Text = "ToolStripButton2"
    Me.TSSizeMore.ToolTipText = "Agrandir la taille de la police"
    '
    'TSSizeMinus
    '
    Me.TSSizeMinus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSSizeMinus.Image = My.Resources.Resources.Moins
    Me.TSSizeMinus.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSSizeMinus.Name = "TSSizeMinus"
    Me.TSSizeMinus.Size = New System.Drawing.Size(36, 36)
    Me.TSSizeMinus.Text = "ToolStripButton1"
    Me.TSSizeMinus.ToolTipText = "Réduire la taille de la police"
    '
    'TSBold
    '
    Me.TSBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSBold.Image = My.Resources.Resources.Bold
    Me.TSBold.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSBold.Name = "TSBold"
    Me.TSBold.Size = New System.Drawing.Size(36, 36)
    Me.TSBold.Text = "ToolStripButton6"
    Me.TSBold.ToolTipText = "Mettre en Gras la Sélection"
    '
    'TSItalic
    '
    Me.TSItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSItalic.Image = My.Resources.Resources.Italic
    Me.TSItalic.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSItalic.Name = "TSItalic"
    Me.TSItalic.Size = New System.Drawing.Size(36, 36)
    Me.TSItalic.Text = "ToolStripButton7"
    Me.TSItalic.ToolTipText = "Mettre en Italique la Sélection"
    '
    'TSUnderline
    '
    Me.TSUnderline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSUnderline.Image = My.Resources.Resources.Underline
    Me.TSUnderline.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSUnderline.Name = "TSUnderline"
    Me.TSUnderline.Size = New System.Drawing.Size(36, 36)
    Me.TSUnderline.Text = "ToolStripButton8"
    Me.TSUnderline.ToolTipText = "Souligné le texte sélectionné"
    '
    'TSColor
    '
    Me.TSColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSColor.Image = My.Resources.Resources.Color
    Me.TSColor.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSColor.Name = "TSColor"
    Me.TSColor.Size = New System.Drawing.Size(36, 36)
    Me.TSColor.ToolTipText = "Appliquer une couleur" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "à la sélection."
    '
    'TSLeftAlign
    '
    Me.TSLeftAlign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSLeftAlign.Image = My.Resources.Resources.RightAlign
    Me.TSLeftAlign.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSLeftAlign.Name = "TSLeftAlign"
    Me.TSLeftAlign.Size = New System.Drawing.Size(36, 36)
    Me.TSLeftAlign.Text = "ToolStripButton9"
    Me.TSLeftAlign.ToolTipText = "Aligné le texte à gauche"
    '
    'TSCenterAlign
    '
    Me.TSCenterAlign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSCenterAlign.Image = My.Resources.Resources.CenterAlign
    Me.TSCenterAlign.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSCenterAlign.Name = "TSCenterAlign"
    Me.TSCenterAlign.Size = New System.Drawing.Size(36, 36)
    Me.TSCenterAlign.Text = "ToolStripButton10"
    Me.TSCenterAlign.ToolTipText = "Aligner le texte au milieu"
    '
    'TSRightAlign
    '
    Me.TSRightAlign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSRightAlign.Image = My.Resources.Resources.LeftAlign
    Me.TSRightAlign.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSRightAlign.Name = "TSRightAlign"
    Me.TSRightAlign.Size = New System.Drawing.Size(36, 36)
    Me.TSRightAlign.Text = "ToolStripButton11"
    Me.TSRightAlign.ToolTipText = "Aligner le texte à droite"
    '
    'TSCancel
    '
    Me.TSCancel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
    Me.TSCancel.BackColor = System.Drawing.SystemColors.ButtonFace
    Me.TSCancel.ForeColor = System.Drawing.SystemColors.WindowText
    Me.TSCancel.Image = CType(resources.GetObject("TSCancel.Image"), System.Drawing.Image)
    Me.TSCancel.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSCancel.Name = "TSCancel"
    Me.TSCancel.Size = New System.Drawing.Size(109, 36)
    Me.TSCancel.Text = "Abandonner"
    Me.TSCancel.ToolTipText = "Quitter sans enregistrer"
    '
    'TSOk
    '
    Me.TSOk.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
    Me.TSOk.BackColor = System.Drawing.SystemColors.ButtonFace
    Me.TSOk.ForeColor = System.Drawing.SystemColors.WindowText
    Me.TSOk.Image = CType(resources.GetObject("TSOk.Image"), System.Drawing.Image)
    Me.TSOk.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSOk.Name = "TSOk"
    Me.TSOk.Size = New System.Drawing.Size(149, 36)
    Me.TSOk.Text = "Valider (Ctrl+Entrée)"
    Me.TSOk.ToolTipText = "Enregistrer et quitter."
    '
    'TSJutifyAlign
    '
    Me.TSJutifyAlign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSJutifyAlign.Image = CType(resources.GetObject("TSJutifyAlign.Image"), System.Drawing.Image)
    Me.TSJutifyAlign.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSJutifyAlign.Name = "TSJutifyAlign"
    Me.TSJutifyAlign.Size = New System.Drawing.Size(36, 36)
    Me.TSJutifyAlign.Text = "ToolStripButton1"
    '
    'TSWord
    '
    Me.TSWord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSWord.Image = My.Resources.Resources.Import_Export
    Me.TSWord.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSWord.Name = "TSWord"
    Me.TSWord.Size = New System.Drawing.Size(36, 36)
    Me.TSWord.Text = "Editeur Externe"
    Me.TSWord.ToolTipText = "Editeur Externe," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Vous permet d'éditer et de modifier votre texte " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dans Word (par exemple)."
    '
    'TSSave
    '
    Me.TSSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSSave.Image = My.Resources.Resources.Save
    Me.TSSave.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSSave.Name = "TSSave"
    Me.TSSave.Size = New System.Drawing.Size(36, 36)
    Me.TSSave.ToolTipText = resources.GetString("TSSave.ToolTipText")
    '
    'TSOpen
    '
    Me.TSOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSOpen.Image = My.Resources.Resources.Open
    Me.TSOpen.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSOpen.Name = "TSOpen"
    Me.TSOpen.Size = New System.Drawing.Size(36, 36)
    Me.TSOpen.Text = "ToolStripButton2"
    Me.TSOpen.ToolTipText = "Ouvre la liste des blocs de texte sauvegardés."
    '
    'TSMicroPhone
    '
    Me.TSMicroPhone.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSMicroPhone.Image = My.Resources.Resources.Microphone
    Me.TSMicroPhone.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSMicroPhone.Name = "TSMicroPhone"
    Me.TSMicroPhone.Size = New System.Drawing.Size(36, 36)
    Me.TSMicroPhone.Text = "ToolStripButton1"
    Me.TSMicroPhone.ToolTipText = "En ppuyant sur ce bouton vous activez la reconnaissance vocale."
    Me.TSMicroPhone.Visible = False
    '
    'TSSound
    '
    Me.TSSound.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSSound.Image = My.Resources.Resources.HParleur
    Me.TSSound.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSSound.Name = "TSSound"
    Me.TSSound.Size = New System.Drawing.Size(36, 36)
    Me.TSSound.Text = "ToolStripButton2"
    Me.TSSound.ToolTipText = "Ce bouton vous permet d'écouter le texte sélectonné ou tout le texte si aucune sur" &
    "brillance."
    '
    'RTB
    '
    Me.RTB.AcceptsTab = True
    Me.RTB.ContextMenuStrip = Me.Cmnu
    Me.RTB.Dock = System.Windows.Forms.DockStyle.Fill
    Me.RTB.HideSelection = False
    Me.RTB.Location = New System.Drawing.Point(0, 39)
    Me.RTB.Margin = New System.Windows.Forms.Padding(4)
    Me.RTB.Name = "RTB"
    Me.RTB.Size = New System.Drawing.Size(1241, 533)
    Me.RTB.TabIndex = 7
    Me.RTB.Text = ""
    Me.Tp.SetToolTip(Me.RTB, resources.GetString("RTB.ToolTip"))
    '
    'Cmnu
    '
    Me.Cmnu.ImageScalingSize = New System.Drawing.Size(20, 20)
    Me.Cmnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CmnuCut, Me.CmnuCopy, Me.CmnuPaste, Me.ToolStripSeparator3, Me.CmnuUndo, Me.CmnuRedo, Me.ToolStripSeparator4, Me.TSUpperLower})
    Me.Cmnu.Name = "Cmnu"
    Me.Cmnu.Size = New System.Drawing.Size(267, 172)
    '
    'CmnuCut
    '
    Me.CmnuCut.Image = CType(resources.GetObject("CmnuCut.Image"), System.Drawing.Image)
    Me.CmnuCut.Name = "CmnuCut"
    Me.CmnuCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
    Me.CmnuCut.Size = New System.Drawing.Size(266, 26)
    Me.CmnuCut.Text = "Couper"
    '
    'CmnuCopy
    '
    Me.CmnuCopy.Image = CType(resources.GetObject("CmnuCopy.Image"), System.Drawing.Image)
    Me.CmnuCopy.Name = "CmnuCopy"
    Me.CmnuCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
    Me.CmnuCopy.Size = New System.Drawing.Size(266, 26)
    Me.CmnuCopy.Text = "Copier"
    '
    'CmnuPaste
    '
    Me.CmnuPaste.Image = CType(resources.GetObject("CmnuPaste.Image"), System.Drawing.Image)
    Me.CmnuPaste.Name = "CmnuPaste"
    Me.CmnuPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
    Me.CmnuPaste.Size = New System.Drawing.Size(266, 26)
    Me.CmnuPaste.Text = "Coller"
    '
    'ToolStripSeparator3
    '
    Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
    Me.ToolStripSeparator3.Size = New System.Drawing.Size(263, 6)
    '
    'CmnuUndo
    '
    Me.CmnuUndo.Image = CType(resources.GetObject("CmnuUndo.Image"), System.Drawing.Image)
    Me.CmnuUndo.Name = "CmnuUndo"
    Me.CmnuUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
    Me.CmnuUndo.Size = New System.Drawing.Size(266, 26)
    Me.CmnuUndo.Text = "Annuler"
    '
    'CmnuRedo
    '
    Me.CmnuRedo.Image = CType(resources.GetObject("CmnuRedo.Image"), System.Drawing.Image)
    Me.CmnuRedo.Name = "CmnuRedo"
    Me.CmnuRedo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
    Me.CmnuRedo.Size = New System.Drawing.Size(266, 26)
    Me.CmnuRedo.Text = "Rétablir"
    '
    'ToolStripSeparator4
    '
    Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
    Me.ToolStripSeparator4.Size = New System.Drawing.Size(263, 6)
    '
    'TSUpperLower
    '
    Me.TSUpperLower.Name = "TSUpperLower"
    Me.TSUpperLower.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F3), System.Windows.Forms.Keys)
    Me.TSUpperLower.Size = New System.Drawing.Size(266, 26)
    Me.TSUpperLower.Text = "Majuscule/Miuscule"
    '
    'PolyEditor
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1241, 572)
    Me.Controls.Add(Me.RTB)
    Me.Controls.Add(Me.TS)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
    Me.IdSave = "RTFEditor"
    Me.Margin = New System.Windows.Forms.Padding(4)
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(1257, 611)
    Me.Name = "PolyEditor"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "Editeur de texte"
    Me.TS.ResumeLayout(False)
    Me.TS.PerformLayout()
    Me.Cmnu.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

End Sub

    Friend WithEvents TS As System.Windows.Forms.ToolStrip
    Friend WithEvents CBFonts As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents CBSize As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TSSizeMinus As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSSizeMore As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSPaste As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBold As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSItalic As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSUnderline As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSLeftAlign As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSCenterAlign As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSRightAlign As System.Windows.Forms.ToolStripButton
    Friend WithEvents T As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSOk As System.Windows.Forms.ToolStripButton
    Friend WithEvents RTB As System.Windows.Forms.RichTextBox
    Friend WithEvents TSColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Cmnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CmnuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CmnuUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmnuRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSWord As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tps As System.Windows.Forms.Timer
    Friend WithEvents TSCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSMicroPhone As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSSound As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tp As System.Windows.Forms.ToolTip
    Friend WithEvents TSJutifyAlign As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSUpperLower As System.Windows.Forms.ToolStripMenuItem
End Class
