Partial Class PolyReportDesign
    Inherits System.Windows.Forms.UserControl

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolyReportDesign))
        Me.Pnl_CreateMode = New System.Windows.Forms.Panel()
        Me.BtnRecup = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Btn_Cut = New System.Windows.Forms.Button()
        Me.Btn_Copy = New System.Windows.Forms.Button()
        Me.Btn_PasteUnder = New System.Windows.Forms.Button()
        Me.Btn_PasteRight = New System.Windows.Forms.Button()
        Me.Btn_Paste = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnSave = New System.Windows.Forms.Button()
        Me.Lbl_NotUsed = New System.Windows.Forms.Label()
        Me.Btn_Xml = New System.Windows.Forms.Button()
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TS_Report = New System.Windows.Forms.ToolStripSplitButton()
        Me.TS_NewPolyReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ts_DeletePolyReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_OpenPolyReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.Ts_CopyPolyReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ts_PastePolyReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.Btn_Delete = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Btn_Justify = New System.Windows.Forms.Button()
        Me.Btn_PlanP = New System.Windows.Forms.Button()
        Me.Btn_PlanM = New System.Windows.Forms.Button()
        Me.Bn_RepVert = New System.Windows.Forms.Button()
        Me.Btn_RepHoriz = New System.Windows.Forms.Button()
        Me.Btn_UniformAll = New System.Windows.Forms.Button()
        Me.Btn_UniformHeight = New System.Windows.Forms.Button()
        Me.Btn_UniformWidth = New System.Windows.Forms.Button()
        Me.Btn_AlignsBottom = New System.Windows.Forms.Button()
        Me.Btn_AlignsMiddle = New System.Windows.Forms.Button()
        Me.Btn_AlignsTop = New System.Windows.Forms.Button()
        Me.Btn_AlignsRight = New System.Windows.Forms.Button()
        Me.Btn_AlignsCenter = New System.Windows.Forms.Button()
        Me.Btn_AlignsLeft = New System.Windows.Forms.Button()
        Me.Btn_AlignBottom = New System.Windows.Forms.Button()
        Me.Btn_AlignMiddle = New System.Windows.Forms.Button()
        Me.Btn_AlignTop = New System.Windows.Forms.Button()
        Me.Btn_AlignLeft = New System.Windows.Forms.Button()
        Me.Btn_AlignRight = New System.Windows.Forms.Button()
        Me.Btn_AlignCenter = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Btn_FontMoins = New System.Windows.Forms.Button()
        Me.Btn_FontPlus = New System.Windows.Forms.Button()
        Me.Btn_Pinceau = New System.Windows.Forms.Button()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.TS_Objects = New System.Windows.Forms.ToolStripSplitButton()
        Me.TS_TextBox = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ts_Line = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Rectangle = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Table = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ts_Polygrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_SubReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Image = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Graphic = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_QRCode = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Drawing = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Border = New System.Windows.Forms.ToolStrip()
        Me.TS_Border = New System.Windows.Forms.ToolStripSplitButton()
        Me.TS_BorderAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_BorderNone = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_BorderLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_BorderTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_BorderRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_BorderBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_BorderColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.Btn_Redo = New System.Windows.Forms.Button()
        Me.Btn_Format = New System.Windows.Forms.Button()
        Me.Btn_ForeColor = New System.Windows.Forms.Button()
        Me.Btn_BackColor = New System.Windows.Forms.Button()
        Me.Btn_Underline = New System.Windows.Forms.Button()
        Me.Btn_Italic = New System.Windows.Forms.Button()
        Me.Btn_Bold = New System.Windows.Forms.Button()
        Me.Btn_Undo = New System.Windows.Forms.Button()
        Me.Cb_Size = New System.Windows.Forms.ComboBox()
        Me.Cb_Font = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Sp = New System.Windows.Forms.SplitContainer()
        Me.Btn_ClosePreview = New System.Windows.Forms.Button()
        Me.Tc = New System.Windows.Forms.TabControl()
        Me.CmnuTc = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCloseAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSClosedAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpRight = New System.Windows.Forms.SplitContainer()
        Me.Pg = New Sequoia_PX_NET.PolyGrid()
        Me.PgPolyreports = New Sequoia_PX_NET.PolyGrid()
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        Me.Pnl_CreateMode.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.TSM_Border.SuspendLayout()
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Sp.Panel1.SuspendLayout()
        Me.Sp.Panel2.SuspendLayout()
        Me.Sp.SuspendLayout()
        Me.CmnuTc.SuspendLayout()
        CType(Me.SpRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SpRight.Panel1.SuspendLayout()
        Me.SpRight.Panel2.SuspendLayout()
        Me.SpRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'Pnl_CreateMode
        '
        Me.Pnl_CreateMode.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Pnl_CreateMode.Controls.Add(Me.BtnRecup)
        Me.Pnl_CreateMode.Controls.Add(Me.Panel2)
        Me.Pnl_CreateMode.Controls.Add(Me.BtnSave)
        Me.Pnl_CreateMode.Controls.Add(Me.Lbl_NotUsed)
        Me.Pnl_CreateMode.Controls.Add(Me.Btn_Xml)
        Me.Pnl_CreateMode.Controls.Add(Me.Btn_Close)
        Me.Pnl_CreateMode.Controls.Add(Me.Panel5)
        Me.Pnl_CreateMode.Controls.Add(Me.Panel1)
        Me.Pnl_CreateMode.Controls.Add(Me.Panel3)
        Me.Pnl_CreateMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pnl_CreateMode.ForeColor = System.Drawing.Color.White
        Me.Pnl_CreateMode.Location = New System.Drawing.Point(0, 0)
        Me.Pnl_CreateMode.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Pnl_CreateMode.Name = "Pnl_CreateMode"
        Me.Pnl_CreateMode.Size = New System.Drawing.Size(1571, 110)
        Me.Pnl_CreateMode.TabIndex = 3
        '
        'BtnRecup
        '
        Me.BtnRecup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRecup.BackColor = System.Drawing.Color.Transparent
        Me.BtnRecup.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.BtnRecup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.BtnRecup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnRecup.ForeColor = System.Drawing.Color.White
        Me.BtnRecup.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Asterisk
        Me.BtnRecup.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BtnRecup.Location = New System.Drawing.Point(1290, 6)
        Me.BtnRecup.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnRecup.Name = "BtnRecup"
        Me.BtnRecup.Size = New System.Drawing.Size(70, 77)
        Me.BtnRecup.TabIndex = 25
        Me.BtnRecup.Text = "Récupérer"
        Me.BtnRecup.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Tp.SetToolTip(Me.BtnRecup, "Vous permet de récupérer un Polyreport avant la dernière sauvegarde " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Ce bouton est a" &
        "ccessible que si le dernier Polyreport à échoué en Préviualisation)")
        Me.BtnRecup.UseVisualStyleBackColor = False
        Me.BtnRecup.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Btn_Cut)
        Me.Panel2.Controls.Add(Me.Btn_Copy)
        Me.Panel2.Controls.Add(Me.Btn_PasteUnder)
        Me.Panel2.Controls.Add(Me.Btn_PasteRight)
        Me.Panel2.Controls.Add(Me.Btn_Paste)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel2.Location = New System.Drawing.Point(902, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(106, 110)
        Me.Panel2.TabIndex = 32
        '
        'Btn_Cut
        '
        Me.Btn_Cut.BackColor = System.Drawing.Color.White
        Me.Btn_Cut.BackgroundImage = Global.Sequoia_PX_NET.My.Resources.Resources.Cut
        Me.Btn_Cut.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Btn_Cut.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Cut.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Cut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Cut.Location = New System.Drawing.Point(35, 29)
        Me.Btn_Cut.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Cut.Name = "Btn_Cut"
        Me.Btn_Cut.Size = New System.Drawing.Size(32, 34)
        Me.Btn_Cut.TabIndex = 18
        Me.Tp.SetToolTip(Me.Btn_Cut, "Couper la sélection")
        Me.Btn_Cut.UseVisualStyleBackColor = False
        '
        'Btn_Copy
        '
        Me.Btn_Copy.BackColor = System.Drawing.Color.White
        Me.Btn_Copy.BackgroundImage = Global.Sequoia_PX_NET.My.Resources.Resources.Copy
        Me.Btn_Copy.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Btn_Copy.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Copy.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Copy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Copy.Location = New System.Drawing.Point(2, 29)
        Me.Btn_Copy.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Copy.Name = "Btn_Copy"
        Me.Btn_Copy.Size = New System.Drawing.Size(32, 34)
        Me.Btn_Copy.TabIndex = 17
        Me.Tp.SetToolTip(Me.Btn_Copy, "Copier la sélection")
        Me.Btn_Copy.UseVisualStyleBackColor = False
        '
        'Btn_PasteUnder
        '
        Me.Btn_PasteUnder.BackColor = System.Drawing.Color.White
        Me.Btn_PasteUnder.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_PasteUnder.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_PasteUnder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_PasteUnder.Image = Global.Sequoia_PX_NET.My.Resources.Resources.PastTopBottom
        Me.Btn_PasteUnder.Location = New System.Drawing.Point(69, 67)
        Me.Btn_PasteUnder.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_PasteUnder.Name = "Btn_PasteUnder"
        Me.Btn_PasteUnder.Size = New System.Drawing.Size(32, 34)
        Me.Btn_PasteUnder.TabIndex = 16
        Me.Tp.SetToolTip(Me.Btn_PasteUnder, "Coller avec décalage vers le bas" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur Ctrl pour décalage vers le haut")
        Me.Btn_PasteUnder.UseVisualStyleBackColor = False
        '
        'Btn_PasteRight
        '
        Me.Btn_PasteRight.BackColor = System.Drawing.Color.White
        Me.Btn_PasteRight.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_PasteRight.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_PasteRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_PasteRight.Image = Global.Sequoia_PX_NET.My.Resources.Resources.PasteLeftRight
        Me.Btn_PasteRight.Location = New System.Drawing.Point(35, 67)
        Me.Btn_PasteRight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_PasteRight.Name = "Btn_PasteRight"
        Me.Btn_PasteRight.Size = New System.Drawing.Size(32, 34)
        Me.Btn_PasteRight.TabIndex = 15
        Me.Tp.SetToolTip(Me.Btn_PasteRight, "Coller avec décalage vers la droite" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur Ctrl pour décalage vers l" &
        "a gauche")
        Me.Btn_PasteRight.UseVisualStyleBackColor = False
        '
        'Btn_Paste
        '
        Me.Btn_Paste.BackColor = System.Drawing.Color.White
        Me.Btn_Paste.BackgroundImage = Global.Sequoia_PX_NET.My.Resources.Resources.Paste
        Me.Btn_Paste.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Btn_Paste.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Paste.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Paste.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Paste.Location = New System.Drawing.Point(2, 67)
        Me.Btn_Paste.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Paste.Name = "Btn_Paste"
        Me.Btn_Paste.Size = New System.Drawing.Size(32, 34)
        Me.Btn_Paste.TabIndex = 14
        Me.Tp.SetToolTip(Me.Btn_Paste, "Coller avec décalage de 5mm ")
        Me.Btn_Paste.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Tan
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 22)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Copier-Coller"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnSave.ForeColor = System.Drawing.Color.White
        Me.BtnSave.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Save
        Me.BtnSave.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BtnSave.Location = New System.Drawing.Point(1364, 5)
        Me.BtnSave.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(79, 77)
        Me.BtnSave.TabIndex = 31
        Me.BtnSave.Text = "Enregistrer"
        Me.BtnSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BtnSave.UseVisualStyleBackColor = True
        '
        'Lbl_NotUsed
        '
        Me.Lbl_NotUsed.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_NotUsed.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Lbl_NotUsed.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_NotUsed.ForeColor = System.Drawing.Color.White
        Me.Lbl_NotUsed.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Attention
        Me.Lbl_NotUsed.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lbl_NotUsed.Location = New System.Drawing.Point(1396, 83)
        Me.Lbl_NotUsed.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_NotUsed.Name = "Lbl_NotUsed"
        Me.Lbl_NotUsed.Size = New System.Drawing.Size(171, 23)
        Me.Lbl_NotUsed.TabIndex = 30
        Me.Lbl_NotUsed.Text = "Polyreport Inutilisé"
        Me.Lbl_NotUsed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lbl_NotUsed.Visible = False
        '
        'Btn_Xml
        '
        Me.Btn_Xml.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Xml.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Xml.ForeColor = System.Drawing.Color.White
        Me.Btn_Xml.Image = CType(resources.GetObject("Btn_Xml.Image"), System.Drawing.Image)
        Me.Btn_Xml.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Btn_Xml.Location = New System.Drawing.Point(1448, 5)
        Me.Btn_Xml.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Xml.Name = "Btn_Xml"
        Me.Btn_Xml.Size = New System.Drawing.Size(53, 77)
        Me.Btn_Xml.TabIndex = 22
        Me.Btn_Xml.Text = "Xml"
        Me.Btn_Xml.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_Xml.UseVisualStyleBackColor = True
        '
        'Btn_Close
        '
        Me.Btn_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Close.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Close.ForeColor = System.Drawing.Color.White
        Me.Btn_Close.Image = CType(resources.GetObject("Btn_Close.Image"), System.Drawing.Image)
        Me.Btn_Close.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Btn_Close.Location = New System.Drawing.Point(1505, 5)
        Me.Btn_Close.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(65, 77)
        Me.Btn_Close.TabIndex = 19
        Me.Btn_Close.Text = "Fermer l'Editeur d'Etat"
        Me.Btn_Close.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.ToolStrip1)
        Me.Panel5.Controls.Add(Me.Btn_Delete)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel5.Location = New System.Drawing.Point(771, 0)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(131, 110)
        Me.Panel5.TabIndex = 4
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_Report})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Table
        Me.ToolStrip1.Location = New System.Drawing.Point(4, 70)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(119, 28)
        Me.ToolStrip1.TabIndex = 18
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TS_Report
        '
        Me.TS_Report.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_NewPolyReport, Me.Ts_DeletePolyReport, Me.ToolStripSeparator3, Me.TS_OpenPolyReport, Me.ToolStripSeparator10, Me.Ts_CopyPolyReport, Me.Ts_PastePolyReport})
        Me.TS_Report.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.TS_Report.Image = CType(resources.GetObject("TS_Report.Image"), System.Drawing.Image)
        Me.TS_Report.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Report.Name = "TS_Report"
        Me.TS_Report.Size = New System.Drawing.Size(118, 25)
        Me.TS_Report.Text = "Polyreport"
        Me.TS_Report.ToolTipText = "Gestion des Polyreports"
        '
        'TS_NewPolyReport
        '
        Me.TS_NewPolyReport.Image = Global.Sequoia_PX_NET.My.Resources.Resources.NewRecord
        Me.TS_NewPolyReport.Name = "TS_NewPolyReport"
        Me.TS_NewPolyReport.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) Or System.Windows.Forms.Keys.Insert), System.Windows.Forms.Keys)
        Me.TS_NewPolyReport.Size = New System.Drawing.Size(343, 26)
        Me.TS_NewPolyReport.Text = "Nouveau Polyreport"
        '
        'Ts_DeletePolyReport
        '
        Me.Ts_DeletePolyReport.Image = Global.Sequoia_PX_NET.My.Resources.Resources.DelRecord
        Me.Ts_DeletePolyReport.Name = "Ts_DeletePolyReport"
        Me.Ts_DeletePolyReport.Size = New System.Drawing.Size(343, 26)
        Me.Ts_DeletePolyReport.Text = "Supprimer le Polyreport"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(340, 6)
        '
        'TS_OpenPolyReport
        '
        Me.TS_OpenPolyReport.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Open
        Me.TS_OpenPolyReport.Name = "TS_OpenPolyReport"
        Me.TS_OpenPolyReport.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.TS_OpenPolyReport.Size = New System.Drawing.Size(343, 26)
        Me.TS_OpenPolyReport.Text = "Ouvrir un Polyreport"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(340, 6)
        '
        'Ts_CopyPolyReport
        '
        Me.Ts_CopyPolyReport.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Copy
        Me.Ts_CopyPolyReport.Name = "Ts_CopyPolyReport"
        Me.Ts_CopyPolyReport.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.Ts_CopyPolyReport.Size = New System.Drawing.Size(343, 26)
        Me.Ts_CopyPolyReport.Text = "Copier ce Polyreport"
        '
        'Ts_PastePolyReport
        '
        Me.Ts_PastePolyReport.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Paste
        Me.Ts_PastePolyReport.Name = "Ts_PastePolyReport"
        Me.Ts_PastePolyReport.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.Ts_PastePolyReport.Size = New System.Drawing.Size(343, 26)
        Me.Ts_PastePolyReport.Text = "Coller un Polyreport"
        '
        'Btn_Delete
        '
        Me.Btn_Delete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Btn_Delete.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Delete.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Delete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Delete.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Delete.ForeColor = System.Drawing.Color.White
        Me.Btn_Delete.Image = Global.Sequoia_PX_NET.My.Resources.Resources.DelRecord
        Me.Btn_Delete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Btn_Delete.Location = New System.Drawing.Point(4, 29)
        Me.Btn_Delete.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Delete.Name = "Btn_Delete"
        Me.Btn_Delete.Size = New System.Drawing.Size(119, 34)
        Me.Btn_Delete.TabIndex = 17
        Me.Btn_Delete.Text = "Supprimer"
        Me.Btn_Delete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Btn_Delete.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Tan
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(129, 22)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Actions Générales"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Btn_Justify)
        Me.Panel1.Controls.Add(Me.Btn_PlanP)
        Me.Panel1.Controls.Add(Me.Btn_PlanM)
        Me.Panel1.Controls.Add(Me.Bn_RepVert)
        Me.Panel1.Controls.Add(Me.Btn_RepHoriz)
        Me.Panel1.Controls.Add(Me.Btn_UniformAll)
        Me.Panel1.Controls.Add(Me.Btn_UniformHeight)
        Me.Panel1.Controls.Add(Me.Btn_UniformWidth)
        Me.Panel1.Controls.Add(Me.Btn_AlignsBottom)
        Me.Panel1.Controls.Add(Me.Btn_AlignsMiddle)
        Me.Panel1.Controls.Add(Me.Btn_AlignsTop)
        Me.Panel1.Controls.Add(Me.Btn_AlignsRight)
        Me.Panel1.Controls.Add(Me.Btn_AlignsCenter)
        Me.Panel1.Controls.Add(Me.Btn_AlignsLeft)
        Me.Panel1.Controls.Add(Me.Btn_AlignBottom)
        Me.Panel1.Controls.Add(Me.Btn_AlignMiddle)
        Me.Panel1.Controls.Add(Me.Btn_AlignTop)
        Me.Panel1.Controls.Add(Me.Btn_AlignLeft)
        Me.Panel1.Controls.Add(Me.Btn_AlignRight)
        Me.Panel1.Controls.Add(Me.Btn_AlignCenter)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel1.Location = New System.Drawing.Point(393, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(378, 110)
        Me.Panel1.TabIndex = 2
        '
        'Btn_Justify
        '
        Me.Btn_Justify.BackColor = System.Drawing.Color.White
        Me.Btn_Justify.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Justify.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Justify.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Justify.Image = CType(resources.GetObject("Btn_Justify.Image"), System.Drawing.Image)
        Me.Btn_Justify.Location = New System.Drawing.Point(105, 67)
        Me.Btn_Justify.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Justify.Name = "Btn_Justify"
        Me.Btn_Justify.Size = New System.Drawing.Size(32, 34)
        Me.Btn_Justify.TabIndex = 34
        Me.Tp.SetToolTip(Me.Btn_Justify, "Justifié")
        Me.Btn_Justify.UseVisualStyleBackColor = False
        '
        'Btn_PlanP
        '
        Me.Btn_PlanP.BackColor = System.Drawing.Color.White
        Me.Btn_PlanP.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_PlanP.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_PlanP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_PlanP.Image = Global.Sequoia_PX_NET.My.Resources.Resources.PremierPlan
        Me.Btn_PlanP.Location = New System.Drawing.Point(341, 67)
        Me.Btn_PlanP.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_PlanP.Name = "Btn_PlanP"
        Me.Btn_PlanP.Size = New System.Drawing.Size(32, 34)
        Me.Btn_PlanP.TabIndex = 33
        Me.Tp.SetToolTip(Me.Btn_PlanP, "Avancer d'un plan" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.Btn_PlanP.UseVisualStyleBackColor = False
        '
        'Btn_PlanM
        '
        Me.Btn_PlanM.BackColor = System.Drawing.Color.White
        Me.Btn_PlanM.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_PlanM.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_PlanM.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_PlanM.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Arrière_Plan
        Me.Btn_PlanM.Location = New System.Drawing.Point(341, 29)
        Me.Btn_PlanM.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_PlanM.Name = "Btn_PlanM"
        Me.Btn_PlanM.Size = New System.Drawing.Size(32, 34)
        Me.Btn_PlanM.TabIndex = 32
        Me.Tp.SetToolTip(Me.Btn_PlanM, "Reculer d'un plan")
        Me.Btn_PlanM.UseVisualStyleBackColor = False
        '
        'Bn_RepVert
        '
        Me.Bn_RepVert.BackColor = System.Drawing.Color.White
        Me.Bn_RepVert.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Bn_RepVert.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Bn_RepVert.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Bn_RepVert.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Répartir_V
        Me.Bn_RepVert.Location = New System.Drawing.Point(274, 67)
        Me.Bn_RepVert.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Bn_RepVert.Name = "Bn_RepVert"
        Me.Bn_RepVert.Size = New System.Drawing.Size(32, 34)
        Me.Bn_RepVert.TabIndex = 31
        Me.Tp.SetToolTip(Me.Bn_RepVert, "Réduit l'espace Vertical" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur CTRL pour augementer l'espac" &
        "e" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur MAJ pour répartir verticalement les objets sélectionnés")
        Me.Bn_RepVert.UseVisualStyleBackColor = False
        '
        'Btn_RepHoriz
        '
        Me.Btn_RepHoriz.BackColor = System.Drawing.Color.White
        Me.Btn_RepHoriz.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_RepHoriz.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_RepHoriz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_RepHoriz.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Répartir_H
        Me.Btn_RepHoriz.Location = New System.Drawing.Point(240, 67)
        Me.Btn_RepHoriz.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_RepHoriz.Name = "Btn_RepHoriz"
        Me.Btn_RepHoriz.Size = New System.Drawing.Size(32, 34)
        Me.Btn_RepHoriz.TabIndex = 30
        Me.Tp.SetToolTip(Me.Btn_RepHoriz, "Réduit l'espace horizontal" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur CTRL pour augementer l'espace" &
        Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur MAJ pour répartir horizontalement les objets sélectionn" &
        "és")
        Me.Btn_RepHoriz.UseVisualStyleBackColor = False
        '
        'Btn_UniformAll
        '
        Me.Btn_UniformAll.BackColor = System.Drawing.Color.White
        Me.Btn_UniformAll.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_UniformAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_UniformAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_UniformAll.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Uniformiser_Hauteur_Largeur
        Me.Btn_UniformAll.Location = New System.Drawing.Point(307, 29)
        Me.Btn_UniformAll.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_UniformAll.Name = "Btn_UniformAll"
        Me.Btn_UniformAll.Size = New System.Drawing.Size(32, 34)
        Me.Btn_UniformAll.TabIndex = 29
        Me.Tp.SetToolTip(Me.Btn_UniformAll, "Uniformiser Largeur et Hauteur")
        Me.Btn_UniformAll.UseVisualStyleBackColor = False
        '
        'Btn_UniformHeight
        '
        Me.Btn_UniformHeight.BackColor = System.Drawing.Color.White
        Me.Btn_UniformHeight.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_UniformHeight.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_UniformHeight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_UniformHeight.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Uniformiser_Hauteur
        Me.Btn_UniformHeight.Location = New System.Drawing.Point(274, 29)
        Me.Btn_UniformHeight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_UniformHeight.Name = "Btn_UniformHeight"
        Me.Btn_UniformHeight.Size = New System.Drawing.Size(32, 34)
        Me.Btn_UniformHeight.TabIndex = 28
        Me.Tp.SetToolTip(Me.Btn_UniformHeight, "Uniformiser la Hauteur")
        Me.Btn_UniformHeight.UseVisualStyleBackColor = False
        '
        'Btn_UniformWidth
        '
        Me.Btn_UniformWidth.BackColor = System.Drawing.Color.White
        Me.Btn_UniformWidth.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_UniformWidth.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_UniformWidth.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_UniformWidth.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Uniformiser_Largeur
        Me.Btn_UniformWidth.Location = New System.Drawing.Point(240, 29)
        Me.Btn_UniformWidth.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_UniformWidth.Name = "Btn_UniformWidth"
        Me.Btn_UniformWidth.Size = New System.Drawing.Size(32, 34)
        Me.Btn_UniformWidth.TabIndex = 27
        Me.Tp.SetToolTip(Me.Btn_UniformWidth, "Uniformiser la Largeur")
        Me.Btn_UniformWidth.UseVisualStyleBackColor = False
        '
        'Btn_AlignsBottom
        '
        Me.Btn_AlignsBottom.BackColor = System.Drawing.Color.White
        Me.Btn_AlignsBottom.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignsBottom.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignsBottom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignsBottom.Image = CType(resources.GetObject("Btn_AlignsBottom.Image"), System.Drawing.Image)
        Me.Btn_AlignsBottom.Location = New System.Drawing.Point(207, 67)
        Me.Btn_AlignsBottom.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignsBottom.Name = "Btn_AlignsBottom"
        Me.Btn_AlignsBottom.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignsBottom.TabIndex = 26
        Me.Tp.SetToolTip(Me.Btn_AlignsBottom, "Aligner en Bas")
        Me.Btn_AlignsBottom.UseVisualStyleBackColor = False
        '
        'Btn_AlignsMiddle
        '
        Me.Btn_AlignsMiddle.BackColor = System.Drawing.Color.White
        Me.Btn_AlignsMiddle.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignsMiddle.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignsMiddle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignsMiddle.Image = CType(resources.GetObject("Btn_AlignsMiddle.Image"), System.Drawing.Image)
        Me.Btn_AlignsMiddle.Location = New System.Drawing.Point(173, 67)
        Me.Btn_AlignsMiddle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignsMiddle.Name = "Btn_AlignsMiddle"
        Me.Btn_AlignsMiddle.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignsMiddle.TabIndex = 25
        Me.Tp.SetToolTip(Me.Btn_AlignsMiddle, "Aligner les Milieux")
        Me.Btn_AlignsMiddle.UseVisualStyleBackColor = False
        '
        'Btn_AlignsTop
        '
        Me.Btn_AlignsTop.BackColor = System.Drawing.Color.White
        Me.Btn_AlignsTop.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignsTop.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignsTop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignsTop.Image = CType(resources.GetObject("Btn_AlignsTop.Image"), System.Drawing.Image)
        Me.Btn_AlignsTop.Location = New System.Drawing.Point(139, 67)
        Me.Btn_AlignsTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignsTop.Name = "Btn_AlignsTop"
        Me.Btn_AlignsTop.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignsTop.TabIndex = 24
        Me.Tp.SetToolTip(Me.Btn_AlignsTop, "Aligner en Haut")
        Me.Btn_AlignsTop.UseVisualStyleBackColor = False
        '
        'Btn_AlignsRight
        '
        Me.Btn_AlignsRight.BackColor = System.Drawing.Color.White
        Me.Btn_AlignsRight.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignsRight.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignsRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignsRight.Image = CType(resources.GetObject("Btn_AlignsRight.Image"), System.Drawing.Image)
        Me.Btn_AlignsRight.Location = New System.Drawing.Point(207, 29)
        Me.Btn_AlignsRight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignsRight.Name = "Btn_AlignsRight"
        Me.Btn_AlignsRight.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignsRight.TabIndex = 23
        Me.Tp.SetToolTip(Me.Btn_AlignsRight, "Aligner à Droite")
        Me.Btn_AlignsRight.UseVisualStyleBackColor = False
        '
        'Btn_AlignsCenter
        '
        Me.Btn_AlignsCenter.BackColor = System.Drawing.Color.White
        Me.Btn_AlignsCenter.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignsCenter.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignsCenter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignsCenter.Image = CType(resources.GetObject("Btn_AlignsCenter.Image"), System.Drawing.Image)
        Me.Btn_AlignsCenter.Location = New System.Drawing.Point(173, 29)
        Me.Btn_AlignsCenter.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignsCenter.Name = "Btn_AlignsCenter"
        Me.Btn_AlignsCenter.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignsCenter.TabIndex = 22
        Me.Tp.SetToolTip(Me.Btn_AlignsCenter, "Aligner au centre")
        Me.Btn_AlignsCenter.UseVisualStyleBackColor = False
        '
        'Btn_AlignsLeft
        '
        Me.Btn_AlignsLeft.BackColor = System.Drawing.Color.White
        Me.Btn_AlignsLeft.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignsLeft.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignsLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignsLeft.Image = CType(resources.GetObject("Btn_AlignsLeft.Image"), System.Drawing.Image)
        Me.Btn_AlignsLeft.Location = New System.Drawing.Point(139, 29)
        Me.Btn_AlignsLeft.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignsLeft.Name = "Btn_AlignsLeft"
        Me.Btn_AlignsLeft.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignsLeft.TabIndex = 21
        Me.Tp.SetToolTip(Me.Btn_AlignsLeft, "Aligner à Gauche")
        Me.Btn_AlignsLeft.UseVisualStyleBackColor = False
        '
        'Btn_AlignBottom
        '
        Me.Btn_AlignBottom.BackColor = System.Drawing.Color.White
        Me.Btn_AlignBottom.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignBottom.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignBottom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignBottom.Image = CType(resources.GetObject("Btn_AlignBottom.Image"), System.Drawing.Image)
        Me.Btn_AlignBottom.Location = New System.Drawing.Point(71, 30)
        Me.Btn_AlignBottom.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignBottom.Name = "Btn_AlignBottom"
        Me.Btn_AlignBottom.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignBottom.TabIndex = 18
        Me.Tp.SetToolTip(Me.Btn_AlignBottom, "Alignement vertical Bas")
        Me.Btn_AlignBottom.UseVisualStyleBackColor = False
        '
        'Btn_AlignMiddle
        '
        Me.Btn_AlignMiddle.BackColor = System.Drawing.Color.White
        Me.Btn_AlignMiddle.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignMiddle.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignMiddle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignMiddle.Image = CType(resources.GetObject("Btn_AlignMiddle.Image"), System.Drawing.Image)
        Me.Btn_AlignMiddle.Location = New System.Drawing.Point(37, 30)
        Me.Btn_AlignMiddle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignMiddle.Name = "Btn_AlignMiddle"
        Me.Btn_AlignMiddle.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignMiddle.TabIndex = 17
        Me.Tp.SetToolTip(Me.Btn_AlignMiddle, "Alignement vertical Milieu")
        Me.Btn_AlignMiddle.UseVisualStyleBackColor = False
        '
        'Btn_AlignTop
        '
        Me.Btn_AlignTop.BackColor = System.Drawing.Color.White
        Me.Btn_AlignTop.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignTop.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignTop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignTop.Image = CType(resources.GetObject("Btn_AlignTop.Image"), System.Drawing.Image)
        Me.Btn_AlignTop.Location = New System.Drawing.Point(3, 30)
        Me.Btn_AlignTop.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignTop.Name = "Btn_AlignTop"
        Me.Btn_AlignTop.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignTop.TabIndex = 16
        Me.Tp.SetToolTip(Me.Btn_AlignTop, "Alignement vertical Haut")
        Me.Btn_AlignTop.UseVisualStyleBackColor = False
        '
        'Btn_AlignLeft
        '
        Me.Btn_AlignLeft.BackColor = System.Drawing.Color.White
        Me.Btn_AlignLeft.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignLeft.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignLeft.Image = CType(resources.GetObject("Btn_AlignLeft.Image"), System.Drawing.Image)
        Me.Btn_AlignLeft.Location = New System.Drawing.Point(3, 67)
        Me.Btn_AlignLeft.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignLeft.Name = "Btn_AlignLeft"
        Me.Btn_AlignLeft.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignLeft.TabIndex = 13
        Me.Tp.SetToolTip(Me.Btn_AlignLeft, "Aligner à Gauche")
        Me.Btn_AlignLeft.UseVisualStyleBackColor = False
        '
        'Btn_AlignRight
        '
        Me.Btn_AlignRight.BackColor = System.Drawing.Color.White
        Me.Btn_AlignRight.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignRight.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignRight.Image = CType(resources.GetObject("Btn_AlignRight.Image"), System.Drawing.Image)
        Me.Btn_AlignRight.Location = New System.Drawing.Point(71, 67)
        Me.Btn_AlignRight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignRight.Name = "Btn_AlignRight"
        Me.Btn_AlignRight.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignRight.TabIndex = 15
        Me.Tp.SetToolTip(Me.Btn_AlignRight, "Aligner à Droite")
        Me.Btn_AlignRight.UseVisualStyleBackColor = False
        '
        'Btn_AlignCenter
        '
        Me.Btn_AlignCenter.BackColor = System.Drawing.Color.White
        Me.Btn_AlignCenter.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignCenter.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignCenter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignCenter.Image = CType(resources.GetObject("Btn_AlignCenter.Image"), System.Drawing.Image)
        Me.Btn_AlignCenter.Location = New System.Drawing.Point(37, 67)
        Me.Btn_AlignCenter.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_AlignCenter.Name = "Btn_AlignCenter"
        Me.Btn_AlignCenter.Size = New System.Drawing.Size(32, 34)
        Me.Btn_AlignCenter.TabIndex = 14
        Me.Tp.SetToolTip(Me.Btn_AlignCenter, "Aligner au centre")
        Me.Btn_AlignCenter.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Tan
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(376, 22)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Alignement et Dim"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Btn_FontMoins)
        Me.Panel3.Controls.Add(Me.Btn_FontPlus)
        Me.Panel3.Controls.Add(Me.Btn_Pinceau)
        Me.Panel3.Controls.Add(Me.ToolStrip2)
        Me.Panel3.Controls.Add(Me.TSM_Border)
        Me.Panel3.Controls.Add(Me.Btn_Redo)
        Me.Panel3.Controls.Add(Me.Btn_Format)
        Me.Panel3.Controls.Add(Me.Btn_ForeColor)
        Me.Panel3.Controls.Add(Me.Btn_BackColor)
        Me.Panel3.Controls.Add(Me.Btn_Underline)
        Me.Panel3.Controls.Add(Me.Btn_Italic)
        Me.Panel3.Controls.Add(Me.Btn_Bold)
        Me.Panel3.Controls.Add(Me.Btn_Undo)
        Me.Panel3.Controls.Add(Me.Cb_Size)
        Me.Panel3.Controls.Add(Me.Cb_Font)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(393, 110)
        Me.Panel3.TabIndex = 1
        '
        'Btn_FontMoins
        '
        Me.Btn_FontMoins.BackColor = System.Drawing.Color.White
        Me.Btn_FontMoins.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_FontMoins.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_FontMoins.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_FontMoins.Image = Global.Sequoia_PX_NET.My.Resources.Resources.FontMoins
        Me.Btn_FontMoins.Location = New System.Drawing.Point(189, 29)
        Me.Btn_FontMoins.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_FontMoins.Name = "Btn_FontMoins"
        Me.Btn_FontMoins.Size = New System.Drawing.Size(32, 34)
        Me.Btn_FontMoins.TabIndex = 24
        Me.Tp.SetToolTip(Me.Btn_FontMoins, "Réduire la police de caractère")
        Me.Btn_FontMoins.UseVisualStyleBackColor = False
        '
        'Btn_FontPlus
        '
        Me.Btn_FontPlus.BackColor = System.Drawing.Color.White
        Me.Btn_FontPlus.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_FontPlus.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_FontPlus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_FontPlus.Image = Global.Sequoia_PX_NET.My.Resources.Resources.FontPlus
        Me.Btn_FontPlus.Location = New System.Drawing.Point(155, 29)
        Me.Btn_FontPlus.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_FontPlus.Name = "Btn_FontPlus"
        Me.Btn_FontPlus.Size = New System.Drawing.Size(32, 34)
        Me.Btn_FontPlus.TabIndex = 23
        Me.Tp.SetToolTip(Me.Btn_FontPlus, "Agrandir la police de caractère")
        Me.Btn_FontPlus.UseVisualStyleBackColor = False
        '
        'Btn_Pinceau
        '
        Me.Btn_Pinceau.BackColor = System.Drawing.Color.White
        Me.Btn_Pinceau.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Pinceau.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Pinceau.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Pinceau.Image = CType(resources.GetObject("Btn_Pinceau.Image"), System.Drawing.Image)
        Me.Btn_Pinceau.Location = New System.Drawing.Point(223, 67)
        Me.Btn_Pinceau.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Pinceau.Name = "Btn_Pinceau"
        Me.Btn_Pinceau.Size = New System.Drawing.Size(32, 34)
        Me.Btn_Pinceau.TabIndex = 22
        Me.Tp.SetToolTip(Me.Btn_Pinceau, "Recopier la mise en forme (Police, Couleur)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "de la cellule sélectionnée" &
        " vers la cellule que vous pointerez " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "après avoir cliqué sur ce bou" &
        "ton.")
        Me.Btn_Pinceau.UseVisualStyleBackColor = False
        '
        'ToolStrip2
        '
        Me.ToolStrip2.AutoSize = False
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_Objects})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStrip2.Location = New System.Drawing.Point(256, 69)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(130, 36)
        Me.ToolStrip2.TabIndex = 21
        Me.ToolStrip2.Text = "Objet"
        Me.ToolStrip2.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
        Me.Tp.SetToolTip(Me.ToolStrip2, "Objets")
        '
        'TS_Objects
        '
        Me.TS_Objects.AutoSize = False
        Me.TS_Objects.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_TextBox, Me.Ts_Line, Me.TS_Rectangle, Me.TS_Table, Me.Ts_Polygrid, Me.TS_SubReport, Me.TS_Image, Me.TS_Graphic, Me.TS_QRCode, Me.TS_Drawing})
        Me.TS_Objects.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.TS_Objects.Image = Global.Sequoia_PX_NET.My.Resources.Resources.icon_modifyview
        Me.TS_Objects.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Objects.Name = "TS_Objects"
        Me.TS_Objects.Size = New System.Drawing.Size(113, 28)
        Me.TS_Objects.Text = "Objets"
        Me.TS_Objects.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.TS_Objects.ToolTipText = "Insérer un objet"
        '
        'TS_TextBox
        '
        Me.TS_TextBox.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Zone_Texte
        Me.TS_TextBox.Name = "TS_TextBox"
        Me.TS_TextBox.ShortcutKeys = CType(System.Windows.Forms.Keys.Insert, System.Windows.Forms.Keys)
        Me.TS_TextBox.Size = New System.Drawing.Size(232, 26)
        Me.TS_TextBox.Text = "Zone de Texte"
        Me.TS_TextBox.ToolTipText = "Insérer une zone de texte"
        '
        'Ts_Line
        '
        Me.Ts_Line.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Line
        Me.Ts_Line.Name = "Ts_Line"
        Me.Ts_Line.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.Ts_Line.Size = New System.Drawing.Size(232, 26)
        Me.Ts_Line.Text = "Ligne"
        Me.Ts_Line.ToolTipText = "Insérer une Ligne"
        '
        'TS_Rectangle
        '
        Me.TS_Rectangle.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Rectangle
        Me.TS_Rectangle.Name = "TS_Rectangle"
        Me.TS_Rectangle.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.TS_Rectangle.Size = New System.Drawing.Size(232, 26)
        Me.TS_Rectangle.Text = "Rectangle"
        Me.TS_Rectangle.ToolTipText = "Insérer un Rectangle, que vous pouvez représenter sous forme d'ellipse ou de tria" &
    "ngle."
        '
        'TS_Table
        '
        Me.TS_Table.Image = Global.Sequoia_PX_NET.My.Resources.Resources.BorderAll
        Me.TS_Table.Name = "TS_Table"
        Me.TS_Table.Size = New System.Drawing.Size(232, 26)
        Me.TS_Table.Text = "Tableau"
        '
        'Ts_Polygrid
        '
        Me.Ts_Polygrid.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Ok
        Me.Ts_Polygrid.Name = "Ts_Polygrid"
        Me.Ts_Polygrid.Size = New System.Drawing.Size(232, 26)
        Me.Ts_Polygrid.Text = "Grille de Données"
        '
        'TS_SubReport
        '
        Me.TS_SubReport.Image = Global.Sequoia_PX_NET.My.Resources.Resources.SubReport
        Me.TS_SubReport.Name = "TS_SubReport"
        Me.TS_SubReport.Size = New System.Drawing.Size(232, 26)
        Me.TS_SubReport.Text = "Sous Etat"
        Me.TS_SubReport.ToolTipText = "Insérer un sous-état"
        '
        'TS_Image
        '
        Me.TS_Image.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Image
        Me.TS_Image.Name = "TS_Image"
        Me.TS_Image.Size = New System.Drawing.Size(232, 26)
        Me.TS_Image.Text = "Image"
        '
        'TS_Graphic
        '
        Me.TS_Graphic.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Graphique
        Me.TS_Graphic.Name = "TS_Graphic"
        Me.TS_Graphic.Size = New System.Drawing.Size(232, 26)
        Me.TS_Graphic.Text = "Graphique"
        '
        'TS_QRCode
        '
        Me.TS_QRCode.Image = Global.Sequoia_PX_NET.My.Resources.Resources.QRCode
        Me.TS_QRCode.Name = "TS_QRCode"
        Me.TS_QRCode.Size = New System.Drawing.Size(232, 26)
        Me.TS_QRCode.Text = "QRCode"
        '
        'TS_Drawing
        '
        Me.TS_Drawing.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Dessin
        Me.TS_Drawing.Name = "TS_Drawing"
        Me.TS_Drawing.Size = New System.Drawing.Size(232, 26)
        Me.TS_Drawing.Text = "Zone de Dessin"
        '
        'TSM_Border
        '
        Me.TSM_Border.AutoSize = False
        Me.TSM_Border.Dock = System.Windows.Forms.DockStyle.None
        Me.TSM_Border.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.TSM_Border.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_Border})
        Me.TSM_Border.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Table
        Me.TSM_Border.Location = New System.Drawing.Point(291, 28)
        Me.TSM_Border.Name = "TSM_Border"
        Me.TSM_Border.Size = New System.Drawing.Size(93, 35)
        Me.TSM_Border.TabIndex = 20
        Me.TSM_Border.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
        Me.Tp.SetToolTip(Me.TSM_Border, "Bordure")
        '
        'TS_Border
        '
        Me.TS_Border.AutoSize = False
        Me.TS_Border.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_BorderAll, Me.TS_BorderNone, Me.ToolStripSeparator2, Me.TS_BorderLeft, Me.TS_BorderTop, Me.TS_BorderRight, Me.TS_BorderBottom, Me.ToolStripSeparator4, Me.TS_BorderColor})
        Me.TS_Border.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.TS_Border.Image = Global.Sequoia_PX_NET.My.Resources.Resources.BorderBottom
        Me.TS_Border.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Border.Name = "TS_Border"
        Me.TS_Border.Size = New System.Drawing.Size(113, 28)
        Me.TS_Border.Text = "Bords"
        Me.TS_Border.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.TS_Border.ToolTipText = "Gestion des Bordures"
        '
        'TS_BorderAll
        '
        Me.TS_BorderAll.Image = Global.Sequoia_PX_NET.My.Resources.Resources.BorderAll
        Me.TS_BorderAll.Name = "TS_BorderAll"
        Me.TS_BorderAll.Size = New System.Drawing.Size(230, 26)
        Me.TS_BorderAll.Text = "Toutes les Bordures"
        '
        'TS_BorderNone
        '
        Me.TS_BorderNone.Image = Global.Sequoia_PX_NET.My.Resources.Resources.BorderNone
        Me.TS_BorderNone.Name = "TS_BorderNone"
        Me.TS_BorderNone.Size = New System.Drawing.Size(230, 26)
        Me.TS_BorderNone.Text = "Aucune Bordure"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(227, 6)
        '
        'TS_BorderLeft
        '
        Me.TS_BorderLeft.Image = Global.Sequoia_PX_NET.My.Resources.Resources.BorderLeft
        Me.TS_BorderLeft.Name = "TS_BorderLeft"
        Me.TS_BorderLeft.Size = New System.Drawing.Size(230, 26)
        Me.TS_BorderLeft.Text = "Bordure Gauche"
        '
        'TS_BorderTop
        '
        Me.TS_BorderTop.Image = Global.Sequoia_PX_NET.My.Resources.Resources.BorderTop
        Me.TS_BorderTop.Name = "TS_BorderTop"
        Me.TS_BorderTop.Size = New System.Drawing.Size(230, 26)
        Me.TS_BorderTop.Text = "Bordure Supérieure"
        '
        'TS_BorderRight
        '
        Me.TS_BorderRight.Image = Global.Sequoia_PX_NET.My.Resources.Resources.BorderRight
        Me.TS_BorderRight.Name = "TS_BorderRight"
        Me.TS_BorderRight.Size = New System.Drawing.Size(230, 26)
        Me.TS_BorderRight.Text = "Bordure Droite"
        '
        'TS_BorderBottom
        '
        Me.TS_BorderBottom.Image = Global.Sequoia_PX_NET.My.Resources.Resources.BorderBottom
        Me.TS_BorderBottom.Name = "TS_BorderBottom"
        Me.TS_BorderBottom.Size = New System.Drawing.Size(230, 26)
        Me.TS_BorderBottom.Text = "Bordure Inférieure"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(227, 6)
        '
        'TS_BorderColor
        '
        Me.TS_BorderColor.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Color
        Me.TS_BorderColor.Name = "TS_BorderColor"
        Me.TS_BorderColor.Size = New System.Drawing.Size(230, 26)
        Me.TS_BorderColor.Text = "Couleur des Bordures"
        '
        'Btn_Redo
        '
        Me.Btn_Redo.BackColor = System.Drawing.Color.White
        Me.Btn_Redo.Enabled = False
        Me.Btn_Redo.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Redo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Redo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Redo.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Redo_24
        Me.Btn_Redo.Location = New System.Drawing.Point(256, 30)
        Me.Btn_Redo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Redo.Name = "Btn_Redo"
        Me.Btn_Redo.Size = New System.Drawing.Size(32, 34)
        Me.Btn_Redo.TabIndex = 19
        Me.Tp.SetToolTip(Me.Btn_Redo, "Refaire")
        Me.Btn_Redo.UseVisualStyleBackColor = False
        '
        'Btn_Format
        '
        Me.Btn_Format.BackColor = System.Drawing.Color.White
        Me.Btn_Format.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Format.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Format.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Format.Image = CType(resources.GetObject("Btn_Format.Image"), System.Drawing.Image)
        Me.Btn_Format.Location = New System.Drawing.Point(104, 67)
        Me.Btn_Format.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Format.Name = "Btn_Format"
        Me.Btn_Format.Size = New System.Drawing.Size(43, 34)
        Me.Btn_Format.TabIndex = 18
        Me.Tp.SetToolTip(Me.Btn_Format, "Format de cellule")
        Me.Btn_Format.UseVisualStyleBackColor = False
        '
        'Btn_ForeColor
        '
        Me.Btn_ForeColor.BackColor = System.Drawing.Color.White
        Me.Btn_ForeColor.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_ForeColor.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_ForeColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_ForeColor.Image = CType(resources.GetObject("Btn_ForeColor.Image"), System.Drawing.Image)
        Me.Btn_ForeColor.Location = New System.Drawing.Point(189, 67)
        Me.Btn_ForeColor.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_ForeColor.Name = "Btn_ForeColor"
        Me.Btn_ForeColor.Size = New System.Drawing.Size(32, 34)
        Me.Btn_ForeColor.TabIndex = 17
        Me.Tp.SetToolTip(Me.Btn_ForeColor, "Couleur de Police")
        Me.Btn_ForeColor.UseVisualStyleBackColor = False
        '
        'Btn_BackColor
        '
        Me.Btn_BackColor.BackColor = System.Drawing.Color.White
        Me.Btn_BackColor.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_BackColor.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_BackColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_BackColor.Image = CType(resources.GetObject("Btn_BackColor.Image"), System.Drawing.Image)
        Me.Btn_BackColor.Location = New System.Drawing.Point(155, 67)
        Me.Btn_BackColor.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_BackColor.Name = "Btn_BackColor"
        Me.Btn_BackColor.Size = New System.Drawing.Size(32, 34)
        Me.Btn_BackColor.TabIndex = 16
        Me.Tp.SetToolTip(Me.Btn_BackColor, "Couleur de Fond")
        Me.Btn_BackColor.UseVisualStyleBackColor = False
        '
        'Btn_Underline
        '
        Me.Btn_Underline.BackColor = System.Drawing.Color.White
        Me.Btn_Underline.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Underline.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Underline.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Underline.Image = CType(resources.GetObject("Btn_Underline.Image"), System.Drawing.Image)
        Me.Btn_Underline.Location = New System.Drawing.Point(70, 67)
        Me.Btn_Underline.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Underline.Name = "Btn_Underline"
        Me.Btn_Underline.Size = New System.Drawing.Size(32, 34)
        Me.Btn_Underline.TabIndex = 15
        Me.Tp.SetToolTip(Me.Btn_Underline, "Souligné")
        Me.Btn_Underline.UseVisualStyleBackColor = False
        '
        'Btn_Italic
        '
        Me.Btn_Italic.BackColor = System.Drawing.Color.White
        Me.Btn_Italic.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Italic.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Italic.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Italic.Image = CType(resources.GetObject("Btn_Italic.Image"), System.Drawing.Image)
        Me.Btn_Italic.Location = New System.Drawing.Point(37, 67)
        Me.Btn_Italic.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Italic.Name = "Btn_Italic"
        Me.Btn_Italic.Size = New System.Drawing.Size(32, 34)
        Me.Btn_Italic.TabIndex = 14
        Me.Tp.SetToolTip(Me.Btn_Italic, "Italique")
        Me.Btn_Italic.UseVisualStyleBackColor = False
        '
        'Btn_Bold
        '
        Me.Btn_Bold.BackColor = System.Drawing.Color.White
        Me.Btn_Bold.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Bold.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Bold.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Bold.Image = CType(resources.GetObject("Btn_Bold.Image"), System.Drawing.Image)
        Me.Btn_Bold.Location = New System.Drawing.Point(4, 67)
        Me.Btn_Bold.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Bold.Name = "Btn_Bold"
        Me.Btn_Bold.Size = New System.Drawing.Size(32, 34)
        Me.Btn_Bold.TabIndex = 13
        Me.Tp.SetToolTip(Me.Btn_Bold, "Gras")
        Me.Btn_Bold.UseVisualStyleBackColor = False
        '
        'Btn_Undo
        '
        Me.Btn_Undo.BackColor = System.Drawing.Color.White
        Me.Btn_Undo.Enabled = False
        Me.Btn_Undo.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Undo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Undo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Undo.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Undo_24
        Me.Btn_Undo.Location = New System.Drawing.Point(223, 30)
        Me.Btn_Undo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Undo.Name = "Btn_Undo"
        Me.Btn_Undo.Size = New System.Drawing.Size(32, 34)
        Me.Btn_Undo.TabIndex = 11
        Me.Tp.SetToolTip(Me.Btn_Undo, "Annuler")
        Me.Btn_Undo.UseVisualStyleBackColor = False
        '
        'Cb_Size
        '
        Me.Cb_Size.DropDownHeight = 50
        Me.Cb_Size.DropDownWidth = 50
        Me.Cb_Size.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cb_Size.FormattingEnabled = True
        Me.Cb_Size.IntegralHeight = False
        Me.Cb_Size.Items.AddRange(New Object() {"8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72"})
        Me.Cb_Size.Location = New System.Drawing.Point(103, 31)
        Me.Cb_Size.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Cb_Size.Name = "Cb_Size"
        Me.Cb_Size.Size = New System.Drawing.Size(47, 23)
        Me.Cb_Size.TabIndex = 2
        Me.Tp.SetToolTip(Me.Cb_Size, "taille de la Police (mettre * pour Police Auto)")
        '
        'Cb_Font
        '
        Me.Cb_Font.DropDownHeight = 200
        Me.Cb_Font.DropDownWidth = 200
        Me.Cb_Font.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cb_Font.FormattingEnabled = True
        Me.Cb_Font.IntegralHeight = False
        Me.Cb_Font.Location = New System.Drawing.Point(4, 31)
        Me.Cb_Font.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Cb_Font.Name = "Cb_Font"
        Me.Cb_Font.Size = New System.Drawing.Size(98, 23)
        Me.Cb_Font.TabIndex = 1
        Me.Tp.SetToolTip(Me.Cb_Font, "Police")
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Tan
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(391, 22)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Mise en Forme"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Sp
        '
        Me.Sp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Sp.Location = New System.Drawing.Point(0, 110)
        Me.Sp.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Sp.Name = "Sp"
        '
        'Sp.Panel1
        '
        Me.Sp.Panel1.AutoScroll = True
        Me.Sp.Panel1.Controls.Add(Me.Btn_ClosePreview)
        Me.Sp.Panel1.Controls.Add(Me.Tc)
        '
        'Sp.Panel2
        '
        Me.Sp.Panel2.Controls.Add(Me.SpRight)
        Me.Sp.Size = New System.Drawing.Size(1571, 580)
        Me.Sp.SplitterDistance = 1149
        Me.Sp.TabIndex = 4
        '
        'Btn_ClosePreview
        '
        Me.Btn_ClosePreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ClosePreview.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_ClosePreview.ForeColor = System.Drawing.SystemColors.Control
        Me.Btn_ClosePreview.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Cancel_16
        Me.Btn_ClosePreview.Location = New System.Drawing.Point(1124, 0)
        Me.Btn_ClosePreview.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_ClosePreview.Name = "Btn_ClosePreview"
        Me.Btn_ClosePreview.Size = New System.Drawing.Size(24, 23)
        Me.Btn_ClosePreview.TabIndex = 32
        Me.Tp.SetToolTip(Me.Btn_ClosePreview, "Fermer la fenêtre de prévisualisation")
        Me.Btn_ClosePreview.UseVisualStyleBackColor = False
        Me.Btn_ClosePreview.Visible = False
        '
        'Tc
        '
        Me.Tc.ContextMenuStrip = Me.CmnuTc
        Me.Tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tc.Location = New System.Drawing.Point(0, 0)
        Me.Tc.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Tc.Name = "Tc"
        Me.Tc.SelectedIndex = 0
        Me.Tc.Size = New System.Drawing.Size(1149, 580)
        Me.Tc.TabIndex = 1
        '
        'CmnuTc
        '
        Me.CmnuTc.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CmnuTc.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSClose, Me.TSCloseAll, Me.ToolStripSeparator1, Me.TSClosedAll})
        Me.CmnuTc.Name = "Cmnu"
        Me.CmnuTc.Size = New System.Drawing.Size(231, 88)
        '
        'TSClose
        '
        Me.TSClose.Image = CType(resources.GetObject("TSClose.Image"), System.Drawing.Image)
        Me.TSClose.Name = "TSClose"
        Me.TSClose.Size = New System.Drawing.Size(230, 26)
        Me.TSClose.Text = "Fermer"
        '
        'TSCloseAll
        '
        Me.TSCloseAll.Image = CType(resources.GetObject("TSCloseAll.Image"), System.Drawing.Image)
        Me.TSCloseAll.Name = "TSCloseAll"
        Me.TSCloseAll.Size = New System.Drawing.Size(230, 26)
        Me.TSCloseAll.Text = "Fermer tout sauf cet élément"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(227, 6)
        '
        'TSClosedAll
        '
        Me.TSClosedAll.Name = "TSClosedAll"
        Me.TSClosedAll.Size = New System.Drawing.Size(230, 26)
        Me.TSClosedAll.Text = "Tout Fermer"
        '
        'SpRight
        '
        Me.SpRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpRight.Location = New System.Drawing.Point(0, 0)
        Me.SpRight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SpRight.Name = "SpRight"
        Me.SpRight.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SpRight.Panel1
        '
        Me.SpRight.Panel1.Controls.Add(Me.Pg)
        '
        'SpRight.Panel2
        '
        Me.SpRight.Panel2.Controls.Add(Me.PgPolyreports)
        Me.SpRight.Size = New System.Drawing.Size(418, 580)
        Me.SpRight.SplitterDistance = 265
        Me.SpRight.TabIndex = 2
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
        Me.Pg.Location = New System.Drawing.Point(0, 0)
        Me.Pg.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Pg.MaxHeightLine = -1.0!
        Me.Pg.Name = "Pg"
        Me.Pg.ParentPolyCombo = Nothing
        Me.Pg.ParentPolyList = Nothing
        Me.Pg.SelectedValue = Nothing
        Me.Pg.SelectedValues = Nothing
        Me.Pg.SimpleMenu = False
        Me.Pg.Size = New System.Drawing.Size(418, 265)
        Me.Pg.SQLString = Nothing
        Me.Pg.TabIndex = 1
        Me.Pg.VisibilityFieldName = False
        Me.Pg.VSVisible = False
        Me.Pg.Xml = Nothing
        '
        'PgPolyreports
        '
        Me.PgPolyreports.AllowDrop = True
        Me.PgPolyreports.BackColor = System.Drawing.SystemColors.Window
        Me.PgPolyreports.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PgPolyreports.CurrentCell = Nothing
        Me.PgPolyreports.CurrentDr = Nothing
        Me.PgPolyreports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PgPolyreports.FixedHeightLine = -1.0!
        Me.PgPolyreports.Flashing = Nothing
        Me.PgPolyreports.GED = False
        Me.PgPolyreports.HSVisible = False
        Me.PgPolyreports.IsActionQuery = False
        Me.PgPolyreports.IsComboBox = False
        Me.PgPolyreports.IsGrid = False
        Me.PgPolyreports.Location = New System.Drawing.Point(0, 0)
        Me.PgPolyreports.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PgPolyreports.MaxHeightLine = -1.0!
        Me.PgPolyreports.Name = "PgPolyreports"
        Me.PgPolyreports.ParentPolyCombo = Nothing
        Me.PgPolyreports.ParentPolyList = Nothing
        Me.PgPolyreports.SelectedValue = Nothing
        Me.PgPolyreports.SelectedValues = Nothing
        Me.PgPolyreports.SimpleMenu = False
        Me.PgPolyreports.Size = New System.Drawing.Size(418, 311)
        Me.PgPolyreports.SQLString = Nothing
        Me.PgPolyreports.TabIndex = 2
        Me.PgPolyreports.VisibilityFieldName = False
        Me.PgPolyreports.VSVisible = False
        Me.PgPolyreports.Xml = Nothing
        '
        'PolyReportDesign
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Sp)
        Me.Controls.Add(Me.Pnl_CreateMode)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "PolyReportDesign"
        Me.Size = New System.Drawing.Size(1571, 690)
        Me.Pnl_CreateMode.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.TSM_Border.ResumeLayout(False)
        Me.TSM_Border.PerformLayout()
        Me.Sp.Panel1.ResumeLayout(False)
        Me.Sp.Panel2.ResumeLayout(False)
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Sp.ResumeLayout(False)
        Me.CmnuTc.ResumeLayout(False)
        Me.SpRight.Panel1.ResumeLayout(False)
        Me.SpRight.Panel2.ResumeLayout(False)
        CType(Me.SpRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SpRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
