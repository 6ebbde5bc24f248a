<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Configurateur
    Inherits BaseForm

    'Form overrides dispose to clean up the component list.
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
        components = New System.ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(Configurateur))
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Label1 = New Label()
        TxtArticle = New TextBox()
        TxtDescription = New TextBox()
        ImgDg = New ImageList(components)
        Img = New ImageList(components)
        Sp = New SplitContainer()
        Dg = New DataGridView()
        Valeur = New DataGridViewTextBoxColumn()
        Description = New DataGridViewTextBoxColumn()
        Commentaire = New DataGridViewTextBoxColumn()
        TxtHelp = New RichTextBox()
        BtnOk = New Button()
        BtnCancel = New Button()
        BtnRL = New Button()
        Tp = New ToolTip(components)
        Label2 = New Label()
        Label3 = New Label()
        CType(Sp, ComponentModel.ISupportInitialize).BeginInit()
        Sp.Panel1.SuspendLayout()
        Sp.Panel2.SuspendLayout()
        Sp.SuspendLayout()
        CType(Dg, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Label1.AutoSize = True
        Label1.Font = New Font("Microsoft Sans Serif", 7.8F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label1.Location = New Point(20, 508)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(139, 17)
        Label1.TabIndex = 0
        Label1.Text = "Article Configuré :"
        ' 
        ' TxtArticle
        ' 
        TxtArticle.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        TxtArticle.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TxtArticle.Location = New Point(78, 529)
        TxtArticle.Margin = New Padding(4)
        TxtArticle.Name = "TxtArticle"
        TxtArticle.Size = New Size(132, 30)
        TxtArticle.TabIndex = 10
        ' 
        ' TxtDescription
        ' 
        TxtDescription.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TxtDescription.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TxtDescription.Location = New Point(308, 529)
        TxtDescription.Margin = New Padding(4)
        TxtDescription.Name = "TxtDescription"
        TxtDescription.Size = New Size(425, 30)
        TxtDescription.TabIndex = 11
        ' 
        ' ImgDg
        ' 
        ImgDg.ImageStream = CType(resources.GetObject("ImgDg.ImageStream"), ImageListStreamer)
        ImgDg.TransparentColor = Color.Transparent
        ImgDg.Images.SetKeyName(0, "Moins.gif")
        ImgDg.Images.SetKeyName(1, "Plus.gif")
        ImgDg.Images.SetKeyName(2, "EditCell.gif")
        ImgDg.Images.SetKeyName(3, "Cadenas.ico")
        ImgDg.Images.SetKeyName(4, "Lien Hypertexte.ico")
        ' 
        ' Img
        ' 
        Img.ImageStream = CType(resources.GetObject("Img.ImageStream"), ImageListStreamer)
        Img.TransparentColor = Color.Transparent
        Img.Images.SetKeyName(0, "Case à Cocher Vide.bmp")
        Img.Images.SetKeyName(1, "Case à Cocher Pleine.bmp")
        Img.Images.SetKeyName(2, "Warning.gif")
        ' 
        ' Sp
        ' 
        Sp.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Sp.Location = New Point(16, 15)
        Sp.Margin = New Padding(4)
        Sp.Name = "Sp"
        ' 
        ' Sp.Panel1
        ' 
        Sp.Panel1.Controls.Add(Dg)
        ' 
        ' Sp.Panel2
        ' 
        Sp.Panel2.Controls.Add(TxtHelp)
        Sp.Size = New Size(1066, 489)
        Sp.SplitterDistance = 801
        Sp.SplitterWidth = 5
        Sp.TabIndex = 8
        Sp.TabStop = False
        ' 
        ' Dg
        ' 
        Dg.AllowUserToAddRows = False
        Dg.AllowUserToDeleteRows = False
        Dg.AllowUserToResizeRows = False
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = SystemColors.Control
        DataGridViewCellStyle2.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DataGridViewCellStyle2.ForeColor = SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = DataGridViewTriState.True
        Dg.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Dg.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Dg.Columns.AddRange(New DataGridViewColumn() {Valeur, Description, Commentaire})
        Dg.Dock = DockStyle.Fill
        Dg.Location = New Point(0, 0)
        Dg.Margin = New Padding(4)
        Dg.Name = "Dg"
        Dg.RowHeadersWidth = 150
        Dg.Size = New Size(801, 489)
        Dg.TabIndex = 1
        ' 
        ' Valeur
        ' 
        Valeur.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Valeur.HeaderText = "Valeur"
        Valeur.Name = "Valeur"
        ' 
        ' Description
        ' 
        Description.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle3.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        Description.DefaultCellStyle = DataGridViewCellStyle3
        Description.HeaderText = "Description"
        Description.Name = "Description"
        Description.ReadOnly = True
        ' 
        ' Commentaire
        ' 
        Commentaire.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Commentaire.HeaderText = "Commentaire"
        Commentaire.Name = "Commentaire"
        ' 
        ' TxtHelp
        ' 
        TxtHelp.Dock = DockStyle.Fill
        TxtHelp.Location = New Point(0, 0)
        TxtHelp.Margin = New Padding(4)
        TxtHelp.Name = "TxtHelp"
        TxtHelp.Size = New Size(260, 489)
        TxtHelp.TabIndex = 0
        TxtHelp.TabStop = False
        TxtHelp.Text = ""
        ' 
        ' BtnOk
        ' 
        BtnOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnOk.DialogResult = DialogResult.OK
        BtnOk.Image = My.Resources.Resources.Ok
        BtnOk.ImageAlign = ContentAlignment.MiddleLeft
        BtnOk.Location = New Point(741, 526)
        BtnOk.Margin = New Padding(4)
        BtnOk.Name = "BtnOk"
        BtnOk.Size = New Size(177, 42)
        BtnOk.TabIndex = 12
        BtnOk.Text = "Valider (Ctrl+Entrée)"
        BtnOk.TextAlign = ContentAlignment.MiddleRight
        BtnOk.UseVisualStyleBackColor = True
        ' 
        ' BtnCancel
        ' 
        BtnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnCancel.DialogResult = DialogResult.Cancel
        BtnCancel.Image = My.Resources.Resources.Cancel
        BtnCancel.ImageAlign = ContentAlignment.MiddleLeft
        BtnCancel.Location = New Point(926, 526)
        BtnCancel.Margin = New Padding(4)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New Size(122, 42)
        BtnCancel.TabIndex = 13
        BtnCancel.Text = "Quitter"
        BtnCancel.TextAlign = ContentAlignment.MiddleRight
        BtnCancel.UseVisualStyleBackColor = True
        ' 
        ' BtnRL
        ' 
        BtnRL.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnRL.Image = CType(resources.GetObject("BtnRL.Image"), Image)
        BtnRL.Location = New Point(1056, 526)
        BtnRL.Margin = New Padding(4)
        BtnRL.Name = "BtnRL"
        BtnRL.Size = New Size(29, 42)
        BtnRL.TabIndex = 47
        Tp.SetToolTip(BtnRL, "Affiche/Masque la fenêtre d'aide")
        BtnRL.UseVisualStyleBackColor = True
        ' 
        ' Label2
        ' 
        Label2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Label2.AutoSize = True
        Label2.Location = New Point(20, 539)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(41, 17)
        Label2.TabIndex = 48
        Label2.Text = "Code"
        ' 
        ' Label3
        ' 
        Label3.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Label3.AutoSize = True
        Label3.Location = New Point(218, 539)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(83, 17)
        Label3.TabIndex = 49
        Label3.Text = "Désignation"
        ' 
        ' Configurateur
        ' 
        AutoScaleDimensions = New SizeF(8F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        ClientSize = New Size(1098, 579)
        Controls.Add(Label3)
        Controls.Add(Label2)
        Controls.Add(BtnRL)
        Controls.Add(BtnOk)
        Controls.Add(BtnCancel)
        Controls.Add(Sp)
        Controls.Add(TxtDescription)
        Controls.Add(TxtArticle)
        Controls.Add(Label1)
        IdSave = "Configurateur"
        KeyPreview = True
        Margin = New Padding(4)
        MinimizeBox = False
        MinimumSize = New Size(1061, 481)
        Name = "Configurateur"
        StartPosition = FormStartPosition.Manual
        Text = "Veuillez répondre aux questions suivantes : "
        Sp.Panel1.ResumeLayout(False)
        Sp.Panel2.ResumeLayout(False)
        CType(Sp, ComponentModel.ISupportInitialize).EndInit()
        Sp.ResumeLayout(False)
        CType(Dg, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtDescription As System.Windows.Forms.TextBox
    Friend WithEvents ImgDg As System.Windows.Forms.ImageList
    Friend WithEvents Img As System.Windows.Forms.ImageList
    Friend WithEvents Sp As System.Windows.Forms.SplitContainer
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents TxtHelp As System.Windows.Forms.RichTextBox
    Friend WithEvents BtnRL As System.Windows.Forms.Button
    Friend WithEvents Tp As System.Windows.Forms.ToolTip
    Public WithEvents TxtArticle As System.Windows.Forms.TextBox
    Public WithEvents Dg As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Valeur As DataGridViewTextBoxColumn
    Friend WithEvents Description As DataGridViewTextBoxColumn
    Friend WithEvents Commentaire As DataGridViewTextBoxColumn
End Class
