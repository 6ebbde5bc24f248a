<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolyQueryEditor2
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolyQueryEditor2))
        Me.TSResult = New System.Windows.Forms.ToolStrip()
        Me.TS_ViewResult = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSNewT = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TSNewTable = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSNewView = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSNewProc = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSNewTrigger = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSNewFunc = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSNewTableFunc = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSOpenT = New System.Windows.Forms.ToolStripButton()
        Me.TSSaveT = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.TSCutT = New System.Windows.Forms.ToolStripButton()
        Me.TSCopyT = New System.Windows.Forms.ToolStripButton()
        Me.TSPasteT = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSUndoT = New System.Windows.Forms.ToolStripButton()
        Me.TSRedoT = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSSearchT = New System.Windows.Forms.ToolStripButton()
        Me.TSSnippetsT = New System.Windows.Forms.ToolStripButton()
        Me.TSExecute = New System.Windows.Forms.ToolStripButton()
        Me.TSTest = New System.Windows.Forms.ToolStripButton()
        Me.TSTableClip = New System.Windows.Forms.ToolStripButton()
        Me.TSMark = New System.Windows.Forms.ToolStripButton()
        Me.TSDemark = New System.Windows.Forms.ToolStripButton()
        Me.TSHelp = New System.Windows.Forms.ToolStripButton()
        Me.TSCancel = New System.Windows.Forms.ToolStripButton()
        Me.TSOk = New System.Windows.Forms.ToolStripButton()
        Me.TsXml = New System.Windows.Forms.ToolStripButton()
        Me.TSParameters = New System.Windows.Forms.ToolStripButton()
        Me.BtnRecupQuery = New System.Windows.Forms.ToolStripButton()
        Me.Sst = New System.Windows.Forms.StatusStrip()
        Me.SST_Infos = New System.Windows.Forms.ToolStripStatusLabel()
        Me.St_Tps = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StOperation = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SST_Alert = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SSt_Operation = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SST_Progress = New System.Windows.Forms.ToolStripProgressBar()
        Me.SSt_LineColumn = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CmnuTc = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCloseAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TCCloseRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSClosedAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tc = New System.Windows.Forms.TabControl()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.Sp = New System.Windows.Forms.SplitContainer()
        Me.Pg = New PolyGrid()
        Me.Lbl_Pg = New System.Windows.Forms.Label()
        Me.TSResult.SuspendLayout()
        Me.Sst.SuspendLayout()
        Me.CmnuTc.SuspendLayout()
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Sp.Panel1.SuspendLayout()
        Me.Sp.Panel2.SuspendLayout()
        Me.Sp.SuspendLayout()
        Me.SuspendLayout()
        '
        'TSResult
        '
        Me.TSResult.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.TSResult.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_ViewResult, Me.ToolStripSeparator9, Me.TSNewT, Me.TSOpenT, Me.TSSaveT, Me.toolStripSeparator, Me.TSCutT, Me.TSCopyT, Me.TSPasteT, Me.toolStripSeparator7, Me.TSUndoT, Me.TSRedoT, Me.ToolStripSeparator8, Me.TSSearchT, Me.TSSnippetsT, Me.TSExecute, Me.TSTest, Me.TSTableClip, Me.TSMark, Me.TSDemark, Me.TSHelp, Me.TSCancel, Me.TSOk, Me.TsXml, Me.TSParameters, Me.BtnRecupQuery})
        Me.TSResult.Location = New System.Drawing.Point(0, 0)
        Me.TSResult.Name = "TSResult"
        Me.TSResult.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.TSResult.Size = New System.Drawing.Size(2492, 42)
        Me.TSResult.TabIndex = 5
        Me.TSResult.Text = "ToolStrip1"
        '
        'TS_ViewResult
        '
        Me.TS_ViewResult.Checked = True
        Me.TS_ViewResult.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TS_ViewResult.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TS_ViewResult.Image = CType(resources.GetObject("TS_ViewResult.Image"), System.Drawing.Image)
        Me.TS_ViewResult.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_ViewResult.Name = "TS_ViewResult"
        Me.TS_ViewResult.Size = New System.Drawing.Size(163, 36)
        Me.TS_ViewResult.Text = "Volet Résultat"
        Me.TS_ViewResult.ToolTipText = "Volet Résultat (F12)"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 42)
        '
        'TSNewT
        '
        Me.TSNewT.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSNewTable, Me.TSNewView, Me.TSNewProc, Me.TSNewTrigger, Me.TSNewFunc, Me.TSNewTableFunc})
        Me.TSNewT.Image = My.Resources.Resources.NewItem
        Me.TSNewT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSNewT.Name = "TSNewT"
        Me.TSNewT.Size = New System.Drawing.Size(165, 36)
        Me.TSNewT.Text = "Nouveau"
        Me.TSNewT.ToolTipText = "Nouvelle Requête (Ctrl+N)"
        '
        'TSNewTable
        '
        Me.TSNewTable.Image = My.Resources.Resources.BorderAll
        Me.TSNewTable.Name = "TSNewTable"
        Me.TSNewTable.Size = New System.Drawing.Size(302, 44)
        Me.TSNewTable.Text = "Table"
        '
        'TSNewView
        '
        Me.TSNewView.Image = My.Resources.Resources.Search
        Me.TSNewView.Name = "TSNewView"
        Me.TSNewView.Size = New System.Drawing.Size(302, 44)
        Me.TSNewView.Text = "Vue"
        '
        'TSNewProc
        '
        Me.TSNewProc.Image = My.Resources.Resources.Parameters
        Me.TSNewProc.Name = "TSNewProc"
        Me.TSNewProc.Size = New System.Drawing.Size(302, 44)
        Me.TSNewProc.Text = "Procédure"
        '
        'TSNewTrigger
        '
        Me.TSNewTrigger.Image = My.Resources.Resources.formule
        Me.TSNewTrigger.Name = "TSNewTrigger"
        Me.TSNewTrigger.Size = New System.Drawing.Size(302, 44)
        Me.TSNewTrigger.Text = "Trigger"
        '
        'TSNewFunc
        '
        Me.TSNewFunc.Image = My.Resources.Resources.Fonction
        Me.TSNewFunc.Name = "TSNewFunc"
        Me.TSNewFunc.Size = New System.Drawing.Size(302, 44)
        Me.TSNewFunc.Text = "Fonction"
        '
        'TSNewTableFunc
        '
        Me.TSNewTableFunc.Image = My.Resources.Resources.Fonction_Table
        Me.TSNewTableFunc.Name = "TSNewTableFunc"
        Me.TSNewTableFunc.Size = New System.Drawing.Size(302, 44)
        Me.TSNewTableFunc.Text = "Fonction Table"
        '
        'TSOpenT
        '
        Me.TSOpenT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSOpenT.Image = My.Resources.Resources.Open
        Me.TSOpenT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSOpenT.Name = "TSOpenT"
        Me.TSOpenT.Size = New System.Drawing.Size(46, 36)
        Me.TSOpenT.Text = "&Ouvrir"
        Me.TSOpenT.ToolTipText = "Ouvrir un fichier contenant une chaine SQL (Ctrl+O)"
        '
        'TSSaveT
        '
        Me.TSSaveT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSSaveT.Image = My.Resources.Resources.Save
        Me.TSSaveT.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TSSaveT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSSaveT.Name = "TSSaveT"
        Me.TSSaveT.Size = New System.Drawing.Size(46, 36)
        Me.TSSaveT.Text = "&Enregistrer"
        Me.TSSaveT.ToolTipText = "Enregistrer la chaine SQL dans un fichier (Ctrl+S)"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 42)
        '
        'TSCutT
        '
        Me.TSCutT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSCutT.Image = My.Resources.Resources.Cut
        Me.TSCutT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSCutT.Name = "TSCutT"
        Me.TSCutT.Size = New System.Drawing.Size(46, 36)
        Me.TSCutT.Text = "C&ouper"
        Me.TSCutT.ToolTipText = "Couper (Ctrl+X)"
        '
        'TSCopyT
        '
        Me.TSCopyT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSCopyT.Image = My.Resources.Resources.Copy
        Me.TSCopyT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSCopyT.Name = "TSCopyT"
        Me.TSCopyT.Size = New System.Drawing.Size(46, 36)
        Me.TSCopyT.Text = "Co&pier"
        Me.TSCopyT.ToolTipText = "Copier (Ctrl+C)"
        '
        'TSPasteT
        '
        Me.TSPasteT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSPasteT.Image = My.Resources.Resources.Paste
        Me.TSPasteT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSPasteT.Name = "TSPasteT"
        Me.TSPasteT.Size = New System.Drawing.Size(46, 36)
        Me.TSPasteT.Text = "Co&ller"
        Me.TSPasteT.ToolTipText = "Coller (Ctrl+V)"
        '
        'toolStripSeparator7
        '
        Me.toolStripSeparator7.Name = "toolStripSeparator7"
        Me.toolStripSeparator7.Size = New System.Drawing.Size(6, 42)
        '
        'TSUndoT
        '
        Me.TSUndoT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSUndoT.Enabled = False
        Me.TSUndoT.Image = My.Resources.Resources.Undo
        Me.TSUndoT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSUndoT.Name = "TSUndoT"
        Me.TSUndoT.Size = New System.Drawing.Size(46, 36)
        Me.TSUndoT.Text = "Annuler"
        Me.TSUndoT.ToolTipText = "Annuler la dernière Action (Ctrl+Z)"
        '
        'TSRedoT
        '
        Me.TSRedoT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSRedoT.Enabled = False
        Me.TSRedoT.Image = My.Resources.Resources.Redo
        Me.TSRedoT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSRedoT.Name = "TSRedoT"
        Me.TSRedoT.Size = New System.Drawing.Size(46, 36)
        Me.TSRedoT.Text = "Rétablir"
        Me.TSRedoT.ToolTipText = "Refaire la dernière action (Ctrl+Y)"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 42)
        '
        'TSSearchT
        '
        Me.TSSearchT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSSearchT.Image = CType(resources.GetObject("TSSearchT.Image"), System.Drawing.Image)
        Me.TSSearchT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSSearchT.Name = "TSSearchT"
        Me.TSSearchT.Size = New System.Drawing.Size(46, 36)
        Me.TSSearchT.Text = "ToolStripButton3"
        Me.TSSearchT.ToolTipText = "Rechercher (Ctrl+F)"
        '
        'TSSnippetsT
        '
        Me.TSSnippetsT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSSnippetsT.Image = CType(resources.GetObject("TSSnippetsT.Image"), System.Drawing.Image)
        Me.TSSnippetsT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSSnippetsT.Name = "TSSnippetsT"
        Me.TSSnippetsT.Size = New System.Drawing.Size(46, 36)
        Me.TSSnippetsT.Text = "ToolStripButton4"
        Me.TSSnippetsT.ToolTipText = "Sauvegarder la sélection active pour une réutilisation du code (accessible dans l" &
    "'éditeur en tapant \)."
        '
        'TSExecute
        '
        Me.TSExecute.Image = CType(resources.GetObject("TSExecute.Image"), System.Drawing.Image)
        Me.TSExecute.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSExecute.Name = "TSExecute"
        Me.TSExecute.Size = New System.Drawing.Size(140, 36)
        Me.TSExecute.Text = "Executer"
        Me.TSExecute.ToolTipText = "Exécuter la requête (F5)"
        '
        'TSTest
        '
        Me.TSTest.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSTest.Image = My.Resources.Resources.BlackOK
        Me.TSTest.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSTest.Name = "TSTest"
        Me.TSTest.Size = New System.Drawing.Size(46, 36)
        Me.TSTest.Text = "TSTest"
        Me.TSTest.ToolTipText = "Testez votre requête sans voir le résultat (F6)"
        '
        'TSTableClip
        '
        Me.TSTableClip.Image = CType(resources.GetObject("TSTableClip.Image"), System.Drawing.Image)
        Me.TSTableClip.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSTableClip.Name = "TSTableClip"
        Me.TSTableClip.Size = New System.Drawing.Size(202, 36)
        Me.TSTableClip.Text = "Table à partir..."
        Me.TSTableClip.ToolTipText = "Créer une table à partir des données de votre presse papier"
        '
        'TSMark
        '
        Me.TSMark.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSMark.Image = CType(resources.GetObject("TSMark.Image"), System.Drawing.Image)
        Me.TSMark.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSMark.Name = "TSMark"
        Me.TSMark.Size = New System.Drawing.Size(46, 36)
        Me.TSMark.Text = "ToolStripButton2"
        Me.TSMark.ToolTipText = "Mettre en remarque le texte sélectionné." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuye" &
    "r sur Ctrl pour entourer le texte sélectionné en remarque /*.....*/"
        '
        'TSDemark
        '
        Me.TSDemark.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSDemark.Image = CType(resources.GetObject("TSDemark.Image"), System.Drawing.Image)
        Me.TSDemark.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDemark.Name = "TSDemark"
        Me.TSDemark.Size = New System.Drawing.Size(46, 36)
        Me.TSDemark.Text = "ToolStripButton5"
        Me.TSDemark.ToolTipText = "Enlever les remarques." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur Ctrl pour enlever le texte sélectionn" &
    "é en remarque /*.....*/"
        '
        'TSHelp
        '
        Me.TSHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSHelp.Image = My.Resources.Resources.Help
        Me.TSHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSHelp.Name = "TSHelp"
        Me.TSHelp.Size = New System.Drawing.Size(46, 36)
        Me.TSHelp.Text = "&?"
        '
        'TSCancel
        '
        Me.TSCancel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSCancel.Image = My.Resources.Resources.Cancel
        Me.TSCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSCancel.Name = "TSCancel"
        Me.TSCancel.Size = New System.Drawing.Size(134, 36)
        Me.TSCancel.Text = "Annuler"
        '
        'TSOk
        '
        Me.TSOk.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSOk.Image = My.Resources.Resources.Ok
        Me.TSOk.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSOk.Name = "TSOk"
        Me.TSOk.Size = New System.Drawing.Size(122, 36)
        Me.TSOk.Text = "Valider"
        '
        'TsXml
        '
        Me.TsXml.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TsXml.Image = CType(resources.GetObject("TsXml.Image"), System.Drawing.Image)
        Me.TsXml.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsXml.Name = "TsXml"
        Me.TsXml.Size = New System.Drawing.Size(59, 36)
        Me.TsXml.Text = "Xml"
        Me.TsXml.ToolTipText = "Permet de générer un fichier Xml de votre résultat" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TSParameters
        '
        Me.TSParameters.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSParameters.Image = My.Resources.Resources.Parameters
        Me.TSParameters.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSParameters.Name = "TSParameters"
        Me.TSParameters.Size = New System.Drawing.Size(46, 36)
        Me.TSParameters.ToolTipText = "Affiche/Masque les parametres"
        '
        'BtnRecupQuery
        '
        Me.BtnRecupQuery.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnRecupQuery.Image = My.Resources.Resources.Asterisk
        Me.BtnRecupQuery.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnRecupQuery.Name = "BtnRecupQuery"
        Me.BtnRecupQuery.Size = New System.Drawing.Size(46, 36)
        Me.BtnRecupQuery.Text = "Récup"
        Me.BtnRecupQuery.ToolTipText = "Récupérer la dernière requête non exécutée"
        '
        'Sst
        '
        Me.Sst.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Sst.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Sst.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SST_Infos, Me.St_Tps, Me.StOperation, Me.SST_Alert, Me.SSt_Operation, Me.SST_Progress, Me.SSt_LineColumn})
        Me.Sst.Location = New System.Drawing.Point(0, 929)
        Me.Sst.Name = "Sst"
        Me.Sst.Padding = New System.Windows.Forms.Padding(2, 0, 32, 0)
        Me.Sst.Size = New System.Drawing.Size(2492, 63)
        Me.Sst.TabIndex = 7
        Me.Sst.Text = "StatusStrip1"
        '
        'SST_Infos
        '
        Me.SST_Infos.Name = "SST_Infos"
        Me.SST_Infos.Size = New System.Drawing.Size(2126, 53)
        Me.SST_Infos.Spring = True
        Me.SST_Infos.Text = "Polymorphe 2.0"
        Me.SST_Infos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'St_Tps
        '
        Me.St_Tps.Name = "St_Tps"
        Me.St_Tps.Size = New System.Drawing.Size(0, 53)
        '
        'StOperation
        '
        Me.StOperation.Name = "StOperation"
        Me.StOperation.Size = New System.Drawing.Size(0, 53)
        '
        'SST_Alert
        '
        Me.SST_Alert.ForeColor = System.Drawing.Color.Red
        Me.SST_Alert.Name = "SST_Alert"
        Me.SST_Alert.Size = New System.Drawing.Size(0, 53)
        '
        'SSt_Operation
        '
        Me.SSt_Operation.Name = "SSt_Operation"
        Me.SSt_Operation.Size = New System.Drawing.Size(0, 53)
        '
        'SST_Progress
        '
        Me.SST_Progress.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SST_Progress.Name = "SST_Progress"
        Me.SST_Progress.Size = New System.Drawing.Size(215, 51)
        '
        'SSt_LineColumn
        '
        Me.SSt_LineColumn.Name = "SSt_LineColumn"
        Me.SSt_LineColumn.Size = New System.Drawing.Size(113, 53)
        Me.SSt_LineColumn.Text = "Ligne :"
        '
        'CmnuTc
        '
        Me.CmnuTc.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CmnuTc.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSClose, Me.TSCloseAll, Me.TCCloseRight, Me.ToolStripSeparator10, Me.TSClosedAll})
        Me.CmnuTc.Name = "Cmnu"
        Me.CmnuTc.Size = New System.Drawing.Size(424, 162)
        '
        'TSClose
        '
        Me.TSClose.Image = CType(resources.GetObject("TSClose.Image"), System.Drawing.Image)
        Me.TSClose.Name = "TSClose"
        Me.TSClose.Size = New System.Drawing.Size(423, 38)
        Me.TSClose.Text = "Fermer"
        '
        'TSCloseAll
        '
        Me.TSCloseAll.Image = CType(resources.GetObject("TSCloseAll.Image"), System.Drawing.Image)
        Me.TSCloseAll.Name = "TSCloseAll"
        Me.TSCloseAll.Size = New System.Drawing.Size(423, 38)
        Me.TSCloseAll.Text = "Fermer tout sauf cet élément"
        '
        'TCCloseRight
        '
        Me.TCCloseRight.Image = My.Resources.Resources.Close_right
        Me.TCCloseRight.Name = "TCCloseRight"
        Me.TCCloseRight.Size = New System.Drawing.Size(423, 38)
        Me.TCCloseRight.Text = "Fermer les onglets sur la droite"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(420, 6)
        '
        'TSClosedAll
        '
        Me.TSClosedAll.Name = "TSClosedAll"
        Me.TSClosedAll.Size = New System.Drawing.Size(423, 38)
        Me.TSClosedAll.Text = "Tout Fermer"
        '
        'Tc
        '
        Me.Tc.ContextMenuStrip = Me.CmnuTc
        Me.Tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tc.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.Tc.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Tc.HotTrack = True
        Me.Tc.ItemSize = New System.Drawing.Size(140, 25)
        Me.Tc.Location = New System.Drawing.Point(0, 0)
        Me.Tc.Margin = New System.Windows.Forms.Padding(7, 9, 7, 9)
        Me.Tc.Name = "Tc"
        Me.Tc.SelectedIndex = 0
        Me.Tc.Size = New System.Drawing.Size(2492, 887)
        Me.Tc.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.Tc.TabIndex = 20
        Me.Tc.TabStop = False
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.BackColor = System.Drawing.Color.Transparent
        Me.BtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClose.ForeColor = System.Drawing.Color.Transparent
        Me.BtnClose.Image = My.Resources.Resources.Close
        Me.BtnClose.Location = New System.Drawing.Point(3926, 94)
        Me.BtnClose.Margin = New System.Windows.Forms.Padding(7, 9, 7, 9)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(71, 79)
        Me.BtnClose.TabIndex = 10
        Me.BtnClose.UseVisualStyleBackColor = False
        '
        'Sp
        '
        Me.Sp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Sp.Location = New System.Drawing.Point(0, 42)
        Me.Sp.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Sp.Name = "Sp"
        '
        'Sp.Panel1
        '
        Me.Sp.Panel1.Controls.Add(Me.Tc)
        '
        'Sp.Panel2
        '
        Me.Sp.Panel2.Controls.Add(Me.Pg)
        Me.Sp.Panel2.Controls.Add(Me.Lbl_Pg)
        Me.Sp.Panel2Collapsed = True
        Me.Sp.Size = New System.Drawing.Size(2492, 887)
        Me.Sp.SplitterDistance = 1219
        Me.Sp.SplitterWidth = 7
        Me.Sp.TabIndex = 100
        Me.Sp.TabStop = False
        '
        'Pg
        '
        Me.Pg.AllowDrop = True
        Me.Pg.BackColor = System.Drawing.SystemColors.Window
        Me.Pg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pg.CurrentCell = Nothing
        Me.Pg.CurrentDr = Nothing
        Me.Pg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pg.FixedHeightLine = -1.0!
        Me.Pg.Flashing = Nothing
        Me.Pg.GED = False
        Me.Pg.HSVisible = False
        Me.Pg.IsActionQuery = False
        Me.Pg.IsComboBox = False
        Me.Pg.IsGrid = False
        Me.Pg.Location = New System.Drawing.Point(0, 45)
        Me.Pg.Margin = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.Pg.MaxHeightLine = -1.0!
        Me.Pg.Name = "Pg"
        Me.Pg.ParentPolyCombo = Nothing
        Me.Pg.ParentPolyList = Nothing
        Me.Pg.SelectedValue = Nothing
        Me.Pg.SelectedValues = Nothing
        Me.Pg.SimpleMenu = False
        Me.Pg.Size = New System.Drawing.Size(178, 168)
        Me.Pg.SQLString = Nothing
        Me.Pg.TabIndex = 101
        Me.Pg.TabStop = False
        Me.Pg.VisibilityFieldName = False
        Me.Pg.VSVisible = False
        Me.Pg.Xml = Nothing
        '
        'Lbl_Pg
        '
        Me.Lbl_Pg.Dock = System.Windows.Forms.DockStyle.Top
        Me.Lbl_Pg.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Lbl_Pg.Image = My.Resources.Resources.Cancel_16
        Me.Lbl_Pg.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lbl_Pg.Location = New System.Drawing.Point(0, 0)
        Me.Lbl_Pg.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Lbl_Pg.Name = "Lbl_Pg"
        Me.Lbl_Pg.Size = New System.Drawing.Size(178, 45)
        Me.Lbl_Pg.TabIndex = 100
        Me.Lbl_Pg.Text = "..."
        '
        'PolyQueryEditor2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(13.0!, 32.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(2492, 992)
        Me.Controls.Add(Me.Sp)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.Sst)
        Me.Controls.Add(Me.TSResult)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IdSave = "PolyQueryEditor2"
        Me.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Name = "PolyQueryEditor2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "PolyQueryEditor2"
        Me.TSResult.ResumeLayout(False)
        Me.TSResult.PerformLayout()
        Me.Sst.ResumeLayout(False)
        Me.Sst.PerformLayout()
        Me.CmnuTc.ResumeLayout(False)
        Me.Sp.Panel1.ResumeLayout(False)
        Me.Sp.Panel2.ResumeLayout(False)
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Sp.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TSResult As ToolStrip
    Friend WithEvents TS_ViewResult As ToolStripButton
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents TSOpenT As ToolStripButton
    Friend WithEvents TSSaveT As ToolStripButton
    Friend WithEvents toolStripSeparator As ToolStripSeparator
    Friend WithEvents TSCutT As ToolStripButton
    Friend WithEvents TSCopyT As ToolStripButton
    Friend WithEvents TSPasteT As ToolStripButton
    Friend WithEvents toolStripSeparator7 As ToolStripSeparator
    Friend WithEvents TSUndoT As ToolStripButton
    Friend WithEvents TSRedoT As ToolStripButton
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents TSSearchT As ToolStripButton
    Friend WithEvents TSSnippetsT As ToolStripButton
    Friend WithEvents TSExecute As ToolStripButton
    Friend WithEvents TSTest As ToolStripButton
    Friend WithEvents TSTableClip As ToolStripButton
    Friend WithEvents TSMark As ToolStripButton
    Friend WithEvents TSDemark As ToolStripButton
    Friend WithEvents TSHelp As ToolStripButton
    Friend WithEvents TSCancel As ToolStripButton
    Friend WithEvents TSOk As ToolStripButton
    Friend WithEvents TsXml As ToolStripButton
    Friend WithEvents Sst As StatusStrip
    Friend WithEvents SST_Infos As ToolStripStatusLabel
    Friend WithEvents St_Tps As ToolStripStatusLabel
    Friend WithEvents StOperation As ToolStripStatusLabel
    Friend WithEvents SST_Alert As ToolStripStatusLabel
    Friend WithEvents SSt_Operation As ToolStripStatusLabel
    Friend WithEvents SST_Progress As ToolStripProgressBar
    Friend WithEvents SSt_LineColumn As ToolStripStatusLabel
    Friend WithEvents CmnuTc As ContextMenuStrip
    Friend WithEvents TSClose As ToolStripMenuItem
    Friend WithEvents TSCloseAll As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents TSClosedAll As ToolStripMenuItem
    Friend WithEvents BtnClose As Button
    Friend WithEvents Tc As TabControl
    Friend WithEvents TSParameters As ToolStripButton
    Friend WithEvents TSNewT As ToolStripDropDownButton
    Friend WithEvents TSNewTable As ToolStripMenuItem
    Friend WithEvents TSNewView As ToolStripMenuItem
    Friend WithEvents TSNewProc As ToolStripMenuItem
    Friend WithEvents TSNewFunc As ToolStripMenuItem
    Friend WithEvents TSNewTableFunc As ToolStripMenuItem
    Friend WithEvents TSNewTrigger As ToolStripMenuItem
    Friend WithEvents BtnRecupQuery As ToolStripButton
    Friend WithEvents TCCloseRight As ToolStripMenuItem
    Friend WithEvents Sp As SplitContainer
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents Lbl_Pg As Label
End Class
