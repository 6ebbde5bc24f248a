Partial Class Polymorphes
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Forms
    'Elle peut être modifiée à l'aide du Concepteur Windows Forms.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Polymorphes))
        Me.Pnl_CreateMode = New System.Windows.Forms.Panel()
        Me.Lbl_NotUsed = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Txt_Title = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Txt_Display = New System.Windows.Forms.TextBox()
        Me.Txt_Hidden = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Txt_Group = New System.Windows.Forms.TextBox()
        Me.Btn_Xml = New System.Windows.Forms.Button()
        Me.Btn_Field_Data = New System.Windows.Forms.Button()
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TS_Polymorphe = New System.Windows.Forms.ToolStripSplitButton()
        Me.TS_NewPolymorphe = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ts_DeletePolymorphe = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_OpenPolymorphe = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.Ts_CopyPolymorphe = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ts_PastePolymorphe = New System.Windows.Forms.ToolStripMenuItem()
        Me.Btn_Delete = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Btn_TestValue = New System.Windows.Forms.Button()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_List = New System.Windows.Forms.Button()
        Me.Btn_Default = New System.Windows.Forms.Button()
        Me.Btn_AfterValidation = New System.Windows.Forms.Button()
        Me.Btn_BeforeValidation = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Txt_Height = New System.Windows.Forms.TextBox()
        Me.Txt_Width = New System.Windows.Forms.TextBox()
        Me.Btn_AlignBottom = New System.Windows.Forms.Button()
        Me.Btn_AlignMiddle = New System.Windows.Forms.Button()
        Me.Btn_AlignTop = New System.Windows.Forms.Button()
        Me.Btn_AlignRight = New System.Windows.Forms.Button()
        Me.Btn_AlignCenter = New System.Windows.Forms.Button()
        Me.Btn_AlignLeft = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Btn_Format = New System.Windows.Forms.Button()
        Me.Btn_Color = New System.Windows.Forms.Button()
        Me.Btn_BackColor = New System.Windows.Forms.Button()
        Me.Btn_Underline = New System.Windows.Forms.Button()
        Me.Btn_Italic = New System.Windows.Forms.Button()
        Me.Btn_Bold = New System.Windows.Forms.Button()
        Me.Btn_Tactile = New System.Windows.Forms.Button()
        Me.Btn_Merge = New System.Windows.Forms.Button()
        Me.Cb_Size = New System.Windows.Forms.ComboBox()
        Me.Cb_Font = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Btn_Hidden = New System.Windows.Forms.Button()
        Me.Btn_3D = New System.Windows.Forms.Button()
        Me.Btn_Freeze = New System.Windows.Forms.Button()
        Me.Btn_CellColor = New System.Windows.Forms.Button()
        Me.Btn_Hypertext = New System.Windows.Forms.Button()
        Me.Btn_Secure = New System.Windows.Forms.Button()
        Me.Btn_Required = New System.Windows.Forms.Button()
        Me.Btn_RefreshAll = New System.Windows.Forms.Button()
        Me.Btn_AlwaysActive = New System.Windows.Forms.Button()
        Me.Btn_ReadOnly = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Sp = New System.Windows.Forms.SplitContainer()
        Me.Spc_Double = New System.Windows.Forms.SplitContainer()
        Me.PgPolymorphes = New PolyGrid()
        Me.BtnPar = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Txt_SQL = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Txt_Id = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Pg_TableMain = New PolyGrid()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CmnuCreate = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSInsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_InsLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_InsRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Cmnu_InsTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_InsBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.Cmnu_Pivot = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Cmnu_HideTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_HideBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.Cmnu_TotalColumn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.Cmnu_FixedHeightLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cmnu_MaxHeightLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_CreateNewField = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCreateCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCreatePaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSDeleteField = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_CreateSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsPropertyGroupOrUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSGroupField = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSDissociateField = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.Ts_Close = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.Pnl_CPmnu = New System.Windows.Forms.Panel()
        Me.Lbl_ReduceCMenu = New System.Windows.Forms.Label()
        Me.CPMnu = New PolyMenu()
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        Me.LblSearch = New System.Windows.Forms.Label()
        Me.PBox_Sequoia = New System.Windows.Forms.PictureBox()
        Me.CmnuTxtSearch = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSCancelText = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSCutText = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCopyText = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSPasteText = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSDeleteText = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSSelectAllText = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSRefreshText = New System.Windows.Forms.ToolStripMenuItem()
        Me.Pnl_Menu = New System.Windows.Forms.Panel()
        Me.Lbl_ReduceMenu = New System.Windows.Forms.Label()
        Me.PMnu = New PolyMenu()
        Me.Pnl_Right = New System.Windows.Forms.Panel()
        Me.FLP = New System.Windows.Forms.FlowLayoutPanel()
        Me.BtnAction = New System.Windows.Forms.Panel()
        Me.BtnYouTube = New System.Windows.Forms.Panel()
        Me.TxtSearch = New System.Windows.Forms.TextBox()
        Me.Cmnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSAssist = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSAdmin = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMenuOnLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSTactile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSCB = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_APIKey = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMenuProg = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSNewMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSDeleteMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSReinitPwdSa = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSRestartSQLServer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSInstallService = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSInstallApi = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSCopyBase = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tps_SC = New System.Windows.Forms.Timer(Me.components)
        Me.TpNotif = New System.Windows.Forms.ToolTip(Me.components)
        Me.PTab = New PolyTabs()
        Me.Pnl_CreateMode.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Sp.Panel1.SuspendLayout()
        Me.Sp.Panel2.SuspendLayout()
        Me.Sp.SuspendLayout()
        CType(Me.Spc_Double, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Spc_Double.SuspendLayout()
        Me.CmnuCreate.SuspendLayout()
        Me.Pnl_CPmnu.SuspendLayout()
        CType(Me.PBox_Sequoia, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CmnuTxtSearch.SuspendLayout()
        Me.Pnl_Menu.SuspendLayout()
        Me.Pnl_Right.SuspendLayout()
        Me.FLP.SuspendLayout()
        Me.Cmnu.SuspendLayout()
        Me.SuspendLayout()
        '
        'Pnl_CreateMode
        '
        Me.Pnl_CreateMode.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Pnl_CreateMode.Controls.Add(Me.Lbl_NotUsed)
        Me.Pnl_CreateMode.Controls.Add(Me.Label15)
        Me.Pnl_CreateMode.Controls.Add(Me.Txt_Title)
        Me.Pnl_CreateMode.Controls.Add(Me.Label14)
        Me.Pnl_CreateMode.Controls.Add(Me.Txt_Display)
        Me.Pnl_CreateMode.Controls.Add(Me.Txt_Hidden)
        Me.Pnl_CreateMode.Controls.Add(Me.Label13)
        Me.Pnl_CreateMode.Controls.Add(Me.Label4)
        Me.Pnl_CreateMode.Controls.Add(Me.Txt_Group)
        Me.Pnl_CreateMode.Controls.Add(Me.Btn_Xml)
        Me.Pnl_CreateMode.Controls.Add(Me.Btn_Field_Data)
        Me.Pnl_CreateMode.Controls.Add(Me.Btn_Close)
        Me.Pnl_CreateMode.Controls.Add(Me.Panel5)
        Me.Pnl_CreateMode.Controls.Add(Me.Panel4)
        Me.Pnl_CreateMode.Controls.Add(Me.Panel1)
        Me.Pnl_CreateMode.Controls.Add(Me.Panel3)
        Me.Pnl_CreateMode.Controls.Add(Me.Panel2)
        Me.Pnl_CreateMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pnl_CreateMode.ForeColor = System.Drawing.Color.White
        Me.Pnl_CreateMode.Location = New System.Drawing.Point(0, 115)
        Me.Pnl_CreateMode.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Pnl_CreateMode.Name = "Pnl_CreateMode"
        Me.Pnl_CreateMode.Size = New System.Drawing.Size(1799, 118)
        Me.Pnl_CreateMode.TabIndex = 2
        Me.Pnl_CreateMode.Visible = False
        '
        'Lbl_NotUsed
        '
        Me.Lbl_NotUsed.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_NotUsed.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Lbl_NotUsed.Font = New System.Drawing.Font("Arial Narrow", 12.0!)
        Me.Lbl_NotUsed.ForeColor = System.Drawing.Color.White
        Me.Lbl_NotUsed.Image = My.Resources.Resources.Attention
        Me.Lbl_NotUsed.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lbl_NotUsed.Location = New System.Drawing.Point(1624, 92)
        Me.Lbl_NotUsed.Name = "Lbl_NotUsed"
        Me.Lbl_NotUsed.Size = New System.Drawing.Size(171, 23)
        Me.Lbl_NotUsed.TabIndex = 30
        Me.Lbl_NotUsed.Text = "Polymorphe Inutilisé"
        Me.Lbl_NotUsed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lbl_NotUsed.Visible = False
        '
        'Label15
        '
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Image = CType(resources.GetObject("Label15.Image"), System.Drawing.Image)
        Me.Label15.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label15.Location = New System.Drawing.Point(919, 85)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(78, 20)
        Me.Label15.TabIndex = 29
        Me.Label15.Text = "Titre"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Txt_Title
        '
        Me.Txt_Title.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Txt_Title.Location = New System.Drawing.Point(1003, 85)
        Me.Txt_Title.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Txt_Title.Name = "Txt_Title"
        Me.Txt_Title.Size = New System.Drawing.Size(111, 26)
        Me.Txt_Title.TabIndex = 28
        Me.Tp.SetToolTip(Me.Txt_Title, "Largeur par défaut de la cellule")
        '
        'Label14
        '
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Image = CType(resources.GetObject("Label14.Image"), System.Drawing.Image)
        Me.Label14.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label14.Location = New System.Drawing.Point(919, 57)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(78, 20)
        Me.Label14.TabIndex = 27
        Me.Label14.Text = "Affichage"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Txt_Display
        '
        Me.Txt_Display.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Txt_Display.Location = New System.Drawing.Point(1003, 57)
        Me.Txt_Display.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Txt_Display.Name = "Txt_Display"
        Me.Txt_Display.Size = New System.Drawing.Size(111, 26)
        Me.Txt_Display.TabIndex = 26
        Me.Tp.SetToolTip(Me.Txt_Display, "Largeur par défaut de la cellule")
        '
        'Txt_Hidden
        '
        Me.Txt_Hidden.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Txt_Hidden.Location = New System.Drawing.Point(1003, 29)
        Me.Txt_Hidden.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Txt_Hidden.Name = "Txt_Hidden"
        Me.Txt_Hidden.Size = New System.Drawing.Size(111, 26)
        Me.Txt_Hidden.TabIndex = 25
        Me.Tp.SetToolTip(Me.Txt_Hidden, "Largeur par défaut de la cellule")
        '
        'Label13
        '
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Image = CType(resources.GetObject("Label13.Image"), System.Drawing.Image)
        Me.Label13.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label13.Location = New System.Drawing.Point(919, 29)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(78, 20)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "Masqué"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(919, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 20)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Groupe"
        '
        'Txt_Group
        '
        Me.Txt_Group.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Txt_Group.Location = New System.Drawing.Point(1003, 1)
        Me.Txt_Group.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Txt_Group.Name = "Txt_Group"
        Me.Txt_Group.Size = New System.Drawing.Size(111, 26)
        Me.Txt_Group.TabIndex = 23
        Me.Tp.SetToolTip(Me.Txt_Group, "Largeur par défaut de la cellule")
        '
        'Btn_Xml
        '
        Me.Btn_Xml.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Xml.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Xml.ForeColor = System.Drawing.Color.White
        Me.Btn_Xml.Image = CType(resources.GetObject("Btn_Xml.Image"), System.Drawing.Image)
        Me.Btn_Xml.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Btn_Xml.Location = New System.Drawing.Point(1567, 14)
        Me.Btn_Xml.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Xml.Name = "Btn_Xml"
        Me.Btn_Xml.Size = New System.Drawing.Size(55, 76)
        Me.Btn_Xml.TabIndex = 22
        Me.Btn_Xml.Text = "Xml"
        Me.Btn_Xml.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Btn_Xml.UseVisualStyleBackColor = True
        '
        'Btn_Field_Data
        '
        Me.Btn_Field_Data.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Field_Data.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Field_Data.ForeColor = System.Drawing.Color.White
        Me.Btn_Field_Data.Image = CType(resources.GetObject("Btn_Field_Data.Image"), System.Drawing.Image)
        Me.Btn_Field_Data.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Btn_Field_Data.Location = New System.Drawing.Point(1626, 14)
        Me.Btn_Field_Data.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Field_Data.Name = "Btn_Field_Data"
        Me.Btn_Field_Data.Size = New System.Drawing.Size(86, 76)
        Me.Btn_Field_Data.TabIndex = 21
        Me.Btn_Field_Data.Text = "Nom Champ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ou Données"
        Me.Btn_Field_Data.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Tp.SetToolTip(Me.Btn_Field_Data, "Bascule entre le mode données et structure")
        Me.Btn_Field_Data.UseVisualStyleBackColor = True
        '
        'Btn_Close
        '
        Me.Btn_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Close.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.Btn_Close.ForeColor = System.Drawing.Color.White
        Me.Btn_Close.Image = CType(resources.GetObject("Btn_Close.Image"), System.Drawing.Image)
        Me.Btn_Close.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Btn_Close.Location = New System.Drawing.Point(1717, 14)
        Me.Btn_Close.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(80, 76)
        Me.Btn_Close.TabIndex = 19
        Me.Btn_Close.Text = "Fermer le mode création"
        Me.Btn_Close.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Tp.SetToolTip(Me.Btn_Close, "Repasser en mode Visualisation.")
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
        Me.Panel5.Location = New System.Drawing.Point(766, 0)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(147, 118)
        Me.Panel5.TabIndex = 4
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_Polymorphe})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Table
        Me.ToolStrip1.Location = New System.Drawing.Point(4, 82)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(132, 28)
        Me.ToolStrip1.TabIndex = 18
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TS_Polymorphe
        '
        Me.TS_Polymorphe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_NewPolymorphe, Me.Ts_DeletePolymorphe, Me.ToolStripSeparator3, Me.TS_OpenPolymorphe, Me.ToolStripSeparator10, Me.Ts_CopyPolymorphe, Me.Ts_PastePolymorphe})
        Me.TS_Polymorphe.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.TS_Polymorphe.Image = CType(resources.GetObject("TS_Polymorphe.Image"), System.Drawing.Image)
        Me.TS_Polymorphe.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Polymorphe.Name = "TS_Polymorphe"
        Me.TS_Polymorphe.Size = New System.Drawing.Size(130, 25)
        Me.TS_Polymorphe.Text = "Polymorphe"
        Me.TS_Polymorphe.ToolTipText = "Gestion des Polymorphes"
        '
        'TS_NewPolymorphe
        '
        Me.TS_NewPolymorphe.Image = My.Resources.Resources.NewRecord
        Me.TS_NewPolymorphe.Name = "TS_NewPolymorphe"
        Me.TS_NewPolymorphe.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) Or System.Windows.Forms.Keys.Insert), System.Windows.Forms.Keys)
        Me.TS_NewPolymorphe.Size = New System.Drawing.Size(355, 26)
        Me.TS_NewPolymorphe.Text = "Nouveau Polymorphe"
        '
        'Ts_DeletePolymorphe
        '
        Me.Ts_DeletePolymorphe.Image = My.Resources.Resources.DelRecord
        Me.Ts_DeletePolymorphe.Name = "Ts_DeletePolymorphe"
        Me.Ts_DeletePolymorphe.Size = New System.Drawing.Size(355, 26)
        Me.Ts_DeletePolymorphe.Text = "Supprimer le Polymorphe"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(352, 6)
        '
        'TS_OpenPolymorphe
        '
        Me.TS_OpenPolymorphe.Image = My.Resources.Resources.Open
        Me.TS_OpenPolymorphe.Name = "TS_OpenPolymorphe"
        Me.TS_OpenPolymorphe.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.TS_OpenPolymorphe.Size = New System.Drawing.Size(355, 26)
        Me.TS_OpenPolymorphe.Text = "Ouvrir un Polymorphe"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(352, 6)
        '
        'Ts_CopyPolymorphe
        '
        Me.Ts_CopyPolymorphe.Image = My.Resources.Resources.Copy
        Me.Ts_CopyPolymorphe.Name = "Ts_CopyPolymorphe"
        Me.Ts_CopyPolymorphe.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.Ts_CopyPolymorphe.Size = New System.Drawing.Size(355, 26)
        Me.Ts_CopyPolymorphe.Text = "Copier ce Polymorphe"
        '
        'Ts_PastePolymorphe
        '
        Me.Ts_PastePolymorphe.Image = My.Resources.Resources.Paste
        Me.Ts_PastePolymorphe.Name = "Ts_PastePolymorphe"
        Me.Ts_PastePolymorphe.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.Ts_PastePolymorphe.Size = New System.Drawing.Size(355, 26)
        Me.Ts_PastePolymorphe.Text = "Coller un Polymorphe"
        '
        'Btn_Delete
        '
        Me.Btn_Delete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Btn_Delete.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Delete.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Delete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Delete.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Btn_Delete.ForeColor = System.Drawing.Color.White
        Me.Btn_Delete.Image = My.Resources.Resources.DelRecord
        Me.Btn_Delete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Btn_Delete.Location = New System.Drawing.Point(4, 26)
        Me.Btn_Delete.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Delete.Name = "Btn_Delete"
        Me.Btn_Delete.Size = New System.Drawing.Size(132, 44)
        Me.Btn_Delete.TabIndex = 17
        Me.Btn_Delete.Text = "Supprimer"
        Me.Btn_Delete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Tp.SetToolTip(Me.Btn_Delete, "Supprimer les champs sélectionnés.")
        Me.Btn_Delete.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Tan
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(145, 22)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Actions Générales"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.Btn_TestValue)
        Me.Panel4.Controls.Add(Me.Btn_Help)
        Me.Panel4.Controls.Add(Me.Btn_List)
        Me.Panel4.Controls.Add(Me.Btn_Default)
        Me.Panel4.Controls.Add(Me.Btn_AfterValidation)
        Me.Panel4.Controls.Add(Me.Btn_BeforeValidation)
        Me.Panel4.Controls.Add(Me.Label7)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel4.Location = New System.Drawing.Point(644, 0)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(122, 118)
        Me.Panel4.TabIndex = 3
        '
        'Btn_TestValue
        '
        Me.Btn_TestValue.BackColor = System.Drawing.Color.White
        Me.Btn_TestValue.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_TestValue.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_TestValue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_TestValue.Image = CType(resources.GetObject("Btn_TestValue.Image"), System.Drawing.Image)
        Me.Btn_TestValue.Location = New System.Drawing.Point(4, 75)
        Me.Btn_TestValue.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_TestValue.Name = "Btn_TestValue"
        Me.Btn_TestValue.Size = New System.Drawing.Size(36, 36)
        Me.Btn_TestValue.TabIndex = 15
        Me.Tp.SetToolTip(Me.Btn_TestValue, resources.GetString("Btn_TestValue.ToolTip"))
        Me.Btn_TestValue.UseVisualStyleBackColor = False
        '
        'Btn_Help
        '
        Me.Btn_Help.BackColor = System.Drawing.Color.White
        Me.Btn_Help.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Help.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Help.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Help.Image = CType(resources.GetObject("Btn_Help.Image"), System.Drawing.Image)
        Me.Btn_Help.Location = New System.Drawing.Point(4, 26)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Help.TabIndex = 28
        Me.Tp.SetToolTip(Me.Btn_Help, "Lier une aide personnalisée à la cellule.")
        Me.Btn_Help.UseVisualStyleBackColor = False
        '
        'Btn_List
        '
        Me.Btn_List.BackColor = System.Drawing.Color.White
        Me.Btn_List.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_List.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_List.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_List.Image = CType(resources.GetObject("Btn_List.Image"), System.Drawing.Image)
        Me.Btn_List.Location = New System.Drawing.Point(83, 26)
        Me.Btn_List.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_List.Name = "Btn_List"
        Me.Btn_List.Size = New System.Drawing.Size(36, 36)
        Me.Btn_List.TabIndex = 18
        Me.Tp.SetToolTip(Me.Btn_List, "Attacher une liste déroulante")
        Me.Btn_List.UseVisualStyleBackColor = False
        '
        'Btn_Default
        '
        Me.Btn_Default.BackColor = System.Drawing.Color.White
        Me.Btn_Default.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Default.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Default.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Default.Image = CType(resources.GetObject("Btn_Default.Image"), System.Drawing.Image)
        Me.Btn_Default.Location = New System.Drawing.Point(44, 26)
        Me.Btn_Default.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Default.Name = "Btn_Default"
        Me.Btn_Default.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Default.TabIndex = 17
        Me.Tp.SetToolTip(Me.Btn_Default, "Valeur par défaut." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Vous pouvez faire référence aux valeurs d'autres cellules" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "e" &
        "n utilisant les {}")
        Me.Btn_Default.UseVisualStyleBackColor = False
        '
        'Btn_AfterValidation
        '
        Me.Btn_AfterValidation.BackColor = System.Drawing.Color.White
        Me.Btn_AfterValidation.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AfterValidation.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AfterValidation.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AfterValidation.Image = My.Resources.Resources.Parameters
        Me.Btn_AfterValidation.Location = New System.Drawing.Point(83, 75)
        Me.Btn_AfterValidation.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_AfterValidation.Name = "Btn_AfterValidation"
        Me.Btn_AfterValidation.Size = New System.Drawing.Size(36, 36)
        Me.Btn_AfterValidation.TabIndex = 16
        Me.Tp.SetToolTip(Me.Btn_AfterValidation, resources.GetString("Btn_AfterValidation.ToolTip"))
        Me.Btn_AfterValidation.UseVisualStyleBackColor = False
        '
        'Btn_BeforeValidation
        '
        Me.Btn_BeforeValidation.BackColor = System.Drawing.Color.White
        Me.Btn_BeforeValidation.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_BeforeValidation.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_BeforeValidation.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_BeforeValidation.Image = CType(resources.GetObject("Btn_BeforeValidation.Image"), System.Drawing.Image)
        Me.Btn_BeforeValidation.Location = New System.Drawing.Point(44, 75)
        Me.Btn_BeforeValidation.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_BeforeValidation.Name = "Btn_BeforeValidation"
        Me.Btn_BeforeValidation.Size = New System.Drawing.Size(36, 36)
        Me.Btn_BeforeValidation.TabIndex = 14
        Me.Tp.SetToolTip(Me.Btn_BeforeValidation, resources.GetString("Btn_BeforeValidation.ToolTip"))
        Me.Btn_BeforeValidation.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Tan
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 22)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Contrôle Saisie"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.Txt_Height)
        Me.Panel1.Controls.Add(Me.Txt_Width)
        Me.Panel1.Controls.Add(Me.Btn_AlignBottom)
        Me.Panel1.Controls.Add(Me.Btn_AlignMiddle)
        Me.Panel1.Controls.Add(Me.Btn_AlignTop)
        Me.Panel1.Controls.Add(Me.Btn_AlignRight)
        Me.Panel1.Controls.Add(Me.Btn_AlignCenter)
        Me.Panel1.Controls.Add(Me.Btn_AlignLeft)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel1.Location = New System.Drawing.Point(450, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(194, 118)
        Me.Panel1.TabIndex = 2
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(121, 91)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(16, 15)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "H"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(121, 44)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(13, 15)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "L"
        '
        'Txt_Height
        '
        Me.Txt_Height.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Txt_Height.Location = New System.Drawing.Point(143, 82)
        Me.Txt_Height.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Txt_Height.Name = "Txt_Height"
        Me.Txt_Height.Size = New System.Drawing.Size(43, 26)
        Me.Txt_Height.TabIndex = 20
        Me.Tp.SetToolTip(Me.Txt_Height, "Hauteur de la cellule")
        '
        'Txt_Width
        '
        Me.Txt_Width.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Txt_Width.Location = New System.Drawing.Point(143, 34)
        Me.Txt_Width.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Txt_Width.Name = "Txt_Width"
        Me.Txt_Width.Size = New System.Drawing.Size(43, 26)
        Me.Txt_Width.TabIndex = 19
        Me.Tp.SetToolTip(Me.Txt_Width, "Largeur par défaut de la cellule")
        '
        'Btn_AlignBottom
        '
        Me.Btn_AlignBottom.BackColor = System.Drawing.Color.White
        Me.Btn_AlignBottom.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignBottom.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignBottom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignBottom.Image = CType(resources.GetObject("Btn_AlignBottom.Image"), System.Drawing.Image)
        Me.Btn_AlignBottom.Location = New System.Drawing.Point(82, 24)
        Me.Btn_AlignBottom.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_AlignBottom.Name = "Btn_AlignBottom"
        Me.Btn_AlignBottom.Size = New System.Drawing.Size(36, 36)
        Me.Btn_AlignBottom.TabIndex = 18
        Me.Tp.SetToolTip(Me.Btn_AlignBottom, "Alignement vertical en bas")
        Me.Btn_AlignBottom.UseVisualStyleBackColor = False
        '
        'Btn_AlignMiddle
        '
        Me.Btn_AlignMiddle.BackColor = System.Drawing.Color.White
        Me.Btn_AlignMiddle.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignMiddle.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignMiddle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignMiddle.Image = CType(resources.GetObject("Btn_AlignMiddle.Image"), System.Drawing.Image)
        Me.Btn_AlignMiddle.Location = New System.Drawing.Point(43, 24)
        Me.Btn_AlignMiddle.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_AlignMiddle.Name = "Btn_AlignMiddle"
        Me.Btn_AlignMiddle.Size = New System.Drawing.Size(36, 36)
        Me.Btn_AlignMiddle.TabIndex = 17
        Me.Tp.SetToolTip(Me.Btn_AlignMiddle, "Alignement vertical au milieu")
        Me.Btn_AlignMiddle.UseVisualStyleBackColor = False
        '
        'Btn_AlignTop
        '
        Me.Btn_AlignTop.BackColor = System.Drawing.Color.White
        Me.Btn_AlignTop.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignTop.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignTop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignTop.Image = CType(resources.GetObject("Btn_AlignTop.Image"), System.Drawing.Image)
        Me.Btn_AlignTop.Location = New System.Drawing.Point(4, 24)
        Me.Btn_AlignTop.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_AlignTop.Name = "Btn_AlignTop"
        Me.Btn_AlignTop.Size = New System.Drawing.Size(36, 36)
        Me.Btn_AlignTop.TabIndex = 16
        Me.Tp.SetToolTip(Me.Btn_AlignTop, "Alignement  vertical en haut")
        Me.Btn_AlignTop.UseVisualStyleBackColor = False
        '
        'Btn_AlignRight
        '
        Me.Btn_AlignRight.BackColor = System.Drawing.Color.White
        Me.Btn_AlignRight.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignRight.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignRight.Image = CType(resources.GetObject("Btn_AlignRight.Image"), System.Drawing.Image)
        Me.Btn_AlignRight.Location = New System.Drawing.Point(82, 75)
        Me.Btn_AlignRight.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_AlignRight.Name = "Btn_AlignRight"
        Me.Btn_AlignRight.Size = New System.Drawing.Size(36, 36)
        Me.Btn_AlignRight.TabIndex = 15
        Me.Tp.SetToolTip(Me.Btn_AlignRight, "Alignement Horizontal à droite")
        Me.Btn_AlignRight.UseVisualStyleBackColor = False
        '
        'Btn_AlignCenter
        '
        Me.Btn_AlignCenter.BackColor = System.Drawing.Color.White
        Me.Btn_AlignCenter.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignCenter.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignCenter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignCenter.Image = CType(resources.GetObject("Btn_AlignCenter.Image"), System.Drawing.Image)
        Me.Btn_AlignCenter.Location = New System.Drawing.Point(43, 75)
        Me.Btn_AlignCenter.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_AlignCenter.Name = "Btn_AlignCenter"
        Me.Btn_AlignCenter.Size = New System.Drawing.Size(36, 36)
        Me.Btn_AlignCenter.TabIndex = 14
        Me.Tp.SetToolTip(Me.Btn_AlignCenter, "Alignement Horizontal au centre")
        Me.Btn_AlignCenter.UseVisualStyleBackColor = False
        '
        'Btn_AlignLeft
        '
        Me.Btn_AlignLeft.BackColor = System.Drawing.Color.White
        Me.Btn_AlignLeft.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlignLeft.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlignLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlignLeft.Image = CType(resources.GetObject("Btn_AlignLeft.Image"), System.Drawing.Image)
        Me.Btn_AlignLeft.Location = New System.Drawing.Point(4, 75)
        Me.Btn_AlignLeft.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_AlignLeft.Name = "Btn_AlignLeft"
        Me.Btn_AlignLeft.Size = New System.Drawing.Size(36, 36)
        Me.Btn_AlignLeft.TabIndex = 13
        Me.Tp.SetToolTip(Me.Btn_AlignLeft, "Alignement Horizontal à gauche")
        Me.Btn_AlignLeft.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Tan
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(192, 22)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Alignement et Dim"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Btn_Format)
        Me.Panel3.Controls.Add(Me.Btn_Color)
        Me.Panel3.Controls.Add(Me.Btn_BackColor)
        Me.Panel3.Controls.Add(Me.Btn_Underline)
        Me.Panel3.Controls.Add(Me.Btn_Italic)
        Me.Panel3.Controls.Add(Me.Btn_Bold)
        Me.Panel3.Controls.Add(Me.Btn_Tactile)
        Me.Panel3.Controls.Add(Me.Btn_Merge)
        Me.Panel3.Controls.Add(Me.Cb_Size)
        Me.Panel3.Controls.Add(Me.Cb_Font)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel3.Location = New System.Drawing.Point(207, 0)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(243, 118)
        Me.Panel3.TabIndex = 1
        '
        'Btn_Format
        '
        Me.Btn_Format.BackColor = System.Drawing.Color.White
        Me.Btn_Format.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Format.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Format.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Format.Image = CType(resources.GetObject("Btn_Format.Image"), System.Drawing.Image)
        Me.Btn_Format.Location = New System.Drawing.Point(121, 75)
        Me.Btn_Format.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Format.Name = "Btn_Format"
        Me.Btn_Format.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Format.TabIndex = 18
        Me.Tp.SetToolTip(Me.Btn_Format, "Format")
        Me.Btn_Format.UseVisualStyleBackColor = False
        '
        'Btn_Color
        '
        Me.Btn_Color.BackColor = System.Drawing.Color.White
        Me.Btn_Color.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Color.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Color.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Color.Image = CType(resources.GetObject("Btn_Color.Image"), System.Drawing.Image)
        Me.Btn_Color.Location = New System.Drawing.Point(202, 75)
        Me.Btn_Color.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Color.Name = "Btn_Color"
        Me.Btn_Color.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Color.TabIndex = 17
        Me.Tp.SetToolTip(Me.Btn_Color, "Couleur de la police de caractère" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyez sur Ctrl pour supprimer la couleur de police.")
        Me.Btn_Color.UseVisualStyleBackColor = False
        '
        'Btn_BackColor
        '
        Me.Btn_BackColor.BackColor = System.Drawing.Color.White
        Me.Btn_BackColor.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_BackColor.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_BackColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_BackColor.Image = CType(resources.GetObject("Btn_BackColor.Image"), System.Drawing.Image)
        Me.Btn_BackColor.Location = New System.Drawing.Point(162, 75)
        Me.Btn_BackColor.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_BackColor.Name = "Btn_BackColor"
        Me.Btn_BackColor.Size = New System.Drawing.Size(36, 36)
        Me.Btn_BackColor.TabIndex = 16
        Me.Tp.SetToolTip(Me.Btn_BackColor, "Couleur de fond de la cellule" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyez sur Ctrl pour supprimer la couleur de fond.")
        Me.Btn_BackColor.UseVisualStyleBackColor = False
        '
        'Btn_Underline
        '
        Me.Btn_Underline.BackColor = System.Drawing.Color.White
        Me.Btn_Underline.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Underline.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Underline.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Underline.Image = CType(resources.GetObject("Btn_Underline.Image"), System.Drawing.Image)
        Me.Btn_Underline.Location = New System.Drawing.Point(82, 75)
        Me.Btn_Underline.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Underline.Name = "Btn_Underline"
        Me.Btn_Underline.Size = New System.Drawing.Size(36, 36)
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
        Me.Btn_Italic.Location = New System.Drawing.Point(43, 75)
        Me.Btn_Italic.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Italic.Name = "Btn_Italic"
        Me.Btn_Italic.Size = New System.Drawing.Size(36, 36)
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
        Me.Btn_Bold.Location = New System.Drawing.Point(4, 75)
        Me.Btn_Bold.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Bold.Name = "Btn_Bold"
        Me.Btn_Bold.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Bold.TabIndex = 13
        Me.Tp.SetToolTip(Me.Btn_Bold, "Gras")
        Me.Btn_Bold.UseVisualStyleBackColor = False
        '
        'Btn_Tactile
        '
        Me.Btn_Tactile.BackColor = System.Drawing.Color.White
        Me.Btn_Tactile.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Tactile.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Tactile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Tactile.Image = My.Resources.Resources.Tactile1
        Me.Btn_Tactile.Location = New System.Drawing.Point(202, 24)
        Me.Btn_Tactile.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Tactile.Name = "Btn_Tactile"
        Me.Btn_Tactile.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Tactile.TabIndex = 12
        Me.Tp.SetToolTip(Me.Btn_Tactile, "Permet de lié un clavier tactile pour la saisie d'information sur le champ sélect" &
        "ionné." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyez sur Ctrl pour supprimer le clavier tactile attaché au champ sé" &
        "lectionné.")
        Me.Btn_Tactile.UseVisualStyleBackColor = False
        '
        'Btn_Merge
        '
        Me.Btn_Merge.BackColor = System.Drawing.Color.White
        Me.Btn_Merge.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Merge.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Merge.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Merge.Image = CType(resources.GetObject("Btn_Merge.Image"), System.Drawing.Image)
        Me.Btn_Merge.Location = New System.Drawing.Point(162, 24)
        Me.Btn_Merge.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Merge.Name = "Btn_Merge"
        Me.Btn_Merge.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Merge.TabIndex = 11
        Me.Tp.SetToolTip(Me.Btn_Merge, "Cette option vous permet de ne pas afficher les valeurs en double dans une grille" &
        ".")
        Me.Btn_Merge.UseVisualStyleBackColor = False
        '
        'Cb_Size
        '
        Me.Cb_Size.DropDownWidth = 50
        Me.Cb_Size.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Cb_Size.FormattingEnabled = True
        Me.Cb_Size.Items.AddRange(New Object() {"8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72"})
        Me.Cb_Size.Location = New System.Drawing.Point(109, 31)
        Me.Cb_Size.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Cb_Size.Name = "Cb_Size"
        Me.Cb_Size.Size = New System.Drawing.Size(47, 28)
        Me.Cb_Size.TabIndex = 2
        Me.Tp.SetToolTip(Me.Cb_Size, "Taille de la police de caractère." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Mettre une * derrière la taille signifie qu" &
        "e la taille de la police sera automatiquement réduite" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "afin de tenir dans la la" &
        "rgeur de la cellule.")
        '
        'Cb_Font
        '
        Me.Cb_Font.DropDownWidth = 200
        Me.Cb_Font.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Cb_Font.FormattingEnabled = True
        Me.Cb_Font.Location = New System.Drawing.Point(4, 31)
        Me.Cb_Font.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Cb_Font.Name = "Cb_Font"
        Me.Cb_Font.Size = New System.Drawing.Size(98, 28)
        Me.Cb_Font.TabIndex = 1
        Me.Tp.SetToolTip(Me.Cb_Font, "Police de caractère")
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Tan
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(241, 22)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Mise en Forme"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Btn_Hidden)
        Me.Panel2.Controls.Add(Me.Btn_3D)
        Me.Panel2.Controls.Add(Me.Btn_Freeze)
        Me.Panel2.Controls.Add(Me.Btn_CellColor)
        Me.Panel2.Controls.Add(Me.Btn_Hypertext)
        Me.Panel2.Controls.Add(Me.Btn_Secure)
        Me.Panel2.Controls.Add(Me.Btn_Required)
        Me.Panel2.Controls.Add(Me.Btn_RefreshAll)
        Me.Panel2.Controls.Add(Me.Btn_AlwaysActive)
        Me.Panel2.Controls.Add(Me.Btn_ReadOnly)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(207, 118)
        Me.Panel2.TabIndex = 0
        '
        'Btn_Hidden
        '
        Me.Btn_Hidden.BackColor = System.Drawing.Color.White
        Me.Btn_Hidden.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Hidden.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Hidden.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Hidden.Image = CType(resources.GetObject("Btn_Hidden.Image"), System.Drawing.Image)
        Me.Btn_Hidden.Location = New System.Drawing.Point(163, 75)
        Me.Btn_Hidden.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Hidden.Name = "Btn_Hidden"
        Me.Btn_Hidden.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Hidden.TabIndex = 27
        Me.Tp.SetToolTip(Me.Btn_Hidden, "Non visible")
        Me.Btn_Hidden.UseVisualStyleBackColor = False
        '
        'Btn_3D
        '
        Me.Btn_3D.BackColor = System.Drawing.Color.White
        Me.Btn_3D.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_3D.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_3D.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_3D.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Btn_3D.Location = New System.Drawing.Point(83, 75)
        Me.Btn_3D.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_3D.Name = "Btn_3D"
        Me.Btn_3D.Size = New System.Drawing.Size(36, 36)
        Me.Btn_3D.TabIndex = 26
        Me.Btn_3D.Text = "3D"
        Me.Tp.SetToolTip(Me.Btn_3D, "Permet de Créer ou Modifier le bouton 3D" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyez sur Ctrl pour supprimer le bo" &
        "uton 3D")
        Me.Btn_3D.UseVisualStyleBackColor = False
        '
        'Btn_Freeze
        '
        Me.Btn_Freeze.BackColor = System.Drawing.Color.White
        Me.Btn_Freeze.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Freeze.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Freeze.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Freeze.Image = CType(resources.GetObject("Btn_Freeze.Image"), System.Drawing.Image)
        Me.Btn_Freeze.Location = New System.Drawing.Point(123, 75)
        Me.Btn_Freeze.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Freeze.Name = "Btn_Freeze"
        Me.Btn_Freeze.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Freeze.TabIndex = 25
        Me.Tp.SetToolTip(Me.Btn_Freeze, "Les colonnes gelée (à gauche d'un tableau) sont toujours visible à l'écran même si" &
        " vous vous déplacer " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "vers la droite du tableau.")
        Me.Btn_Freeze.UseVisualStyleBackColor = False
        '
        'Btn_CellColor
        '
        Me.Btn_CellColor.BackColor = System.Drawing.Color.White
        Me.Btn_CellColor.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_CellColor.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_CellColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_CellColor.Image = My.Resources.Resources.Color
        Me.Btn_CellColor.Location = New System.Drawing.Point(43, 75)
        Me.Btn_CellColor.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_CellColor.Name = "Btn_CellColor"
        Me.Btn_CellColor.Size = New System.Drawing.Size(36, 36)
        Me.Btn_CellColor.TabIndex = 24
        Me.Tp.SetToolTip(Me.Btn_CellColor, "Permet d'accéder à la palette de couleur.")
        Me.Btn_CellColor.UseVisualStyleBackColor = False
        '
        'Btn_Hypertext
        '
        Me.Btn_Hypertext.BackColor = System.Drawing.Color.White
        Me.Btn_Hypertext.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Hypertext.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Hypertext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Hypertext.Image = CType(resources.GetObject("Btn_Hypertext.Image"), System.Drawing.Image)
        Me.Btn_Hypertext.Location = New System.Drawing.Point(4, 75)
        Me.Btn_Hypertext.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Hypertext.Name = "Btn_Hypertext"
        Me.Btn_Hypertext.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Hypertext.TabIndex = 23
        Me.Tp.SetToolTip(Me.Btn_Hypertext, "Champ de type Lien Hypertexte")
        Me.Btn_Hypertext.UseVisualStyleBackColor = False
        '
        'Btn_Secure
        '
        Me.Btn_Secure.BackColor = System.Drawing.Color.White
        Me.Btn_Secure.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Secure.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Secure.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Secure.Image = CType(resources.GetObject("Btn_Secure.Image"), System.Drawing.Image)
        Me.Btn_Secure.Location = New System.Drawing.Point(163, 24)
        Me.Btn_Secure.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Secure.Name = "Btn_Secure"
        Me.Btn_Secure.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Secure.TabIndex = 22
        Me.Tp.SetToolTip(Me.Btn_Secure, "Cellule sécurisée. Une demande de modification vous sera demandée lors" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "de la saisie si" &
        " la cellule n'est pas vide. Cette modification sera tracée dans le journal" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "des évèn" &
        "ements de Séquoia.")
        Me.Btn_Secure.UseVisualStyleBackColor = False
        '
        'Btn_Required
        '
        Me.Btn_Required.BackColor = System.Drawing.Color.White
        Me.Btn_Required.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_Required.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_Required.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Required.Image = CType(resources.GetObject("Btn_Required.Image"), System.Drawing.Image)
        Me.Btn_Required.Location = New System.Drawing.Point(123, 24)
        Me.Btn_Required.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_Required.Name = "Btn_Required"
        Me.Btn_Required.Size = New System.Drawing.Size(36, 36)
        Me.Btn_Required.TabIndex = 21
        Me.Tp.SetToolTip(Me.Btn_Required, "Valeur obligatoire")
        Me.Btn_Required.UseVisualStyleBackColor = False
        '
        'Btn_RefreshAll
        '
        Me.Btn_RefreshAll.BackColor = System.Drawing.Color.White
        Me.Btn_RefreshAll.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_RefreshAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_RefreshAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_RefreshAll.Image = My.Resources.Resources.icon_refresh32
        Me.Btn_RefreshAll.Location = New System.Drawing.Point(83, 24)
        Me.Btn_RefreshAll.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_RefreshAll.Name = "Btn_RefreshAll"
        Me.Btn_RefreshAll.Size = New System.Drawing.Size(36, 36)
        Me.Btn_RefreshAll.TabIndex = 20
        Me.Tp.SetToolTip(Me.Btn_RefreshAll, resources.GetString("Btn_RefreshAll.ToolTip"))
        Me.Btn_RefreshAll.UseVisualStyleBackColor = False
        '
        'Btn_AlwaysActive
        '
        Me.Btn_AlwaysActive.BackColor = System.Drawing.Color.White
        Me.Btn_AlwaysActive.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_AlwaysActive.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_AlwaysActive.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AlwaysActive.Image = CType(resources.GetObject("Btn_AlwaysActive.Image"), System.Drawing.Image)
        Me.Btn_AlwaysActive.Location = New System.Drawing.Point(43, 24)
        Me.Btn_AlwaysActive.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_AlwaysActive.Name = "Btn_AlwaysActive"
        Me.Btn_AlwaysActive.Size = New System.Drawing.Size(36, 36)
        Me.Btn_AlwaysActive.TabIndex = 19
        Me.Tp.SetToolTip(Me.Btn_AlwaysActive, "Toujours Actif, même sur un enregistrement verrouiller, vous aurez la possibilité" &
        "" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "de saisir des données dans la cellule.")
        Me.Btn_AlwaysActive.UseVisualStyleBackColor = False
        '
        'Btn_ReadOnly
        '
        Me.Btn_ReadOnly.BackColor = System.Drawing.Color.White
        Me.Btn_ReadOnly.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Btn_ReadOnly.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Beige
        Me.Btn_ReadOnly.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_ReadOnly.Image = CType(resources.GetObject("Btn_ReadOnly.Image"), System.Drawing.Image)
        Me.Btn_ReadOnly.Location = New System.Drawing.Point(3, 24)
        Me.Btn_ReadOnly.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Btn_ReadOnly.Name = "Btn_ReadOnly"
        Me.Btn_ReadOnly.Size = New System.Drawing.Size(36, 36)
        Me.Btn_ReadOnly.TabIndex = 18
        Me.Tp.SetToolTip(Me.Btn_ReadOnly, "Lecture Seule")
        Me.Btn_ReadOnly.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Tan
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label10.Location = New System.Drawing.Point(0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(205, 22)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Cellule"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Sp
        '
        Me.Sp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Sp.Location = New System.Drawing.Point(0, 233)
        Me.Sp.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Sp.Name = "Sp"
        '
        'Sp.Panel1
        '
        Me.Sp.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Sp.Panel1.Controls.Add(Me.Spc_Double)
        '
        'Sp.Panel2
        '
        Me.Sp.Panel2.Controls.Add(Me.PgPolymorphes)
        Me.Sp.Panel2.Controls.Add(Me.BtnPar)
        Me.Sp.Panel2.Controls.Add(Me.Label5)
        Me.Sp.Panel2.Controls.Add(Me.Txt_SQL)
        Me.Sp.Panel2.Controls.Add(Me.Label3)
        Me.Sp.Panel2.Controls.Add(Me.Txt_Id)
        Me.Sp.Panel2.Controls.Add(Me.Label1)
        Me.Sp.Panel2.Controls.Add(Me.Pg_TableMain)
        Me.Sp.Panel2.Controls.Add(Me.Label2)
        Me.Sp.Panel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Sp.Size = New System.Drawing.Size(1683, 391)
        Me.Sp.SplitterDistance = 1274
        Me.Sp.SplitterWidth = 3
        Me.Sp.TabIndex = 0
        '
        'Spc_Double
        '
        Me.Spc_Double.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Spc_Double.Location = New System.Drawing.Point(0, 0)
        Me.Spc_Double.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Spc_Double.Name = "Spc_Double"
        '
        'Spc_Double.Panel1
        '
        Me.Spc_Double.Panel1.Tag = "1"
        '
        'Spc_Double.Panel2
        '
        Me.Spc_Double.Panel2.Tag = "2"
        Me.Spc_Double.Panel2Collapsed = True
        Me.Spc_Double.Size = New System.Drawing.Size(1274, 391)
        Me.Spc_Double.SplitterDistance = 450
        Me.Spc_Double.SplitterWidth = 3
        Me.Spc_Double.TabIndex = 0
        '
        'PgPolymorphes
        '
        Me.PgPolymorphes.AllowDrop = True
        Me.PgPolymorphes.BackColor = System.Drawing.SystemColors.Window
        Me.PgPolymorphes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PgPolymorphes.CurrentCell = Nothing
        Me.PgPolymorphes.CurrentDr = Nothing
        Me.PgPolymorphes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PgPolymorphes.FixedHeightLine = -1.0!
        Me.PgPolymorphes.Flashing = Nothing
        Me.PgPolymorphes.GED = False
        Me.PgPolymorphes.HSVisible = False
        Me.PgPolymorphes.IsActionQuery = False
        Me.PgPolymorphes.IsComboBox = False
        Me.PgPolymorphes.IsGrid = False
        Me.PgPolymorphes.Location = New System.Drawing.Point(0, 172)
        Me.PgPolymorphes.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.PgPolymorphes.MaxHeightLine = -1.0!
        Me.PgPolymorphes.Name = "PgPolymorphes"
        Me.PgPolymorphes.ParentPolyCombo = Nothing
        Me.PgPolymorphes.ParentPolyList = Nothing
        Me.PgPolymorphes.SelectedValue = Nothing
        Me.PgPolymorphes.SelectedValues = Nothing
        Me.PgPolymorphes.SimpleMenu = False
        Me.PgPolymorphes.Size = New System.Drawing.Size(406, 169)
        Me.PgPolymorphes.SQLString = Nothing
        Me.PgPolymorphes.TabIndex = 40
        Me.PgPolymorphes.VisibilityFieldName = False
        Me.PgPolymorphes.VSVisible = False
        Me.PgPolymorphes.Xml = Nothing
        '
        'BtnPar
        '
        Me.BtnPar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BtnPar.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.BtnPar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPar.Location = New System.Drawing.Point(0, 341)
        Me.BtnPar.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnPar.Name = "BtnPar"
        Me.BtnPar.Size = New System.Drawing.Size(406, 50)
        Me.BtnPar.TabIndex = 50
        Me.BtnPar.Text = "+ de Paramètre"
        Me.BtnPar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnPar.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Location = New System.Drawing.Point(0, 149)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(406, 23)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Liste des Champs"
        '
        'Txt_SQL
        '
        Me.Txt_SQL.Dock = System.Windows.Forms.DockStyle.Top
        Me.Txt_SQL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Txt_SQL.Location = New System.Drawing.Point(0, 123)
        Me.Txt_SQL.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Txt_SQL.Name = "Txt_SQL"
        Me.Txt_SQL.Size = New System.Drawing.Size(406, 26)
        Me.Txt_SQL.TabIndex = 30
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label3.Image = My.Resources.Resources.EditCell
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(0, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(406, 23)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Requête SQL source"
        '
        'Txt_Id
        '
        Me.Txt_Id.Dock = System.Windows.Forms.DockStyle.Top
        Me.Txt_Id.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Txt_Id.Location = New System.Drawing.Point(0, 74)
        Me.Txt_Id.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Txt_Id.Name = "Txt_Id"
        Me.Txt_Id.Size = New System.Drawing.Size(406, 26)
        Me.Txt_Id.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label1.Location = New System.Drawing.Point(0, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(406, 23)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Identifiant de votre Polymorphe"
        '
        'Pg_TableMain
        '
        Me.Pg_TableMain.AllowDrop = True
        Me.Pg_TableMain.BackColor = System.Drawing.SystemColors.Window
        Me.Pg_TableMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pg_TableMain.CurrentCell = Nothing
        Me.Pg_TableMain.CurrentDr = Nothing
        Me.Pg_TableMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pg_TableMain.FixedHeightLine = -1.0!
        Me.Pg_TableMain.Flashing = Nothing
        Me.Pg_TableMain.GED = False
        Me.Pg_TableMain.HSVisible = False
        Me.Pg_TableMain.IsActionQuery = False
        Me.Pg_TableMain.IsComboBox = True
        Me.Pg_TableMain.IsGrid = False
        Me.Pg_TableMain.Location = New System.Drawing.Point(0, 23)
        Me.Pg_TableMain.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Pg_TableMain.MaxHeightLine = -1.0!
        Me.Pg_TableMain.Name = "Pg_TableMain"
        Me.Pg_TableMain.ParentPolyCombo = Nothing
        Me.Pg_TableMain.ParentPolyList = Nothing
        Me.Pg_TableMain.SelectedValue = Nothing
        Me.Pg_TableMain.SelectedValues = Nothing
        Me.Pg_TableMain.SimpleMenu = False
        Me.Pg_TableMain.Size = New System.Drawing.Size(406, 28)
        Me.Pg_TableMain.SQLString = Nothing
        Me.Pg_TableMain.TabIndex = 10
        Me.Pg_TableMain.VisibilityFieldName = False
        Me.Pg_TableMain.VSVisible = False
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(406, 23)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Table principale"
        '
        'CmnuCreate
        '
        Me.CmnuCreate.Font = New System.Drawing.Font("Arial Narrow", 12.0!)
        Me.CmnuCreate.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CmnuCreate.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSInsert, Me.TS_CreateNewField, Me.TSCreateCopy, Me.TSCreatePaste, Me.TSDeleteField, Me.ToolStripSeparator7, Me.TS_CreateSelect, Me.TsPropertyGroupOrUser, Me.ToolStripSeparator12, Me.TSGroupField, Me.TSDissociateField, Me.ToolStripSeparator11, Me.Ts_Close})
        Me.CmnuCreate.Name = "Cmnu"
        Me.CmnuCreate.Size = New System.Drawing.Size(284, 282)
        '
        'TSInsert
        '
        Me.TSInsert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Cmnu_InsLeft, Me.Cmnu_InsRight, Me.ToolStripSeparator2, Me.Cmnu_InsTop, Me.Cmnu_InsBottom, Me.ToolStripSeparator6, Me.Cmnu_Pivot, Me.ToolStripSeparator4, Me.Cmnu_HideTop, Me.Cmnu_HideBottom, Me.ToolStripSeparator13, Me.Cmnu_TotalColumn, Me.ToolStripSeparator16, Me.Cmnu_FixedHeightLine, Me.Cmnu_MaxHeightLine})
        Me.TSInsert.Name = "TSInsert"
        Me.TSInsert.Size = New System.Drawing.Size(283, 26)
        Me.TSInsert.Text = "Insérer - Options"
        '
        'Cmnu_InsLeft
        '
        Me.Cmnu_InsLeft.Image = My.Resources.Resources.OnLeft
        Me.Cmnu_InsLeft.Name = "Cmnu_InsLeft"
        Me.Cmnu_InsLeft.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Left), System.Windows.Forms.Keys)
        Me.Cmnu_InsLeft.Size = New System.Drawing.Size(325, 26)
        Me.Cmnu_InsLeft.Text = "Insérer une colonne à gauche"
        '
        'Cmnu_InsRight
        '
        Me.Cmnu_InsRight.Image = My.Resources.Resources.OnRight
        Me.Cmnu_InsRight.Name = "Cmnu_InsRight"
        Me.Cmnu_InsRight.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Right), System.Windows.Forms.Keys)
        Me.Cmnu_InsRight.Size = New System.Drawing.Size(325, 26)
        Me.Cmnu_InsRight.Text = "Insérer une colonne à droite"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(322, 6)
        '
        'Cmnu_InsTop
        '
        Me.Cmnu_InsTop.Image = My.Resources.Resources.OnTop
        Me.Cmnu_InsTop.Name = "Cmnu_InsTop"
        Me.Cmnu_InsTop.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Up), System.Windows.Forms.Keys)
        Me.Cmnu_InsTop.Size = New System.Drawing.Size(325, 26)
        Me.Cmnu_InsTop.Text = "Insérer une ligne au-dessus"
        '
        'Cmnu_InsBottom
        '
        Me.Cmnu_InsBottom.Image = My.Resources.Resources.OnBottom
        Me.Cmnu_InsBottom.Name = "Cmnu_InsBottom"
        Me.Cmnu_InsBottom.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Down), System.Windows.Forms.Keys)
        Me.Cmnu_InsBottom.Size = New System.Drawing.Size(325, 26)
        Me.Cmnu_InsBottom.Text = "Insérer une ligne au-dessous"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(322, 6)
        '
        'Cmnu_Pivot
        '
        Me.Cmnu_Pivot.Name = "Cmnu_Pivot"
        Me.Cmnu_Pivot.Size = New System.Drawing.Size(325, 26)
        Me.Cmnu_Pivot.Text = "Insérer un champ Pivot"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(322, 6)
        '
        'Cmnu_HideTop
        '
        Me.Cmnu_HideTop.Image = CType(resources.GetObject("Cmnu_HideTop.Image"), System.Drawing.Image)
        Me.Cmnu_HideTop.Name = "Cmnu_HideTop"
        Me.Cmnu_HideTop.Size = New System.Drawing.Size(325, 26)
        Me.Cmnu_HideTop.Text = "Voir/Masquer partie haute"
        '
        'Cmnu_HideBottom
        '
        Me.Cmnu_HideBottom.Image = CType(resources.GetObject("Cmnu_HideBottom.Image"), System.Drawing.Image)
        Me.Cmnu_HideBottom.Name = "Cmnu_HideBottom"
        Me.Cmnu_HideBottom.Size = New System.Drawing.Size(325, 26)
        Me.Cmnu_HideBottom.Text = "Voir/Masquer partie basse"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(322, 6)
        '
        'Cmnu_TotalColumn
        '
        Me.Cmnu_TotalColumn.Name = "Cmnu_TotalColumn"
        Me.Cmnu_TotalColumn.Size = New System.Drawing.Size(325, 26)
        Me.Cmnu_TotalColumn.Text = "Pas de calcul du total de la colonne"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(322, 6)
        '
        'Cmnu_FixedHeightLine
        '
        Me.Cmnu_FixedHeightLine.Name = "Cmnu_FixedHeightLine"
        Me.Cmnu_FixedHeightLine.Size = New System.Drawing.Size(325, 26)
        Me.Cmnu_FixedHeightLine.Text = "Hauteur Fixe des lignes"
        '
        'Cmnu_MaxHeightLine
        '
        Me.Cmnu_MaxHeightLine.Name = "Cmnu_MaxHeightLine"
        Me.Cmnu_MaxHeightLine.Size = New System.Drawing.Size(325, 26)
        Me.Cmnu_MaxHeightLine.Text = "Hauteur Max des lignes"
        '
        'TS_CreateNewField
        '
        Me.TS_CreateNewField.Image = My.Resources.Resources.NewRecord
        Me.TS_CreateNewField.Name = "TS_CreateNewField"
        Me.TS_CreateNewField.Size = New System.Drawing.Size(283, 26)
        Me.TS_CreateNewField.Text = "Créer un nouveau champ"
        '
        'TSCreateCopy
        '
        Me.TSCreateCopy.Image = My.Resources.Resources.Copy
        Me.TSCreateCopy.Name = "TSCreateCopy"
        Me.TSCreateCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.TSCreateCopy.Size = New System.Drawing.Size(283, 26)
        Me.TSCreateCopy.Text = "Copier"
        '
        'TSCreatePaste
        '
        Me.TSCreatePaste.Image = My.Resources.Resources.Paste
        Me.TSCreatePaste.Name = "TSCreatePaste"
        Me.TSCreatePaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.TSCreatePaste.Size = New System.Drawing.Size(283, 26)
        Me.TSCreatePaste.Text = "Coller"
        '
        'TSDeleteField
        '
        Me.TSDeleteField.Image = My.Resources.Resources.DelRecord
        Me.TSDeleteField.Name = "TSDeleteField"
        Me.TSDeleteField.Size = New System.Drawing.Size(283, 26)
        Me.TSDeleteField.Text = "Supprimer"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(280, 6)
        '
        'TS_CreateSelect
        '
        Me.TS_CreateSelect.Name = "TS_CreateSelect"
        Me.TS_CreateSelect.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.TS_CreateSelect.Size = New System.Drawing.Size(283, 26)
        Me.TS_CreateSelect.Text = "Créer une chaine SELECT"
        '
        'TsPropertyGroupOrUser
        '
        Me.TsPropertyGroupOrUser.Image = My.Resources.Resources.Parameters
        Me.TsPropertyGroupOrUser.Name = "TsPropertyGroupOrUser"
        Me.TsPropertyGroupOrUser.Size = New System.Drawing.Size(283, 26)
        Me.TsPropertyGroupOrUser.Text = "Propriété Groupe ou Utilisateur"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(280, 6)
        '
        'TSGroupField
        '
        Me.TSGroupField.Image = My.Resources.Resources.Grouper
        Me.TSGroupField.Name = "TSGroupField"
        Me.TSGroupField.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.TSGroupField.Size = New System.Drawing.Size(283, 26)
        Me.TSGroupField.Text = "Grouper les Champs"
        '
        'TSDissociateField
        '
        Me.TSDissociateField.Image = My.Resources.Resources.Dissocier
        Me.TSDissociateField.Name = "TSDissociateField"
        Me.TSDissociateField.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.TSDissociateField.Size = New System.Drawing.Size(283, 26)
        Me.TSDissociateField.Text = "Dissocier les Champs"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(280, 6)
        '
        'Ts_Close
        '
        Me.Ts_Close.Image = CType(resources.GetObject("Ts_Close.Image"), System.Drawing.Image)
        Me.Ts_Close.Name = "Ts_Close"
        Me.Ts_Close.Size = New System.Drawing.Size(283, 26)
        Me.Ts_Close.Text = "Fermer le mode Création"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(263, 6)
        '
        'Pnl_CPmnu
        '
        Me.Pnl_CPmnu.Controls.Add(Me.Lbl_ReduceCMenu)
        Me.Pnl_CPmnu.Controls.Add(Me.CPMnu)
        Me.Pnl_CPmnu.Dock = System.Windows.Forms.DockStyle.Right
        Me.Pnl_CPmnu.Location = New System.Drawing.Point(1683, 233)
        Me.Pnl_CPmnu.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Pnl_CPmnu.Name = "Pnl_CPmnu"
        Me.Pnl_CPmnu.Size = New System.Drawing.Size(116, 391)
        Me.Pnl_CPmnu.TabIndex = 3
        '
        'Lbl_ReduceCMenu
        '
        Me.Lbl_ReduceCMenu.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Lbl_ReduceCMenu.Dock = System.Windows.Forms.DockStyle.Left
        Me.Lbl_ReduceCMenu.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Lbl_ReduceCMenu.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Lbl_ReduceCMenu.Location = New System.Drawing.Point(0, 0)
        Me.Lbl_ReduceCMenu.Name = "Lbl_ReduceCMenu"
        Me.Lbl_ReduceCMenu.Size = New System.Drawing.Size(14, 391)
        Me.Lbl_ReduceCMenu.TabIndex = 7
        Me.Lbl_ReduceCMenu.Text = "......"
        Me.Lbl_ReduceCMenu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lbl_ReduceCMenu.Visible = False
        '
        'CPMnu
        '
        Me.CPMnu.AllowDrop = True
        Me.CPMnu.AutoScroll = True
        Me.CPMnu.AutoScrollMinSize = New System.Drawing.Size(0, 10)
        Me.CPMnu.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.CPMnu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CPMnu.DtMenu = Nothing
        Me.CPMnu.Location = New System.Drawing.Point(0, 0)
        Me.CPMnu.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.CPMnu.Name = "CPMnu"
        Me.CPMnu.Size = New System.Drawing.Size(116, 391)
        Me.CPMnu.TabIndex = 1
        Me.CPMnu.ViewDirection = PolyMenu.Direction.Horizontal
        Me.CPMnu.WidthMenu = 100
        '
        'LblSearch
        '
        Me.LblSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblSearch.BackColor = System.Drawing.SystemColors.Window
        Me.LblSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblSearch.ForeColor = System.Drawing.SystemColors.ActiveBorder
        Me.LblSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblSearch.Location = New System.Drawing.Point(3, 83)
        Me.LblSearch.Name = "LblSearch"
        Me.LblSearch.Size = New System.Drawing.Size(170, 27)
        Me.LblSearch.TabIndex = 3
        Me.LblSearch.Text = "Rechercher" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.LblSearch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Tp.SetToolTip(Me.LblSearch, "Tapez votre recherche ici")
        '
        'PBox_Sequoia
        '
        Me.PBox_Sequoia.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PBox_Sequoia.BackColor = System.Drawing.Color.Transparent
        Me.PBox_Sequoia.BackgroundImage = My.Resources.Resources.Sequoia_Green
        Me.PBox_Sequoia.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PBox_Sequoia.Location = New System.Drawing.Point(137, 0)
        Me.PBox_Sequoia.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.PBox_Sequoia.Name = "PBox_Sequoia"
        Me.PBox_Sequoia.Size = New System.Drawing.Size(39, 81)
        Me.PBox_Sequoia.TabIndex = 29
        Me.PBox_Sequoia.TabStop = False
        Me.Tp.SetToolTip(Me.PBox_Sequoia, "CLiquez ici pour des options supplémentaires.")
        '
        'CmnuTxtSearch
        '
        Me.CmnuTxtSearch.Font = New System.Drawing.Font("Arial Narrow", 12.0!)
        Me.CmnuTxtSearch.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CmnuTxtSearch.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSCancelText, Me.ToolStripSeparator8, Me.TSCutText, Me.TSCopyText, Me.TSPasteText, Me.TSDeleteText, Me.TSSelectAllText, Me.ToolStripSeparator15, Me.TSRefreshText})
        Me.CmnuTxtSearch.Name = "Cmnu"
        Me.CmnuTxtSearch.Size = New System.Drawing.Size(291, 198)
        '
        'TSCancelText
        '
        Me.TSCancelText.Name = "TSCancelText"
        Me.TSCancelText.ShortcutKeyDisplayString = "Esc"
        Me.TSCancelText.Size = New System.Drawing.Size(290, 26)
        Me.TSCancelText.Text = "Annuler"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(287, 6)
        '
        'TSCutText
        '
        Me.TSCutText.Image = My.Resources.Resources.Cut
        Me.TSCutText.Name = "TSCutText"
        Me.TSCutText.Size = New System.Drawing.Size(290, 26)
        Me.TSCutText.Text = "Couper"
        '
        'TSCopyText
        '
        Me.TSCopyText.Image = My.Resources.Resources.Copy
        Me.TSCopyText.Name = "TSCopyText"
        Me.TSCopyText.Size = New System.Drawing.Size(290, 26)
        Me.TSCopyText.Text = "Copier"
        Me.TSCopyText.ToolTipText = "Copier les données Sélectionnées." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Appuyer sur Shift pour ne pas cop" &
    "ier les en-têtes de colonne."
        '
        'TSPasteText
        '
        Me.TSPasteText.Image = My.Resources.Resources.Paste
        Me.TSPasteText.Name = "TSPasteText"
        Me.TSPasteText.Size = New System.Drawing.Size(290, 26)
        Me.TSPasteText.Text = "Coller"
        Me.TSPasteText.ToolTipText = "Coller le contenu du presse papier"
        '
        'TSDeleteText
        '
        Me.TSDeleteText.Image = My.Resources.Resources.DelRecord
        Me.TSDeleteText.Name = "TSDeleteText"
        Me.TSDeleteText.Size = New System.Drawing.Size(290, 26)
        Me.TSDeleteText.Text = "Supprimer"
        '
        'TSSelectAllText
        '
        Me.TSSelectAllText.Name = "TSSelectAllText"
        Me.TSSelectAllText.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.TSSelectAllText.Size = New System.Drawing.Size(290, 26)
        Me.TSSelectAllText.Text = "Tout Sélectionner"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(287, 6)
        '
        'TSRefreshText
        '
        Me.TSRefreshText.Image = My.Resources.Resources.icon_refresh
        Me.TSRefreshText.Name = "TSRefreshText"
        Me.TSRefreshText.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.TSRefreshText.Size = New System.Drawing.Size(290, 26)
        Me.TSRefreshText.Text = "Actualiser la liste de recherche"
        '
        'Pnl_Menu
        '
        Me.Pnl_Menu.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Pnl_Menu.Controls.Add(Me.Lbl_ReduceMenu)
        Me.Pnl_Menu.Controls.Add(Me.PMnu)
        Me.Pnl_Menu.Controls.Add(Me.Pnl_Right)
        Me.Pnl_Menu.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pnl_Menu.Font = New System.Drawing.Font("Arial Narrow", 12.0!)
        Me.Pnl_Menu.Location = New System.Drawing.Point(0, 0)
        Me.Pnl_Menu.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Pnl_Menu.Name = "Pnl_Menu"
        Me.Pnl_Menu.Size = New System.Drawing.Size(1799, 115)
        Me.Pnl_Menu.TabIndex = 0
        '
        'Lbl_ReduceMenu
        '
        Me.Lbl_ReduceMenu.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Lbl_ReduceMenu.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Lbl_ReduceMenu.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Lbl_ReduceMenu.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Lbl_ReduceMenu.Location = New System.Drawing.Point(0, 101)
        Me.Lbl_ReduceMenu.Name = "Lbl_ReduceMenu"
        Me.Lbl_ReduceMenu.Size = New System.Drawing.Size(1624, 14)
        Me.Lbl_ReduceMenu.TabIndex = 6
        Me.Lbl_ReduceMenu.Text = "....................."
        Me.Lbl_ReduceMenu.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Lbl_ReduceMenu.Visible = False
        '
        'PMnu
        '
        Me.PMnu.AllowDrop = True
        Me.PMnu.AutoScroll = True
        Me.PMnu.AutoScrollMinSize = New System.Drawing.Size(0, 10)
        Me.PMnu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PMnu.DtMenu = Nothing
        Me.PMnu.Location = New System.Drawing.Point(0, 0)
        Me.PMnu.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.PMnu.Name = "PMnu"
        Me.PMnu.Size = New System.Drawing.Size(1624, 115)
        Me.PMnu.TabIndex = 5
        Me.PMnu.ViewDirection = PolyMenu.Direction.Horizontal
        Me.PMnu.WidthMenu = 100
        '
        'Pnl_Right
        '
        Me.Pnl_Right.BackColor = System.Drawing.Color.Transparent
        Me.Pnl_Right.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Pnl_Right.Controls.Add(Me.FLP)
        Me.Pnl_Right.Controls.Add(Me.PBox_Sequoia)
        Me.Pnl_Right.Controls.Add(Me.LblSearch)
        Me.Pnl_Right.Controls.Add(Me.TxtSearch)
        Me.Pnl_Right.Dock = System.Windows.Forms.DockStyle.Right
        Me.Pnl_Right.Location = New System.Drawing.Point(1624, 0)
        Me.Pnl_Right.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Pnl_Right.Name = "Pnl_Right"
        Me.Pnl_Right.Size = New System.Drawing.Size(175, 115)
        Me.Pnl_Right.TabIndex = 4
        '
        'FLP
        '
        Me.FLP.Controls.Add(Me.BtnAction)
        Me.FLP.Controls.Add(Me.BtnYouTube)
        Me.FLP.Location = New System.Drawing.Point(3, 0)
        Me.FLP.Margin = New System.Windows.Forms.Padding(1)
        Me.FLP.Name = "FLP"
        Me.FLP.Size = New System.Drawing.Size(130, 81)
        Me.FLP.TabIndex = 0
        '
        'BtnAction
        '
        Me.BtnAction.BackColor = System.Drawing.Color.White
        Me.BtnAction.BackgroundImage = My.Resources.Resources.Tache_Vert
        Me.BtnAction.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnAction.Location = New System.Drawing.Point(1, 1)
        Me.BtnAction.Margin = New System.Windows.Forms.Padding(1)
        Me.BtnAction.Name = "BtnAction"
        Me.BtnAction.Size = New System.Drawing.Size(63, 79)
        Me.BtnAction.TabIndex = 0
        '
        'BtnYouTube
        '
        Me.BtnYouTube.BackColor = System.Drawing.Color.White
        Me.BtnYouTube.BackgroundImage = My.Resources.Resources.Youtube
        Me.BtnYouTube.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnYouTube.Location = New System.Drawing.Point(66, 1)
        Me.BtnYouTube.Margin = New System.Windows.Forms.Padding(1)
        Me.BtnYouTube.Name = "BtnYouTube"
        Me.BtnYouTube.Size = New System.Drawing.Size(63, 81)
        Me.BtnYouTube.TabIndex = 1
        '
        'TxtSearch
        '
        Me.TxtSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TxtSearch.ContextMenuStrip = Me.CmnuTxtSearch
        Me.TxtSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.TxtSearch.Location = New System.Drawing.Point(3, 83)
        Me.TxtSearch.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.TxtSearch.MaxLength = 50
        Me.TxtSearch.Name = "TxtSearch"
        Me.TxtSearch.Size = New System.Drawing.Size(169, 26)
        Me.TxtSearch.TabIndex = 1
        '
        'Cmnu
        '
        Me.Cmnu.Font = New System.Drawing.Font("Arial Narrow", 12.0!)
        Me.Cmnu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Cmnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSAssist, Me.TSAdmin, Me.ToolStripSeparator1, Me.TSColor, Me.ToolStripSeparator19, Me.TSMenuOnLeft, Me.TSTactile, Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.TSCB, Me.TS_APIKey, Me.ToolStripSeparator9, Me.TSMenuProg})
        Me.Cmnu.Name = "Cmnu"
        Me.Cmnu.Size = New System.Drawing.Size(286, 262)
        '
        'TSAssist
        '
        Me.TSAssist.Image = My.Resources.Resources.Assistance
        Me.TSAssist.Name = "TSAssist"
        Me.TSAssist.Size = New System.Drawing.Size(285, 26)
        Me.TSAssist.Text = "Télé-Assistance"
        '
        'TSAdmin
        '
        Me.TSAdmin.Image = My.Resources.Resources.Admin
        Me.TSAdmin.Name = "TSAdmin"
        Me.TSAdmin.Size = New System.Drawing.Size(285, 26)
        Me.TSAdmin.Text = "Passer en Mode Administrateur"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(282, 6)
        '
        'TSColor
        '
        Me.TSColor.Image = My.Resources.Resources.Color
        Me.TSColor.Name = "TSColor"
        Me.TSColor.Size = New System.Drawing.Size(285, 26)
        Me.TSColor.Text = "Couleurs et options"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(282, 6)
        '
        'TSMenuOnLeft
        '
        Me.TSMenuOnLeft.Name = "TSMenuOnLeft"
        Me.TSMenuOnLeft.Size = New System.Drawing.Size(285, 26)
        Me.TSMenuOnLeft.Text = "Menu à gauche de l'écran"
        '
        'TSTactile
        '
        Me.TSTactile.Name = "TSTactile"
        Me.TSTactile.Size = New System.Drawing.Size(285, 26)
        Me.TSTactile.Text = "Mode Tactile"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(282, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(285, 26)
        Me.ToolStripMenuItem2.Text = "Réinitialisation Taille des Fenêtres"
        Me.ToolStripMenuItem2.ToolTipText = "Cette action récinitialise les paramètres de taille de fenêtres que vous avez pu " &
    "définir."
        '
        'TSCB
        '
        Me.TSCB.Image = My.Resources.Resources.Open
        Me.TSCB.Name = "TSCB"
        Me.TSCB.Size = New System.Drawing.Size(285, 26)
        Me.TSCB.Text = "Répertoire de l'application"
        '
        'TS_APIKey
        '
        Me.TS_APIKey.Image = My.Resources.Resources.Clé_API1
        Me.TS_APIKey.Name = "TS_APIKey"
        Me.TS_APIKey.Size = New System.Drawing.Size(285, 26)
        Me.TS_APIKey.Text = "Obtenir une clé d'API"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(282, 6)
        '
        'TSMenuProg
        '
        Me.TSMenuProg.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSNewMenu, Me.TSDeleteMenu, Me.ToolStripSeparator14, Me.TSReinitPwdSa, Me.TSRestartSQLServer, Me.ToolStripSeparator17, Me.TSInstallService, Me.TSInstallApi, Me.ToolStripSeparator18, Me.TSCopyBase})
        Me.TSMenuProg.Image = My.Resources.Resources.Ok
        Me.TSMenuProg.Name = "TSMenuProg"
        Me.TSMenuProg.Size = New System.Drawing.Size(285, 26)
        Me.TSMenuProg.Text = "Menus et Paramètres avancés"
        '
        'TSNewMenu
        '
        Me.TSNewMenu.Image = My.Resources.Resources.NewRecord
        Me.TSNewMenu.Name = "TSNewMenu"
        Me.TSNewMenu.Size = New System.Drawing.Size(259, 26)
        Me.TSNewMenu.Text = "Nouveau Menu"
        Me.TSNewMenu.ToolTipText = "Vous permet de créer un nouveau menu, que vous pourrez affecter " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "à un ou plusieurs utilis" &
    "ateurs ou groupe d'utilisateurs." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Menu Accessible uniquement en Administra" &
    "teur (sa)"
        '
        'TSDeleteMenu
        '
        Me.TSDeleteMenu.Image = My.Resources.Resources.DelRecord
        Me.TSDeleteMenu.Name = "TSDeleteMenu"
        Me.TSDeleteMenu.Size = New System.Drawing.Size(259, 26)
        Me.TSDeleteMenu.Text = "Supprimer le Menu"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(256, 6)
        '
        'TSReinitPwdSa
        '
        Me.TSReinitPwdSa.Image = My.Resources.Resources.lock
        Me.TSReinitPwdSa.Name = "TSReinitPwdSa"
        Me.TSReinitPwdSa.Size = New System.Drawing.Size(259, 26)
        Me.TSReinitPwdSa.Text = "Réinitialiser mot de passe SA"
        Me.TSReinitPwdSa.ToolTipText = "Cette action réinitialise le mot de passe de l'administrateur (SA)."
        '
        'TSRestartSQLServer
        '
        Me.TSRestartSQLServer.Image = My.Resources.Resources.Redo_24
        Me.TSRestartSQLServer.Name = "TSRestartSQLServer"
        Me.TSRestartSQLServer.Size = New System.Drawing.Size(259, 26)
        Me.TSRestartSQLServer.Text = "Redémarrer SQL Server"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(256, 6)
        '
        'TSInstallService
        '
        Me.TSInstallService.Image = My.Resources.Resources.Parameters
        Me.TSInstallService.Name = "TSInstallService"
        Me.TSInstallService.Size = New System.Drawing.Size(259, 26)
        Me.TSInstallService.Text = "Mise à jour du service"
        Me.TSInstallService.ToolTipText = "Cette action met à jour le service Windows et l'API. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Cette action nécessite un " &
    "démarrage de l'application en mode Aministrateur."
        '
        'TSInstallApi
        '
        Me.TSInstallApi.Image = My.Resources.Resources.Msg
        Me.TSInstallApi.Name = "TSInstallApi"
        Me.TSInstallApi.Size = New System.Drawing.Size(259, 26)
        Me.TSInstallApi.Text = "Mise à jour de l'API"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(256, 6)
        '
        'TSCopyBase
        '
        Me.TSCopyBase.Name = "TSCopyBase"
        Me.TSCopyBase.Size = New System.Drawing.Size(259, 26)
        Me.TSCopyBase.Text = "Créer une copie de la Base"
        '
        'Tps_SC
        '
        Me.Tps_SC.Enabled = True
        Me.Tps_SC.Interval = 1000
        '
        'TpNotif
        '
        Me.TpNotif.IsBalloon = True
        Me.TpNotif.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TpNotif.ToolTipTitle = "Notification Séquoia"
        '
        'PTab
        '
        Me.PTab.BackColor = System.Drawing.SystemColors.HighlightText
        Me.PTab.Dock = System.Windows.Forms.DockStyle.Top
        Me.PTab.Location = New System.Drawing.Point(0, 233)
        Me.PTab.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.PTab.Name = "PTab"
        Me.PTab.Size = New System.Drawing.Size(1799, 0)
        Me.PTab.TabIndex = 28
        Me.PTab.Zoom = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Polymorphes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.WindowFrame
        Me.Controls.Add(Me.Sp)
        Me.Controls.Add(Me.Pnl_CPmnu)
        Me.Controls.Add(Me.PTab)
        Me.Controls.Add(Me.Pnl_CreateMode)
        Me.Controls.Add(Me.Pnl_Menu)
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Name = "Polymorphes"
        Me.Size = New System.Drawing.Size(1799, 624)
        Me.Pnl_CreateMode.ResumeLayout(False)
        Me.Pnl_CreateMode.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Sp.Panel1.ResumeLayout(False)
        Me.Sp.Panel2.ResumeLayout(False)
        Me.Sp.Panel2.PerformLayout()
        CType(Me.Sp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Sp.ResumeLayout(False)
        CType(Me.Spc_Double, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Spc_Double.ResumeLayout(False)
        Me.CmnuCreate.ResumeLayout(False)
        Me.Pnl_CPmnu.ResumeLayout(False)
        CType(Me.PBox_Sequoia, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CmnuTxtSearch.ResumeLayout(False)
        Me.Pnl_Menu.ResumeLayout(False)
        Me.Pnl_Right.ResumeLayout(False)
        Me.Pnl_Right.PerformLayout()
        Me.FLP.ResumeLayout(False)
        Me.Cmnu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
