Partial Class PolyGrid
    Inherits System.Windows.Forms.UserControl

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolyGrid))
        Me.Vs = New System.Windows.Forms.VScrollBar()
        Me.Hs = New System.Windows.Forms.HScrollBar()
        Me.Cmnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSReinitFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSSave2Filter = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSSavedFilters = New System.Windows.Forms.ToolStripMenuItem()
        Me.SepFilter = New System.Windows.Forms.ToolStripSeparator()
        Me.TSNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSNewUnder = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSGed = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCopySelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSPasteData = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCopyBas = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMultiSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSRedo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSNavigator = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSExportXls = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSCopyPublipostage = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCopyXml = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSDocX = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSSendMail = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSSearchOl = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSTab = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ts_Unlock = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSFrozen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSHideColumn = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSViewAllColumn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSPreviousRecord = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSNextRecord = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSShowTotal = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_Traduction = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSProperty = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSRgpd = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCreateIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCreateLink = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tri = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ts_Size_Col = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Size_Cols = New System.Windows.Forms.ToolStripMenuItem()
        Me.CmnuColumnHeader = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSOrderCresc = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSOrderDesc = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSReinit = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSSelectColumn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSAdjustCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSAdjustCols = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSParColumns = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmnuText = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSCancelText = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSCutText = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCopyText = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSPasteText = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSDeleteText = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSSelectAllText = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSRefreshText = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_GED = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TsGED_ReinitFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSSave3Filter = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSSaved2Filter = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsGED_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsGED_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsGED_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSGed_Rename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsGED_Refresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSGED_CreateDir = New System.Windows.Forms.ToolStripMenuItem()
        Me.TGED_OpenExplorer = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu.SuspendLayout()
        Me.CmnuColumnHeader.SuspendLayout()
        Me.CmnuText.SuspendLayout()
        Me.Cmnu_GED.SuspendLayout()
        Me.SuspendLayout()
        '
        'Vs
        '
        Me.Vs.Dock = System.Windows.Forms.DockStyle.Right
        Me.Vs.Location = New System.Drawing.Point(803, 0)
        Me.Vs.Name = "Vs"
        Me.Vs.Size = New System.Drawing.Size(21, 331)
        Me.Vs.TabIndex = 2
        Me.Vs.Visible = False
        '
        'Hs
        '
        Me.Hs.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Hs.LargeChange = 1
        Me.Hs.Location = New System.Drawing.Point(0, 310)
        Me.Hs.Name = "Hs"
        Me.Hs.Size = New System.Drawing.Size(803, 21)
        Me.Hs.TabIndex = 3
        Me.Hs.Visible = False
        '
        'Cmnu
        '
        Me.Cmnu.Font = New System.Drawing.Font("Arial Narrow", 12.0!)
        Me.Cmnu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Cmnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSReinitFilter, Me.TSSave2Filter, Me.TSSavedFilters, Me.SepFilter, Me.TSNew, Me.TSNewUnder, Me.TSDelete, Me.ToolStripSeparator1, Me.TSGed, Me.ToolStripSeparator4, Me.TSCut, Me.TSCopySelection, Me.TSPasteData, Me.TSCopyBas, Me.ToolStripSeparator21, Me.TSPrint, Me.TSRefresh, Me.TSSearch, Me.TSFilter, Me.TSMultiSearch, Me.ToolStripSeparator2, Me.TSUndo, Me.TSRedo, Me.ToolStripSeparator11, Me.TSNavigator, Me.ToolStripMenuItem5, Me.ToolStripMenuItem1, Me.ToolStripSeparator6, Me.TSRgpd, Me.TSCreateIndex, Me.TSCreateLink})
        Me.Cmnu.Name = "Cmnu"
        Me.Cmnu.Size = New System.Drawing.Size(424, 746)
        '
        'TSReinitFilter
        '
        Me.TSReinitFilter.Image = My.Resources.Resources.Cancel
        Me.TSReinitFilter.Name = "TSReinitFilter"
        Me.TSReinitFilter.Size = New System.Drawing.Size(423, 28)
        Me.TSReinitFilter.Text = "Réinitialiser le filtre"
        '
        'TSSave2Filter
        '
        Me.TSSave2Filter.Image = My.Resources.Resources.Save
        Me.TSSave2Filter.Name = "TSSave2Filter"
        Me.TSSave2Filter.Size = New System.Drawing.Size(423, 28)
        Me.TSSave2Filter.Text = "Enregistrer le filtre"
        '
        'TSSavedFilters
        '
        Me.TSSavedFilters.Name = "TSSavedFilters"
        Me.TSSavedFilters.Size = New System.Drawing.Size(423, 28)
        Me.TSSavedFilters.Text = "Filtres Enregistrés"
        '
        'SepFilter
        '
        Me.SepFilter.Name = "SepFilter"
        Me.SepFilter.Size = New System.Drawing.Size(420, 6)
        '
        'TSNew
        '
        Me.TSNew.Image = CType(resources.GetObject("TSNew.Image"), System.Drawing.Image)
        Me.TSNew.Name = "TSNew"
        Me.TSNew.ShortcutKeyDisplayString = "Insert"
        Me.TSNew.Size = New System.Drawing.Size(423, 28)
        Me.TSNew.Text = "&Nouvel enregistrement"
        '
        'TSNewUnder
        '
        Me.TSNewUnder.Image = My.Resources.Resources.NewUnder
        Me.TSNewUnder.Name = "TSNewUnder"
        Me.TSNewUnder.ShortcutKeyDisplayString = "Ctrl+Insert"
        Me.TSNewUnder.Size = New System.Drawing.Size(423, 28)
        Me.TSNewUnder.Text = "Nouvel enregistrement au-dessus"
        '
        'TSDelete
        '
        Me.TSDelete.Image = My.Resources.Resources.DelRecord
        Me.TSDelete.Name = "TSDelete"
        Me.TSDelete.Size = New System.Drawing.Size(423, 28)
        Me.TSDelete.Text = "&Supprimer l'enregistrement"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(420, 6)
        '
        'TSGed
        '
        Me.TSGed.Image = My.Resources.Resources.Open
        Me.TSGed.Name = "TSGed"
        Me.TSGed.ShortcutKeyDisplayString = "Ctrl+G"
        Me.TSGed.Size = New System.Drawing.Size(423, 28)
        Me.TSGed.Text = "Gestion électronique de documents"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(420, 6)
        '
        'TSCut
        '
        Me.TSCut.Image = My.Resources.Resources.Cut
        Me.TSCut.Name = "TSCut"
        Me.TSCut.ShortcutKeyDisplayString = "Ctrl+X"
        Me.TSCut.Size = New System.Drawing.Size(423, 28)
        Me.TSCut.Text = "Couper"
        Me.TSCut.ToolTipText = "Couper"
        '
        'TSCopySelection
        '
        Me.TSCopySelection.Image = My.Resources.Resources.Copy
        Me.TSCopySelection.Name = "TSCopySelection"
        Me.TSCopySelection.ShortcutKeyDisplayString = "Ctrl+C"
        Me.TSCopySelection.Size = New System.Drawing.Size(423, 28)
        Me.TSCopySelection.Text = "Copier"
        Me.TSCopySelection.ToolTipText = "Copier les données Sélectionnées." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur Shift " &
    "pour copier les en-têtes de colonne."
        '
        'TSPasteData
        '
        Me.TSPasteData.Image = My.Resources.Resources.Paste
        Me.TSPasteData.Name = "TSPasteData"
        Me.TSPasteData.ShortcutKeyDisplayString = "Ctrl+V"
        Me.TSPasteData.Size = New System.Drawing.Size(423, 28)
        Me.TSPasteData.Text = "Coller"
        Me.TSPasteData.ToolTipText = "Coller le contenu du presse papier"
        '
        'TSCopyBas
        '
        Me.TSCopyBas.Image = CType(resources.GetObject("TSCopyBas.Image"), System.Drawing.Image)
        Me.TSCopyBas.Name = "TSCopyBas"
        Me.TSCopyBas.ShortcutKeyDisplayString = "F3"
        Me.TSCopyBas.Size = New System.Drawing.Size(423, 28)
        Me.TSCopyBas.Text = "Recopier la valeur de la cellule supérieure"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(420, 6)
        '
        'TSPrint
        '
        Me.TSPrint.Image = My.Resources.Resources.Print
        Me.TSPrint.Name = "TSPrint"
        Me.TSPrint.ShortcutKeyDisplayString = "Ctrl+P"
        Me.TSPrint.Size = New System.Drawing.Size(423, 28)
        Me.TSPrint.Text = "Imprimer"
        Me.TSPrint.Visible = False
        '
        'TSRefresh
        '
        Me.TSRefresh.Image = My.Resources.Resources.icon_refresh
        Me.TSRefresh.Name = "TSRefresh"
        Me.TSRefresh.ShortcutKeyDisplayString = "F5"
        Me.TSRefresh.Size = New System.Drawing.Size(423, 28)
        Me.TSRefresh.Text = "Actualiser"
        '
        'TSSearch
        '
        Me.TSSearch.Image = My.Resources.Resources.Search
        Me.TSSearch.Name = "TSSearch"
        Me.TSSearch.ShortcutKeyDisplayString = "Ctrl+F"
        Me.TSSearch.Size = New System.Drawing.Size(423, 28)
        Me.TSSearch.Text = "Rechercher"
        '
        'TSMultiSearch
        '
        Me.TSMultiSearch.Image = My.Resources.Resources.Search
        Me.TSMultiSearch.Name = "TSMultiSearch"
        Me.TSMultiSearch.ShortcutKeyDisplayString = "Ctrl+Shift+F"
        Me.TSMultiSearch.Size = New System.Drawing.Size(423, 28)
        Me.TSMultiSearch.Text = "Multi Recherche"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(420, 6)
        '
        'TSUndo
        '
        Me.TSUndo.Image = My.Resources.Resources.Undo
        Me.TSUndo.Name = "TSUndo"
        Me.TSUndo.ShortcutKeyDisplayString = "Ctrl+Z"
        Me.TSUndo.Size = New System.Drawing.Size(423, 28)
        Me.TSUndo.Text = "Annuler"
        '
        'TSRedo
        '
        Me.TSRedo.Image = My.Resources.Resources.Redo
        Me.TSRedo.Name = "TSRedo"
        Me.TSRedo.ShortcutKeyDisplayString = "Ctrl+Y"
        Me.TSRedo.Size = New System.Drawing.Size(423, 28)
        Me.TSRedo.Text = "Rétablir"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(420, 6)
        '
        'TSNavigator
        '
        Me.TSNavigator.Image = My.Resources.Resources.ElNavigator
        Me.TSNavigator.Name = "TSNavigator"
        Me.TSNavigator.ShortcutKeyDisplayString = "Ctrl+N"
        Me.TSNavigator.Size = New System.Drawing.Size(423, 28)
        Me.TSNavigator.Text = "El Navigator"
        Me.TSNavigator.ToolTipText = "Vous permet de visualiser tous les liens entre les différents flux de Séquoia."
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSExportXls, Me.ToolStripSeparator5, Me.TSCopyPublipostage, Me.TSCopyXml, Me.TSDocX, Me.ToolStripSeparator8, Me.TSSendMail, Me.TSSearchOl})
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(423, 28)
        Me.ToolStripMenuItem5.Text = "Exporter"
        '
        'TSExportXls
        '
        Me.TSExportXls.Image = My.Resources.Resources.Import_Export
        Me.TSExportXls.Name = "TSExportXls"
        Me.TSExportXls.ShortcutKeyDisplayString = "Ctrl+E"
        Me.TSExportXls.Size = New System.Drawing.Size(371, 28)
        Me.TSExportXls.Text = "Excel"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(368, 6)
        '
        'TSCopyPublipostage
        '
        Me.TSCopyPublipostage.Image = My.Resources.Resources.Copy
        Me.TSCopyPublipostage.Name = "TSCopyPublipostage"
        Me.TSCopyPublipostage.Size = New System.Drawing.Size(371, 28)
        Me.TSCopyPublipostage.Text = "Copier les noms de Champ"
        Me.TSCopyPublipostage.ToolTipText = "Copie le nom physique des champs sélectionnés dans le presse papier" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "pour utilis" &
    "ation dans une fusion de document Word docx (2007), par exemple." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TSCopyXml
        '
        Me.TSCopyXml.Image = My.Resources.Resources.Copy_xml
        Me.TSCopyXml.Name = "TSCopyXml"
        Me.TSCopyXml.Size = New System.Drawing.Size(371, 28)
        Me.TSCopyXml.Text = "Copier au format Xml"
        '
        'TSDocX
        '
        Me.TSDocX.Image = My.Resources.Resources.Import_Export
        Me.TSDocX.Name = "TSDocX"
        Me.TSDocX.ShortcutKeyDisplayString = "Ctrl+W"
        Me.TSDocX.Size = New System.Drawing.Size(371, 28)
        Me.TSDocX.Text = "Fusionner vers une lettre type"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(368, 6)
        '
        'TSSendMail
        '
        Me.TSSendMail.Image = CType(resources.GetObject("TSSendMail.Image"), System.Drawing.Image)
        Me.TSSendMail.Name = "TSSendMail"
        Me.TSSendMail.Size = New System.Drawing.Size(371, 28)
        Me.TSSendMail.Text = "Envoyer un Mail"
        '
        'TSSearchOl
        '
        Me.TSSearchOl.Image = CType(resources.GetObject("TSSearchOl.Image"), System.Drawing.Image)
        Me.TSSearchOl.Name = "TSSearchOl"
        Me.TSSearchOl.ShortcutKeyDisplayString = "Ctrl+O"
        Me.TSSearchOl.Size = New System.Drawing.Size(371, 28)
        Me.TSSearchOl.Text = "Rechercher dans Outlook"
        Me.TSSearchOl.ToolTipText = "Recherche dans Outlook (A Partir de la version 2007), les " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "courriers, " &
    "adresses... qui correspondent tout ou partie à " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "la valeur de la case active."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSTab, Me.Ts_Unlock, Me.ToolStripSeparator12, Me.TSFrozen, Me.TSHideColumn, Me.TSViewAllColumn, Me.ToolStripSeparator14, Me.TSPreviousRecord, Me.TSNextRecord, Me.TSShowTotal, Me.ToolStripSeparator18, Me.TS_Traduction, Me.TSProperty})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(423, 28)
        Me.ToolStripMenuItem1.Text = "Opérations Diverses"
        '
        'TSTab
        '
        Me.TSTab.Image = CType(resources.GetObject("TSTab.Image"), System.Drawing.Image)
        Me.TSTab.Name = "TSTab"
        Me.TSTab.ShortcutKeyDisplayString = "Ctrl+H"
        Me.TSTab.Size = New System.Drawing.Size(437, 28)
        Me.TSTab.Text = "Travailler sous forme de tableau"
        Me.TSTab.ToolTipText = resources.GetString("TSTab.ToolTipText")
        '
        'Ts_Unlock
        '
        Me.Ts_Unlock.Image = My.Resources.Resources.CreateReadonly
        Me.Ts_Unlock.Name = "Ts_Unlock"
        Me.Ts_Unlock.ShortcutKeyDisplayString = "Ctrl+D"
        Me.Ts_Unlock.Size = New System.Drawing.Size(437, 28)
        Me.Ts_Unlock.Text = "Déverrouiller"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(434, 6)
        '
        'TSFrozen
        '
        Me.TSFrozen.Image = CType(resources.GetObject("TSFrozen.Image"), System.Drawing.Image)
        Me.TSFrozen.Name = "TSFrozen"
        Me.TSFrozen.ShortcutKeyDisplayString = "Ctrl+F8"
        Me.TSFrozen.Size = New System.Drawing.Size(437, 28)
        Me.TSFrozen.Text = "Geler les colonnes"
        '
        'TSHideColumn
        '
        Me.TSHideColumn.Name = "TSHideColumn"
        Me.TSHideColumn.ShortcutKeyDisplayString = "Ctrl+S"
        Me.TSHideColumn.Size = New System.Drawing.Size(437, 28)
        Me.TSHideColumn.Text = "Masquer les colonnes en surbrillance"
        '
        'TSViewAllColumn
        '
        Me.TSViewAllColumn.Name = "TSViewAllColumn"
        Me.TSViewAllColumn.ShortcutKeyDisplayString = "Ctrl+Shift+S"
        Me.TSViewAllColumn.Size = New System.Drawing.Size(437, 28)
        Me.TSViewAllColumn.Text = "Afficher Toutes les colonnes"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(434, 6)
        '
        'TSPreviousRecord
        '
        Me.TSPreviousRecord.Checked = True
        Me.TSPreviousRecord.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TSPreviousRecord.Image = CType(resources.GetObject("TSPreviousRecord.Image"), System.Drawing.Image)
        Me.TSPreviousRecord.Name = "TSPreviousRecord"
        Me.TSPreviousRecord.ShortcutKeyDisplayString = "F11"
        Me.TSPreviousRecord.Size = New System.Drawing.Size(437, 28)
        Me.TSPreviousRecord.Text = "Enregistrement Précédent"
        '
        'TSNextRecord
        '
        Me.TSNextRecord.Image = CType(resources.GetObject("TSNextRecord.Image"), System.Drawing.Image)
        Me.TSNextRecord.Name = "TSNextRecord"
        Me.TSNextRecord.ShortcutKeyDisplayString = "F12"
        Me.TSNextRecord.Size = New System.Drawing.Size(437, 28)
        Me.TSNextRecord.Text = "Enregistrement Suivant"
        '
        'TSShowTotal
        '
        Me.TSShowTotal.Name = "TSShowTotal"
        Me.TSShowTotal.ShortcutKeyDisplayString = "F10"
        Me.TSShowTotal.Size = New System.Drawing.Size(437, 28)
        Me.TSShowTotal.Text = "Voir la Barre de Totalisation"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(434, 6)
        '
        'TS_Traduction
        '
        Me.TS_Traduction.Image = CType(resources.GetObject("TS_Traduction.Image"), System.Drawing.Image)
        Me.TS_Traduction.Name = "TS_Traduction"
        Me.TS_Traduction.ShortcutKeyDisplayString = "F7"
        Me.TS_Traduction.Size = New System.Drawing.Size(437, 28)
        Me.TS_Traduction.Text = "Traduction"
        '
        'TSProperty
        '
        Me.TSProperty.Image = My.Resources.Resources.Parameters
        Me.TSProperty.Name = "TSProperty"
        Me.TSProperty.ShortcutKeyDisplayString = "F8"
        Me.TSProperty.Size = New System.Drawing.Size(437, 28)
        Me.TSProperty.Text = "Mode Création"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(420, 6)
        '
        'TSRgpd
        '
        Me.TSRgpd.Image = My.Resources.Resources.RGPD
        Me.TSRgpd.Name = "TSRgpd"
        Me.TSRgpd.Size = New System.Drawing.Size(423, 28)
        Me.TSRgpd.Text = "RGPD - droit à l'oubli"
        '
        'TSCreateIndex
        '
        Me.TSCreateIndex.Image = My.Resources.Resources.AZ1
        Me.TSCreateIndex.Name = "TSCreateIndex"
        Me.TSCreateIndex.Size = New System.Drawing.Size(423, 28)
        Me.TSCreateIndex.Text = "Créer un Index"
        Me.TSCreateIndex.Visible = False
        '
        'TSCreateLink
        '
        Me.TSCreateLink.Image = My.Resources.Resources._Shared
        Me.TSCreateLink.Name = "TSCreateLink"
        Me.TSCreateLink.Size = New System.Drawing.Size(423, 28)
        Me.TSCreateLink.Text = "Relations"
        Me.TSCreateLink.Visible = False
        '
        'Tri
        '
        Me.Tri.BackColor = System.Drawing.Color.Tan
        Me.Tri.Enabled = False
        Me.Tri.Name = "Tri"
        Me.Tri.Size = New System.Drawing.Size(390, 28)
        Me.Tri.Text = "Options de Tri"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(387, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Ts_Size_Col, Me.TS_Size_Cols})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(390, 28)
        Me.ToolStripMenuItem2.Text = "Réinitialisation Ajustement Colonne"
        '
        'Ts_Size_Col
        '
        Me.Ts_Size_Col.Image = CType(resources.GetObject("Ts_Size_Col.Image"), System.Drawing.Image)
        Me.Ts_Size_Col.Name = "Ts_Size_Col"
        Me.Ts_Size_Col.Size = New System.Drawing.Size(312, 28)
        Me.Ts_Size_Col.Text = "Taille de la colonne"
        '
        'TS_Size_Cols
        '
        Me.TS_Size_Cols.Image = CType(resources.GetObject("TS_Size_Cols.Image"), System.Drawing.Image)
        Me.TS_Size_Cols.Name = "TS_Size_Cols"
        Me.TS_Size_Cols.Size = New System.Drawing.Size(312, 28)
        Me.TS_Size_Cols.Text = "Taille pour toutes les colonnes"
        '
        'CmnuColumnHeader
        '
        Me.CmnuColumnHeader.Font = New System.Drawing.Font("Arial Narrow", 12.0!)
        Me.CmnuColumnHeader.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CmnuColumnHeader.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tri, Me.TSOrderCresc, Me.TSOrderDesc, Me.TSReinit, Me.ToolStripSeparator3, Me.TSSelectColumn, Me.ToolStripSeparator16, Me.TSAdjustCol, Me.TSAdjustCols, Me.ToolStripMenuItem2, Me.ToolStripSeparator15, Me.TSParColumns})
        Me.CmnuColumnHeader.Name = "CmnuColumnHeader"
        Me.CmnuColumnHeader.Size = New System.Drawing.Size(391, 274)
        '
        'TSOrderCresc
        '
        Me.TSOrderCresc.Image = CType(resources.GetObject("TSOrderCresc.Image"), System.Drawing.Image)
        Me.TSOrderCresc.Name = "TSOrderCresc"
        Me.TSOrderCresc.Size = New System.Drawing.Size(390, 28)
        Me.TSOrderCresc.Text = "Tri Croissant"
        Me.TSOrderCresc.ToolTipText = "Utilisez la touche CTRL pour trier sur plusieurs colonnes."
        '
        'TSOrderDesc
        '
        Me.TSOrderDesc.Image = CType(resources.GetObject("TSOrderDesc.Image"), System.Drawing.Image)
        Me.TSOrderDesc.Name = "TSOrderDesc"
        Me.TSOrderDesc.Size = New System.Drawing.Size(390, 28)
        Me.TSOrderDesc.Text = "Tri Décroissant"
        Me.TSOrderDesc.ToolTipText = "Utilisez la touche CTRL pour trier sur plusieurs colonnes."
        '
        'TSReinit
        '
        Me.TSReinit.Image = CType(resources.GetObject("TSReinit.Image"), System.Drawing.Image)
        Me.TSReinit.Name = "TSReinit"
        Me.TSReinit.Size = New System.Drawing.Size(390, 28)
        Me.TSReinit.Text = "Réinitialiser les Tris"
        '
        'TSSelectColumn
        '
        Me.TSSelectColumn.Image = My.Resources.Resources.OnBottom
        Me.TSSelectColumn.Name = "TSSelectColumn"
        Me.TSSelectColumn.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.TSSelectColumn.Size = New System.Drawing.Size(390, 28)
        Me.TSSelectColumn.Text = "Sélectionner la colonne"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(387, 6)
        '
        'TSAdjustCol
        '
        Me.TSAdjustCol.Image = CType(resources.GetObject("TSAdjustCol.Image"), System.Drawing.Image)
        Me.TSAdjustCol.Name = "TSAdjustCol"
        Me.TSAdjustCol.Size = New System.Drawing.Size(390, 28)
        Me.TSAdjustCol.Text = "Ajuster la colonne au contenu"
        '
        'TSAdjustCols
        '
        Me.TSAdjustCols.Image = CType(resources.GetObject("TSAdjustCols.Image"), System.Drawing.Image)
        Me.TSAdjustCols.Name = "TSAdjustCols"
        Me.TSAdjustCols.Size = New System.Drawing.Size(390, 28)
        Me.TSAdjustCols.Text = "Ajuster toutes les colonnes au contenu"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(387, 6)
        '
        'TSParColumns
        '
        Me.TSParColumns.Image = My.Resources.Resources.Parameters
        Me.TSParColumns.Name = "TSParColumns"
        Me.TSParColumns.Size = New System.Drawing.Size(390, 28)
        Me.TSParColumns.Text = "Paramétrer mes colonnes"
        '
        'Tp
        '
        Me.Tp.AutoPopDelay = 20000
        Me.Tp.InitialDelay = 500
        Me.Tp.ReshowDelay = 100
        '
        'CmnuText
        '
        Me.CmnuText.Font = New System.Drawing.Font("Arial Narrow", 12.0!)
        Me.CmnuText.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CmnuText.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSCancelText, Me.ToolStripSeparator10, Me.TSCutText, Me.TSCopyText, Me.TSPasteText, Me.TSDeleteText, Me.TSSelectAllText, Me.ToolStripSeparator13, Me.TSRefreshText})
        Me.CmnuText.Name = "Cmnu"
        Me.CmnuText.Size = New System.Drawing.Size(315, 212)
        '
        'TSCancelText
        '
        Me.TSCancelText.Name = "TSCancelText"
        Me.TSCancelText.ShortcutKeyDisplayString = "Esc"
        Me.TSCancelText.Size = New System.Drawing.Size(314, 28)
        Me.TSCancelText.Text = "Annuler"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(311, 6)
        '
        'TSCutText
        '
        Me.TSCutText.Image = My.Resources.Resources.Cut
        Me.TSCutText.Name = "TSCutText"
        Me.TSCutText.Size = New System.Drawing.Size(314, 28)
        Me.TSCutText.Text = "Couper"
        '
        'TSCopyText
        '
        Me.TSCopyText.Image = My.Resources.Resources.Copy
        Me.TSCopyText.Name = "TSCopyText"
        Me.TSCopyText.Size = New System.Drawing.Size(314, 28)
        Me.TSCopyText.Text = "Copier"
        Me.TSCopyText.ToolTipText = "Copier les données Sélectionnées." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur Shift pour n" &
    "e pas copier les en-têtes de colonne."
        '
        'TSPasteText
        '
        Me.TSPasteText.Image = My.Resources.Resources.Paste
        Me.TSPasteText.Name = "TSPasteText"
        Me.TSPasteText.Size = New System.Drawing.Size(314, 28)
        Me.TSPasteText.Text = "Coller"
        Me.TSPasteText.ToolTipText = "Coller le contenu du presse papier"
        '
        'TSDeleteText
        '
        Me.TSDeleteText.Image = My.Resources.Resources.DelRecord
        Me.TSDeleteText.Name = "TSDeleteText"
        Me.TSDeleteText.Size = New System.Drawing.Size(314, 28)
        Me.TSDeleteText.Text = "Supprimer"
        '
        'TSSelectAllText
        '
        Me.TSSelectAllText.Name = "TSSelectAllText"
        Me.TSSelectAllText.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.TSSelectAllText.Size = New System.Drawing.Size(314, 28)
        Me.TSSelectAllText.Text = "Tout Sélectionner"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(311, 6)
        '
        'TSRefreshText
        '
        Me.TSRefreshText.Image = My.Resources.Resources.icon_refresh
        Me.TSRefreshText.Name = "TSRefreshText"
        Me.TSRefreshText.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.TSRefreshText.Size = New System.Drawing.Size(314, 28)
        Me.TSRefreshText.Text = "Actualiser la liste déroulante"
        '
        'Cmnu_GED
        '
        Me.Cmnu_GED.Font = New System.Drawing.Font("Arial Narrow", 12.0!)
        Me.Cmnu_GED.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Cmnu_GED.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsGED_ReinitFilter, Me.TSSave3Filter, Me.TSSaved2Filter, Me.ToolStripSeparator7, Me.TsGED_Copy, Me.TsGED_Paste, Me.TsGED_Delete, Me.TSGed_Rename, Me.ToolStripSeparator9, Me.TsGED_Refresh, Me.TSGED_CreateDir, Me.TGED_OpenExplorer})
        Me.Cmnu_GED.Name = "Cmnu"
        Me.Cmnu_GED.Size = New System.Drawing.Size(401, 296)
        '
        'TsGED_ReinitFilter
        '
        Me.TsGED_ReinitFilter.Image = My.Resources.Resources.Cancel
        Me.TsGED_ReinitFilter.Name = "TsGED_ReinitFilter"
        Me.TsGED_ReinitFilter.Size = New System.Drawing.Size(400, 28)
        Me.TsGED_ReinitFilter.Text = "Réinitialiser le filtre"
        '
        'TSSave3Filter
        '
        Me.TSSave3Filter.Image = My.Resources.Resources.Save
        Me.TSSave3Filter.Name = "TSSave3Filter"
        Me.TSSave3Filter.Size = New System.Drawing.Size(400, 28)
        Me.TSSave3Filter.Text = "Enregistrer le filtre"
        '
        'TSSaved2Filter
        '
        Me.TSSaved2Filter.Name = "TSSaved2Filter"
        Me.TSSaved2Filter.Size = New System.Drawing.Size(400, 28)
        Me.TSSaved2Filter.Text = "Filtres Enregistrés"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(397, 6)
        '
        'TsGED_Copy
        '
        Me.TsGED_Copy.Image = My.Resources.Resources.Copy
        Me.TsGED_Copy.Name = "TsGED_Copy"
        Me.TsGED_Copy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.TsGED_Copy.Size = New System.Drawing.Size(400, 28)
        Me.TsGED_Copy.Text = "Copier"
        Me.TsGED_Copy.ToolTipText = "Copier les données Sélectionnées." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur Shift " &
    "pour copier les en-têtes de colonne."
        '
        'TsGED_Paste
        '
        Me.TsGED_Paste.Image = My.Resources.Resources.Paste
        Me.TsGED_Paste.Name = "TsGED_Paste"
        Me.TsGED_Paste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.TsGED_Paste.Size = New System.Drawing.Size(400, 28)
        Me.TsGED_Paste.Text = "Coller"
        Me.TsGED_Paste.ToolTipText = "Coller le contenu du presse papier"
        '
        'TsGED_Delete
        '
        Me.TsGED_Delete.Image = My.Resources.Resources.DelRecord
        Me.TsGED_Delete.Name = "TsGED_Delete"
        Me.TsGED_Delete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.TsGED_Delete.Size = New System.Drawing.Size(400, 28)
        Me.TsGED_Delete.Text = "&Supprimer"
        '
        'TSGed_Rename
        '
        Me.TSGed_Rename.Image = My.Resources.Resources.EditCell
        Me.TSGed_Rename.Name = "TSGed_Rename"
        Me.TSGed_Rename.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.TSGed_Rename.Size = New System.Drawing.Size(400, 28)
        Me.TSGed_Rename.Text = "Renommer"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(397, 6)
        '
        'TsGED_Refresh
        '
        Me.TsGED_Refresh.Image = My.Resources.Resources.icon_refresh
        Me.TsGED_Refresh.Name = "TsGED_Refresh"
        Me.TsGED_Refresh.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.TsGED_Refresh.Size = New System.Drawing.Size(400, 28)
        Me.TsGED_Refresh.Text = "Actualiser"
        '
        'TSGED_CreateDir
        '
        Me.TSGED_CreateDir.Image = My.Resources.Resources.Open
        Me.TSGED_CreateDir.Name = "TSGED_CreateDir"
        Me.TSGED_CreateDir.Size = New System.Drawing.Size(400, 28)
        Me.TSGED_CreateDir.Text = "Créer un nouveau répertoire"
        '
        'TGED_OpenExplorer
        '
        Me.TGED_OpenExplorer.Image = My.Resources.Resources.Open
        Me.TGED_OpenExplorer.Name = "TGED_OpenExplorer"
        Me.TGED_OpenExplorer.Size = New System.Drawing.Size(400, 28)
        Me.TGED_OpenExplorer.Text = "Ouvrir le dossier dans l'Exploraeur Windows"
        '
        'TSFilter
        '
        Me.TSFilter.Image = My.Resources.Resources.Filtre
        Me.TSFilter.Name = "TSFilter"
        Me.TSFilter.Size = New System.Drawing.Size(423, 28)
        Me.TSFilter.Text = "Filtrer"
        '
        'PolyGrid
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ContextMenuStrip = Me.Cmnu
        Me.Controls.Add(Me.Hs)
        Me.Controls.Add(Me.Vs)
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "PolyGrid"
        Me.Size = New System.Drawing.Size(824, 331)
        Me.Cmnu.ResumeLayout(False)
        Me.CmnuColumnHeader.ResumeLayout(False)
        Me.CmnuText.ResumeLayout(False)
        Me.Cmnu_GED.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
