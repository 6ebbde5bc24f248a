Partial Class PolyReportBuild
    Inherits System.Windows.Forms.UserControl

    'Requise par le Concepteur de composants
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(PolyReportBuild))
        Me.Cmnu = New ContextMenuStrip(Me.components)
        Me.TS_Cut = New ToolStripMenuItem()
        Me.TS_Copy = New ToolStripMenuItem()
        Me.ToolStripSeparator12 = New ToolStripSeparator()
        Me.TS_Paste = New ToolStripMenuItem()
        Me.TS_PasteRight = New ToolStripMenuItem()
        Me.TS_PasteBottom = New ToolStripMenuItem()
        Me.Ts_Del = New ToolStripMenuItem()
        Me.ToolStripSeparator5 = New ToolStripSeparator()
        Me.TS_Align = New ToolStripMenuItem()
        Me.TS_AlignLeft = New ToolStripMenuItem()
        Me.TS_AlignCenter = New ToolStripMenuItem()
        Me.TS_AlignRight = New ToolStripMenuItem()
        Me.ToolStripSeparator6 = New ToolStripSeparator()
        Me.TS_AlignTop = New ToolStripMenuItem()
        Me.TS_AlignMiddle = New ToolStripMenuItem()
        Me.TS_AlignBottom = New ToolStripMenuItem()
        Me.Ts_Size = New ToolStripMenuItem()
        Me.TS_UniformHeight = New ToolStripMenuItem()
        Me.TS_UniformWidth = New ToolStripMenuItem()
        Me.TS_UniformAll = New ToolStripMenuItem()
        Me.Ts_Repartition = New ToolStripMenuItem()
        Me.Ts_RedH = New ToolStripMenuItem()
        Me.Ts_RedV = New ToolStripMenuItem()
        Me.ToolStripSeparator9 = New ToolStripSeparator()
        Me.TS_AugH = New ToolStripMenuItem()
        Me.TS_AugV = New ToolStripMenuItem()
        Me.ToolStripSeparator10 = New ToolStripSeparator()
        Me.TS_RepH = New ToolStripMenuItem()
        Me.TS_RepV = New ToolStripMenuItem()
        Me.ToolStripSeparator11 = New ToolStripSeparator()
        Me.TSPlanM = New ToolStripMenuItem()
        Me.TSPlanP = New ToolStripMenuItem()
        Me.ToolStripSeparator7 = New ToolStripSeparator()
        Me.InsérerToolStripMenuItem = New ToolStripMenuItem()
        Me.TS_InsText = New ToolStripMenuItem()
        Me.TS_InsLine = New ToolStripMenuItem()
        Me.TS_InsRect = New ToolStripMenuItem()
        Me.TS_Table = New ToolStripMenuItem()
        Me.TS_Polygrid = New ToolStripMenuItem()
        Me.TS_InsSubReport = New ToolStripMenuItem()
        Me.TS_InsGraphic = New ToolStripMenuItem()
        Me.TS_InsQRCode = New ToolStripMenuItem()
        Me.TS_Drawing = New ToolStripMenuItem()
        Me.TSCalcul = New ToolStripMenuItem()
        Me.TSSum = New ToolStripMenuItem()
        Me.TSCount = New ToolStripMenuItem()
        Me.TSAvg = New ToolStripMenuItem()
        Me.TSMin = New ToolStripMenuItem()
        Me.TSMax = New ToolStripMenuItem()
        Me.TSVar = New ToolStripMenuItem()
        Me.TSStdev = New ToolStripMenuItem()
        Me.TSZoom1 = New ToolStripMenuItem()
        Me.CmnuSG = New ContextMenuStrip(Me.components)
        Me.TS_Definition = New ToolStripMenuItem()
        Me.ToolStripSeparator4 = New ToolStripSeparator()
        Me.TS_InsSectionBefore = New ToolStripMenuItem()
        Me.TS_InsSectionAfter = New ToolStripMenuItem()
        Me.Sep_Ins1 = New ToolStripSeparator()
        Me.TS_CopySection = New ToolStripMenuItem()
        Me.Ts_PasteSection = New ToolStripMenuItem()
        Me.TS_DelSection = New ToolStripMenuItem()
        Me.ToolStripSeparator8 = New ToolStripSeparator()
        Me.TS_InsGroupParent = New ToolStripMenuItem()
        Me.TS_InsGroupChild = New ToolStripMenuItem()
        Me.Sep_Group1 = New ToolStripSeparator()
        Me.TS_InsHeaderGroup = New ToolStripMenuItem()
        Me.TS_InsFooterGroup = New ToolStripMenuItem()
        Me.Sep_Group2 = New ToolStripSeparator()
        Me.TS_DelGroup = New ToolStripMenuItem()
        Me.TS_InsPageHeader = New ToolStripMenuItem()
        Me.TS_InsPageFooter = New ToolStripMenuItem()
        Me.CmnuPreview = New ContextMenuStrip(Me.components)
        Me.TS_NextPage = New ToolStripMenuItem()
        Me.TS_PreviousPage = New ToolStripMenuItem()
        Me.ToolStripSeparator2 = New ToolStripSeparator()
        Me.TSP_Copy = New ToolStripMenuItem()
        Me.TS_Refresh = New ToolStripMenuItem()
        Me.TS_Print = New ToolStripMenuItem()
        Me.ToolStripSeparator1 = New ToolStripSeparator()
        Me.TSZoom1_1 = New ToolStripMenuItem()
        Me.TSZoomPP = New ToolStripMenuItem()
        Me.TSZoomLP = New ToolStripMenuItem()
        Me.ToolStripSeparator3 = New ToolStripSeparator()
        Me.TS_Create = New ToolStripMenuItem()
        Me.Cmnu.SuspendLayout()
        Me.CmnuSG.SuspendLayout()
        Me.CmnuPreview.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cmnu
        '
        Me.Cmnu.ImageScalingSize = New Size(20, 20)
        Me.Cmnu.Items.AddRange(New ToolStripItem() {Me.TS_Cut, Me.TS_Copy, Me.ToolStripSeparator12, Me.TS_Paste, Me.TS_PasteRight, Me.TS_PasteBottom, Me.Ts_Del, Me.ToolStripSeparator5, Me.TS_Align, Me.Ts_Size, Me.Ts_Repartition, Me.ToolStripSeparator11, Me.TSPlanM, Me.TSPlanP, Me.ToolStripSeparator7, Me.InsérerToolStripMenuItem, Me.TSCalcul, Me.TSZoom1})
        Me.Cmnu.Name = "Cmnu"
        Me.Cmnu.Size = New Size(347, 560)
        '
        'TS_Cut
        '
        Me.TS_Cut.Image = My.Resources.Resources.Cut
        Me.TS_Cut.Name = "TS_Cut"
        Me.TS_Cut.ShortcutKeys = CType((Keys.Control Or Keys.X), Keys)
        Me.TS_Cut.Size = New Size(346, 38)
        Me.TS_Cut.Text = "Couper"
        '
        'TS_Copy
        '
        Me.TS_Copy.Image = My.Resources.Resources.Copy
        Me.TS_Copy.Name = "TS_Copy"
        Me.TS_Copy.ShortcutKeys = CType((Keys.Control Or Keys.C), Keys)
        Me.TS_Copy.Size = New Size(346, 38)
        Me.TS_Copy.Text = "Copier"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New Size(343, 6)
        '
        'TS_Paste
        '
        Me.TS_Paste.Image = My.Resources.Resources.Paste
        Me.TS_Paste.Name = "TS_Paste"
        Me.TS_Paste.ShortcutKeys = CType((Keys.Control Or Keys.V), Keys)
        Me.TS_Paste.Size = New Size(346, 38)
        Me.TS_Paste.Text = "Coller"
        '
        'TS_PasteRight
        '
        Me.TS_PasteRight.Image = My.Resources.Resources.Paste_Right
        Me.TS_PasteRight.Name = "TS_PasteRight"
        Me.TS_PasteRight.Size = New Size(346, 38)
        Me.TS_PasteRight.Text = "Dupliquer vers la Droite"
        '
        'TS_PasteBottom
        '
        Me.TS_PasteBottom.Image = My.Resources.Resources.PasteBottom
        Me.TS_PasteBottom.Name = "TS_PasteBottom"
        Me.TS_PasteBottom.Size = New Size(346, 38)
        Me.TS_PasteBottom.Text = "Dupliquer vers le Bas"
        '
        'Ts_Del
        '
        Me.Ts_Del.Image = My.Resources.Resources.DelRecord
        Me.Ts_Del.Name = "Ts_Del"
        Me.Ts_Del.ShortcutKeys = Keys.Delete
        Me.Ts_Del.Size = New Size(346, 38)
        Me.Ts_Del.Text = "Supprimer"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New Size(343, 6)
        '
        'TS_Align
        '
        Me.TS_Align.DropDownItems.AddRange(New ToolStripItem() {Me.TS_AlignLeft, Me.TS_AlignCenter, Me.TS_AlignRight, Me.ToolStripSeparator6, Me.TS_AlignTop, Me.TS_AlignMiddle, Me.TS_AlignBottom})
        Me.TS_Align.Name = "TS_Align"
        Me.TS_Align.Size = New Size(346, 38)
        Me.TS_Align.Text = "Alignement"
        '
        'TS_AlignLeft
        '
        Me.TS_AlignLeft.Image = CType(resources.GetObject("TS_AlignLeft.Image"), Image)
        Me.TS_AlignLeft.Name = "TS_AlignLeft"
        Me.TS_AlignLeft.ShortcutKeys = CType((Keys.Control Or Keys.G), Keys)
        Me.TS_AlignLeft.Size = New Size(412, 44)
        Me.TS_AlignLeft.Text = "Aligner à Gauche"
        '
        'TS_AlignCenter
        '
        Me.TS_AlignCenter.Image = CType(resources.GetObject("TS_AlignCenter.Image"), Image)
        Me.TS_AlignCenter.Name = "TS_AlignCenter"
        Me.TS_AlignCenter.Size = New Size(412, 44)
        Me.TS_AlignCenter.Text = "Aligner au Centre"
        '
        'TS_AlignRight
        '
        Me.TS_AlignRight.Image = CType(resources.GetObject("TS_AlignRight.Image"), Image)
        Me.TS_AlignRight.Name = "TS_AlignRight"
        Me.TS_AlignRight.ShortcutKeys = CType((Keys.Control Or Keys.D), Keys)
        Me.TS_AlignRight.Size = New Size(412, 44)
        Me.TS_AlignRight.Text = "Aligner à Droite"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New Size(409, 6)
        '
        'TS_AlignTop
        '
        Me.TS_AlignTop.Image = CType(resources.GetObject("TS_AlignTop.Image"), Image)
        Me.TS_AlignTop.Name = "TS_AlignTop"
        Me.TS_AlignTop.ShortcutKeys = CType((Keys.Control Or Keys.H), Keys)
        Me.TS_AlignTop.Size = New Size(412, 44)
        Me.TS_AlignTop.Text = "Aligner en Haut"
        '
        'TS_AlignMiddle
        '
        Me.TS_AlignMiddle.Image = CType(resources.GetObject("TS_AlignMiddle.Image"), Image)
        Me.TS_AlignMiddle.Name = "TS_AlignMiddle"
        Me.TS_AlignMiddle.Size = New Size(412, 44)
        Me.TS_AlignMiddle.Text = "Aligner au Milieu"
        '
        'TS_AlignBottom
        '
        Me.TS_AlignBottom.Image = CType(resources.GetObject("TS_AlignBottom.Image"), Image)
        Me.TS_AlignBottom.Name = "TS_AlignBottom"
        Me.TS_AlignBottom.ShortcutKeys = CType((Keys.Control Or Keys.B), Keys)
        Me.TS_AlignBottom.Size = New Size(412, 44)
        Me.TS_AlignBottom.Text = "Aligner en Bas"
        '
        'Ts_Size
        '
        Me.Ts_Size.DropDownItems.AddRange(New ToolStripItem() {Me.TS_UniformHeight, Me.TS_UniformWidth, Me.TS_UniformAll})
        Me.Ts_Size.Name = "Ts_Size"
        Me.Ts_Size.Size = New Size(346, 38)
        Me.Ts_Size.Text = "Taille"
        '
        'TS_UniformHeight
        '
        Me.TS_UniformHeight.Image = My.Resources.Resources.Uniformiser_Hauteur
        Me.TS_UniformHeight.Name = "TS_UniformHeight"
        Me.TS_UniformHeight.Size = New Size(479, 44)
        Me.TS_UniformHeight.Text = "Uniformiser la Hauteur"
        '
        'TS_UniformWidth
        '
        Me.TS_UniformWidth.Image = My.Resources.Resources.Uniformiser_Largeur
        Me.TS_UniformWidth.Name = "TS_UniformWidth"
        Me.TS_UniformWidth.Size = New Size(479, 44)
        Me.TS_UniformWidth.Text = "Uniformiser la Largeur"
        '
        'TS_UniformAll
        '
        Me.TS_UniformAll.Image = My.Resources.Resources.Uniformiser_Hauteur_Largeur
        Me.TS_UniformAll.Name = "TS_UniformAll"
        Me.TS_UniformAll.Size = New Size(479, 44)
        Me.TS_UniformAll.Text = "Uniformiser Hauteur et Largeur"
        '
        'Ts_Repartition
        '
        Me.Ts_Repartition.DropDownItems.AddRange(New ToolStripItem() {Me.Ts_RedH, Me.Ts_RedV, Me.ToolStripSeparator9, Me.TS_AugH, Me.TS_AugV, Me.ToolStripSeparator10, Me.TS_RepH, Me.TS_RepV})
        Me.Ts_Repartition.Name = "Ts_Repartition"
        Me.Ts_Repartition.Size = New Size(346, 38)
        Me.Ts_Repartition.Text = "Répartir"
        '
        'Ts_RedH
        '
        Me.Ts_RedH.Image = My.Resources.Resources.RéduireH
        Me.Ts_RedH.Name = "Ts_RedH"
        Me.Ts_RedH.Size = New Size(453, 44)
        Me.Ts_RedH.Text = "Réduire Horizontalement"
        '
        'Ts_RedV
        '
        Me.Ts_RedV.Image = My.Resources.Resources.RéduireV
        Me.Ts_RedV.Name = "Ts_RedV"
        Me.Ts_RedV.Size = New Size(453, 44)
        Me.Ts_RedV.Text = "Réduire Verticalement"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New Size(450, 6)
        '
        'TS_AugH
        '
        Me.TS_AugH.Image = My.Resources.Resources.RéduireH
        Me.TS_AugH.Name = "TS_AugH"
        Me.TS_AugH.Size = New Size(453, 44)
        Me.TS_AugH.Text = "Augmenter Horizontalement"
        '
        'TS_AugV
        '
        Me.TS_AugV.Image = My.Resources.Resources.RéduireV
        Me.TS_AugV.Name = "TS_AugV"
        Me.TS_AugV.Size = New Size(453, 44)
        Me.TS_AugV.Text = "Augmenter Verticalement"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New Size(450, 6)
        '
        'TS_RepH
        '
        Me.TS_RepH.Image = My.Resources.Resources.Répartir_H
        Me.TS_RepH.Name = "TS_RepH"
        Me.TS_RepH.Size = New Size(453, 44)
        Me.TS_RepH.Text = "Horizontalement"
        Me.TS_RepH.ToolTipText = "Répartition Horizontale"
        '
        'TS_RepV
        '
        Me.TS_RepV.Image = My.Resources.Resources.Répartir_V
        Me.TS_RepV.Name = "TS_RepV"
        Me.TS_RepV.Size = New Size(453, 44)
        Me.TS_RepV.Text = "Verticalement"
        Me.TS_RepV.ToolTipText = "Répartition Verticale"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New Size(343, 6)
        '
        'TSPlanM
        '
        Me.TSPlanM.Image = My.Resources.Resources.Arrière_Plan
        Me.TSPlanM.Name = "TSPlanM"
        Me.TSPlanM.Size = New Size(346, 38)
        Me.TSPlanM.Text = "Reculer d'un plan"
        '
        'TSPlanP
        '
        Me.TSPlanP.Image = My.Resources.Resources.PremierPlan
        Me.TSPlanP.Name = "TSPlanP"
        Me.TSPlanP.Size = New Size(346, 38)
        Me.TSPlanP.Text = "Avancer d'un plan"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New Size(343, 6)
        '
        'InsérerToolStripMenuItem
        '
        Me.InsérerToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.TS_InsText, Me.TS_InsLine, Me.TS_InsRect, Me.TS_Table, Me.TS_Polygrid, Me.TS_InsSubReport, Me.TS_InsGraphic, Me.TS_InsQRCode, Me.TS_Drawing})
        Me.InsérerToolStripMenuItem.Name = "InsérerToolStripMenuItem"
        Me.InsérerToolStripMenuItem.Size = New Size(346, 38)
        Me.InsérerToolStripMenuItem.Text = "Insérer"
        '
        'TS_InsText
        '
        Me.TS_InsText.Image = CType(resources.GetObject("TS_InsText.Image"), Image)
        Me.TS_InsText.Name = "TS_InsText"
        Me.TS_InsText.ShortcutKeys = Keys.Insert
        Me.TS_InsText.Size = New Size(406, 44)
        Me.TS_InsText.Text = "Zone de Texte"
        '
        'TS_InsLine
        '
        Me.TS_InsLine.Image = My.Resources.Resources.Line
        Me.TS_InsLine.Name = "TS_InsLine"
        Me.TS_InsLine.ShortcutKeys = CType((Keys.Control Or Keys.L), Keys)
        Me.TS_InsLine.Size = New Size(406, 44)
        Me.TS_InsLine.Text = "Ligne"
        '
        'TS_InsRect
        '
        Me.TS_InsRect.Image = My.Resources.Resources.Rectangle
        Me.TS_InsRect.Name = "TS_InsRect"
        Me.TS_InsRect.ShortcutKeys = CType((Keys.Control Or Keys.R), Keys)
        Me.TS_InsRect.Size = New Size(406, 44)
        Me.TS_InsRect.Text = "Rectangle"
        '
        'TS_Table
        '
        Me.TS_Table.Image = My.Resources.Resources.BorderAll
        Me.TS_Table.Name = "TS_Table"
        Me.TS_Table.Size = New Size(406, 44)
        Me.TS_Table.Text = "Tableau"
        '
        'TS_Polygrid
        '
        Me.TS_Polygrid.Image = My.Resources.Resources.Ok
        Me.TS_Polygrid.Name = "TS_Polygrid"
        Me.TS_Polygrid.Size = New Size(406, 44)
        Me.TS_Polygrid.Text = "Grille de Données"
        '
        'TS_InsSubReport
        '
        Me.TS_InsSubReport.Image = My.Resources.Resources.SubReport
        Me.TS_InsSubReport.Name = "TS_InsSubReport"
        Me.TS_InsSubReport.Size = New Size(406, 44)
        Me.TS_InsSubReport.Text = "Sous Etat"
        '
        'TS_InsGraphic
        '
        Me.TS_InsGraphic.Image = My.Resources.Resources.Graphique
        Me.TS_InsGraphic.Name = "TS_InsGraphic"
        Me.TS_InsGraphic.Size = New Size(406, 44)
        Me.TS_InsGraphic.Text = "Graphique"
        '
        'TS_InsQRCode
        '
        Me.TS_InsQRCode.Image = My.Resources.Resources.QRCode
        Me.TS_InsQRCode.Name = "TS_InsQRCode"
        Me.TS_InsQRCode.Size = New Size(406, 44)
        Me.TS_InsQRCode.Text = "QRCode"
        '
        'TS_Drawing
        '
        Me.TS_Drawing.Image = My.Resources.Resources.Dessin
        Me.TS_Drawing.Name = "TS_Drawing"
        Me.TS_Drawing.Size = New Size(406, 44)
        Me.TS_Drawing.Text = "Zone de Dessin"
        '
        'TSCalcul
        '
        Me.TSCalcul.DropDownItems.AddRange(New ToolStripItem() {Me.TSSum, Me.TSCount, Me.TSAvg, Me.TSMin, Me.TSMax, Me.TSVar, Me.TSStdev})
        Me.TSCalcul.Name = "TSCalcul"
        Me.TSCalcul.Size = New Size(346, 38)
        Me.TSCalcul.Text = "Insérer un calcul"
        '
        'TSSum
        '
        Me.TSSum.Name = "TSSum"
        Me.TSSum.Size = New Size(258, 44)
        Me.TSSum.Text = "Somme"
        '
        'TSCount
        '
        Me.TSCount.Name = "TSCount"
        Me.TSCount.Size = New Size(258, 44)
        Me.TSCount.Text = "Comptage"
        '
        'TSAvg
        '
        Me.TSAvg.Name = "TSAvg"
        Me.TSAvg.Size = New Size(258, 44)
        Me.TSAvg.Text = "Moyenne"
        '
        'TSMin
        '
        Me.TSMin.Name = "TSMin"
        Me.TSMin.Size = New Size(258, 44)
        Me.TSMin.Text = "Min"
        '
        'TSMax
        '
        Me.TSMax.Name = "TSMax"
        Me.TSMax.Size = New Size(258, 44)
        Me.TSMax.Text = "Max"
        '
        'TSVar
        '
        Me.TSVar.Name = "TSVar"
        Me.TSVar.Size = New Size(258, 44)
        Me.TSVar.Text = "Variance"
        '
        'TSStdev
        '
        Me.TSStdev.Name = "TSStdev"
        Me.TSStdev.Size = New Size(258, 44)
        Me.TSStdev.Text = "Ecart Type"
        '
        'TSZoom1
        '
        Me.TSZoom1.Image = My.Resources.Resources.Search
        Me.TSZoom1.Name = "TSZoom1"
        Me.TSZoom1.Size = New Size(346, 38)
        Me.TSZoom1.Text = "Zoom 1:1"
        '
        'CmnuSG
        '
        Me.CmnuSG.ImageScalingSize = New Size(20, 20)
        Me.CmnuSG.Items.AddRange(New ToolStripItem() {Me.TS_Definition, Me.ToolStripSeparator4, Me.TS_InsSectionBefore, Me.TS_InsSectionAfter, Me.Sep_Ins1, Me.TS_CopySection, Me.Ts_PasteSection, Me.TS_DelSection, Me.ToolStripSeparator8, Me.TS_InsGroupParent, Me.TS_InsGroupChild, Me.Sep_Group1, Me.TS_InsHeaderGroup, Me.TS_InsFooterGroup, Me.Sep_Group2, Me.TS_DelGroup, Me.TS_InsPageHeader, Me.TS_InsPageFooter})
        Me.CmnuSG.Name = "CmnuGroup"
        Me.CmnuSG.Size = New Size(427, 710)
        '
        'TS_Definition
        '
        Me.TS_Definition.BackColor = SystemColors.ControlLight
        Me.TS_Definition.DisplayStyle = ToolStripItemDisplayStyle.Text
        Me.TS_Definition.Enabled = False
        Me.TS_Definition.Font = New Font("Segoe UI", 12.0!)
        Me.TS_Definition.Name = "TS_Definition"
        Me.TS_Definition.Size = New Size(426, 52)
        Me.TS_Definition.Text = "Définition"
        Me.TS_Definition.TextAlign = ContentAlignment.MiddleLeft
        Me.TS_Definition.TextImageRelation = TextImageRelation.Overlay
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New Size(423, 6)
        '
        'TS_InsSectionBefore
        '
        Me.TS_InsSectionBefore.Image = My.Resources.Resources.OnTop
        Me.TS_InsSectionBefore.Name = "TS_InsSectionBefore"
        Me.TS_InsSectionBefore.Size = New Size(426, 52)
        Me.TS_InsSectionBefore.Text = "Insérer une Section au-dessus"
        '
        'TS_InsSectionAfter
        '
        Me.TS_InsSectionAfter.Image = My.Resources.Resources.OnBottom
        Me.TS_InsSectionAfter.Name = "TS_InsSectionAfter"
        Me.TS_InsSectionAfter.Size = New Size(426, 52)
        Me.TS_InsSectionAfter.Text = "Insérer une Section au-dessous"
        '
        'Sep_Ins1
        '
        Me.Sep_Ins1.Name = "Sep_Ins1"
        Me.Sep_Ins1.Size = New Size(423, 6)
        '
        'TS_CopySection
        '
        Me.TS_CopySection.Image = My.Resources.Resources.Copy
        Me.TS_CopySection.Name = "TS_CopySection"
        Me.TS_CopySection.Size = New Size(426, 52)
        Me.TS_CopySection.Text = "Copier la Section"
        '
        'Ts_PasteSection
        '
        Me.Ts_PasteSection.Image = My.Resources.Resources.Paste
        Me.Ts_PasteSection.Name = "Ts_PasteSection"
        Me.Ts_PasteSection.Size = New Size(426, 52)
        Me.Ts_PasteSection.Text = "Coller la Section"
        '
        'TS_DelSection
        '
        Me.TS_DelSection.Image = My.Resources.Resources.DelRecord
        Me.TS_DelSection.Name = "TS_DelSection"
        Me.TS_DelSection.Size = New Size(426, 52)
        Me.TS_DelSection.Text = "Supprimer la Section"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New Size(423, 6)
        '
        'TS_InsGroupParent
        '
        Me.TS_InsGroupParent.Image = My.Resources.Resources.icon_firstpage
        Me.TS_InsGroupParent.Name = "TS_InsGroupParent"
        Me.TS_InsGroupParent.Size = New Size(426, 52)
        Me.TS_InsGroupParent.Text = "Insérer un Groupe Parent"
        '
        'TS_InsGroupChild
        '
        Me.TS_InsGroupChild.Image = My.Resources.Resources.icon_lastpage
        Me.TS_InsGroupChild.Name = "TS_InsGroupChild"
        Me.TS_InsGroupChild.Size = New Size(426, 52)
        Me.TS_InsGroupChild.Text = "Insérer un Groupe Enfant"
        '
        'Sep_Group1
        '
        Me.Sep_Group1.Name = "Sep_Group1"
        Me.Sep_Group1.Size = New Size(423, 6)
        '
        'TS_InsHeaderGroup
        '
        Me.TS_InsHeaderGroup.Image = My.Resources.Resources.Groupe
        Me.TS_InsHeaderGroup.Name = "TS_InsHeaderGroup"
        Me.TS_InsHeaderGroup.Size = New Size(426, 52)
        Me.TS_InsHeaderGroup.Text = "Insérer une En-tête de Groupe"
        '
        'TS_InsFooterGroup
        '
        Me.TS_InsFooterGroup.Image = My.Resources.Resources.Pied_Groupe
        Me.TS_InsFooterGroup.Name = "TS_InsFooterGroup"
        Me.TS_InsFooterGroup.Size = New Size(426, 52)
        Me.TS_InsFooterGroup.Text = "Insérer un pied de Groupe"
        '
        'Sep_Group2
        '
        Me.Sep_Group2.Name = "Sep_Group2"
        Me.Sep_Group2.Size = New Size(423, 6)
        '
        'TS_DelGroup
        '
        Me.TS_DelGroup.Image = My.Resources.Resources.DelRecord
        Me.TS_DelGroup.Name = "TS_DelGroup"
        Me.TS_DelGroup.Size = New Size(426, 52)
        Me.TS_DelGroup.Text = "Supprimer le Groupe"
        '
        'TS_InsPageHeader
        '
        Me.TS_InsPageHeader.Image = My.Resources.Resources.Groupe
        Me.TS_InsPageHeader.Name = "TS_InsPageHeader"
        Me.TS_InsPageHeader.Size = New Size(426, 52)
        Me.TS_InsPageHeader.Text = "Ajouter une En-Tête de Page"
        '
        'TS_InsPageFooter
        '
        Me.TS_InsPageFooter.Image = My.Resources.Resources.Pied_Groupe
        Me.TS_InsPageFooter.Name = "TS_InsPageFooter"
        Me.TS_InsPageFooter.Size = New Size(426, 52)
        Me.TS_InsPageFooter.Text = "Ajouter un Pied de Page"
        '
        'CmnuPreview
        '
        Me.CmnuPreview.ImageScalingSize = New Size(20, 20)
        Me.CmnuPreview.Items.AddRange(New ToolStripItem() {Me.TS_NextPage, Me.TS_PreviousPage, Me.ToolStripSeparator2, Me.TSP_Copy, Me.TS_Refresh, Me.TS_Print, Me.ToolStripSeparator1, Me.TSZoom1_1, Me.TSZoomPP, Me.TSZoomLP, Me.ToolStripSeparator3, Me.TS_Create})
        Me.CmnuPreview.Name = "Cmnu"
        Me.CmnuPreview.Size = New Size(390, 364)
        '
        'TS_NextPage
        '
        Me.TS_NextPage.Image = My.Resources.Resources.GoForward1
        Me.TS_NextPage.Name = "TS_NextPage"
        Me.TS_NextPage.ShortcutKeys = Keys.F12
        Me.TS_NextPage.Size = New Size(389, 38)
        Me.TS_NextPage.Text = "Page Suivante"
        '
        'TS_PreviousPage
        '
        Me.TS_PreviousPage.Image = My.Resources.Resources.GoBack1
        Me.TS_PreviousPage.Name = "TS_PreviousPage"
        Me.TS_PreviousPage.ShortcutKeys = Keys.F11
        Me.TS_PreviousPage.Size = New Size(389, 38)
        Me.TS_PreviousPage.Text = "Page Précédente"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New Size(386, 6)
        '
        'TSP_Copy
        '
        Me.TSP_Copy.Image = My.Resources.Resources.Copy
        Me.TSP_Copy.Name = "TSP_Copy"
        Me.TSP_Copy.ShortcutKeys = CType((Keys.Control Or Keys.C), Keys)
        Me.TSP_Copy.Size = New Size(389, 38)
        Me.TSP_Copy.Text = "Copier"
        '
        'TS_Refresh
        '
        Me.TS_Refresh.Image = My.Resources.Resources.Execute
        Me.TS_Refresh.Name = "TS_Refresh"
        Me.TS_Refresh.ShortcutKeys = Keys.F5
        Me.TS_Refresh.Size = New Size(389, 38)
        Me.TS_Refresh.Text = "Actualiser"
        '
        'TS_Print
        '
        Me.TS_Print.Image = My.Resources.Resources.Print
        Me.TS_Print.Name = "TS_Print"
        Me.TS_Print.ShortcutKeys = CType((Keys.Control Or Keys.P), Keys)
        Me.TS_Print.Size = New Size(389, 38)
        Me.TS_Print.Text = "Imprimer"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New Size(386, 6)
        '
        'TSZoom1_1
        '
        Me.TSZoom1_1.Image = My.Resources.Resources.Search
        Me.TSZoom1_1.Name = "TSZoom1_1"
        Me.TSZoom1_1.ShortcutKeys = CType((Keys.Control Or Keys.I), Keys)
        Me.TSZoom1_1.Size = New Size(389, 38)
        Me.TSZoom1_1.Text = "Zoom 1:1"
        '
        'TSZoomPP
        '
        Me.TSZoomPP.Image = My.Resources.Resources.NewItem
        Me.TSZoomPP.Name = "TSZoomPP"
        Me.TSZoomPP.ShortcutKeys = CType((Keys.Control Or Keys.H), Keys)
        Me.TSZoomPP.Size = New Size(389, 38)
        Me.TSZoomPP.Text = "Zoom Pleine Page"
        '
        'TSZoomLP
        '
        Me.TSZoomLP.Image = My.Resources.Resources.Tactile
        Me.TSZoomLP.Name = "TSZoomLP"
        Me.TSZoomLP.ShortcutKeys = CType((Keys.Control Or Keys.W), Keys)
        Me.TSZoomLP.Size = New Size(389, 38)
        Me.TSZoomLP.Text = "Zoom Largeur Page"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New Size(386, 6)
        '
        'TS_Create
        '
        Me.TS_Create.Image = My.Resources.Resources.Parameters
        Me.TS_Create.Name = "TS_Create"
        Me.TS_Create.ShortcutKeys = Keys.F8
        Me.TS_Create.Size = New Size(389, 38)
        Me.TS_Create.Text = "Mode Création"
        '
        'PolyReportBuild
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New SizeF(13.0!, 32.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = Color.DimGray
        Me.ContextMenuStrip = Me.Cmnu
        Me.DoubleBuffered = True
        Me.Margin = New Padding(5, 4, 5, 4)
        Me.Name = "PolyReportBuild"
        Me.Size = New Size(868, 930)
        Me.Cmnu.ResumeLayout(False)
        Me.CmnuSG.ResumeLayout(False)
        Me.CmnuPreview.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
