<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolymorpheParam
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolymorpheParam))
        Me.Txt_Field_Search = New System.Windows.Forms.TextBox()
        Me.Txt_PolSec = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Txt_Ged = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BtnLT = New System.Windows.Forms.Button()
        Me.BtnLB = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BtnBL = New System.Windows.Forms.Button()
        Me.BtnBR = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BtnRemoveLT = New System.Windows.Forms.Button()
        Me.BtnCopyLT = New System.Windows.Forms.Button()
        Me.BtnPasteLT = New System.Windows.Forms.Button()
        Me.BtnPasteLB = New System.Windows.Forms.Button()
        Me.BtnCopyLB = New System.Windows.Forms.Button()
        Me.BtnRemoveLB = New System.Windows.Forms.Button()
        Me.BtnPasteBL = New System.Windows.Forms.Button()
        Me.BtnCopyBL = New System.Windows.Forms.Button()
        Me.BtnRemoveBL = New System.Windows.Forms.Button()
        Me.BtnPasteBR = New System.Windows.Forms.Button()
        Me.BtnCopyBR = New System.Windows.Forms.Button()
        Me.BtnRemoveBR = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Txt_GEDPath = New System.Windows.Forms.TextBox()
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CbPk = New System.Windows.Forms.ComboBox()
        Me.TxtHiddenPolLT = New System.Windows.Forms.TextBox()
        Me.LblHiddenLB = New System.Windows.Forms.Label()
        Me.LblHiddenLT = New System.Windows.Forms.Label()
        Me.TxtHiddenPolLB = New System.Windows.Forms.TextBox()
        Me.LblHiddenBL = New System.Windows.Forms.Label()
        Me.TxtHiddenPolBL = New System.Windows.Forms.TextBox()
        Me.LblHiddenBR = New System.Windows.Forms.Label()
        Me.TxtHiddenPolBR = New System.Windows.Forms.TextBox()
        Me.Txt_PhotoPath = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Txt_Field_Search
        '
        Me.Txt_Field_Search.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Field_Search.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Field_Search.Location = New System.Drawing.Point(318, 5)
        Me.Txt_Field_Search.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Txt_Field_Search.Name = "Txt_Field_Search"
        Me.Txt_Field_Search.Size = New System.Drawing.Size(722, 26)
        Me.Txt_Field_Search.TabIndex = 1
        '
        'Txt_PolSec
        '
        Me.Txt_PolSec.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_PolSec.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_PolSec.Location = New System.Drawing.Point(318, 68)
        Me.Txt_PolSec.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Txt_PolSec.Name = "Txt_PolSec"
        Me.Txt_PolSec.Size = New System.Drawing.Size(722, 26)
        Me.Txt_PolSec.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(10, 157)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(301, 23)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Répertoires GED"
        '
        'Txt_Ged
        '
        Me.Txt_Ged.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Ged.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Ged.Location = New System.Drawing.Point(318, 157)
        Me.Txt_Ged.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Txt_Ged.Multiline = True
        Me.Txt_Ged.Name = "Txt_Ged"
        Me.Txt_Ged.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.Txt_Ged.Size = New System.Drawing.Size(722, 146)
        Me.Txt_Ged.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(24, 179)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(289, 123)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Vous pouvez indiquer cque répertoire à créer : " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Exemple : " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Image" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Document" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Document\envoi" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Document\reçu" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ou " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "COPY:Nom du répertoir" &
    "e à copier " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "COPY:SELECT...." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'BtnLT
        '
        Me.BtnLT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLT.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnLT.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnLT.Location = New System.Drawing.Point(26, 377)
        Me.BtnLT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BtnLT.Name = "BtnLT"
        Me.BtnLT.Size = New System.Drawing.Size(375, 44)
        Me.BtnLT.TabIndex = 6
        Me.BtnLT.Text = "En haut à droite du Polymorphe"
        Me.BtnLT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnLT.UseVisualStyleBackColor = True
        '
        'BtnLB
        '
        Me.BtnLB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLB.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnLB.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnLB.Location = New System.Drawing.Point(26, 424)
        Me.BtnLB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BtnLB.Name = "BtnLB"
        Me.BtnLB.Size = New System.Drawing.Size(375, 44)
        Me.BtnLB.TabIndex = 11
        Me.BtnLB.Text = "En bas à droite du Polymorphe"
        Me.BtnLB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnLB.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Location = New System.Drawing.Point(14, 316)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(301, 23)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "Polymophes liées"
        '
        'BtnBL
        '
        Me.BtnBL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBL.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnBL.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnBL.Location = New System.Drawing.Point(26, 474)
        Me.BtnBL.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BtnBL.Name = "BtnBL"
        Me.BtnBL.Size = New System.Drawing.Size(375, 44)
        Me.BtnBL.TabIndex = 16
        Me.BtnBL.Text = "A Gauche au-dessous du Polymorphe"
        Me.BtnBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnBL.UseVisualStyleBackColor = True
        '
        'BtnBR
        '
        Me.BtnBR.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBR.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnBR.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnBR.Location = New System.Drawing.Point(26, 524)
        Me.BtnBR.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BtnBR.Name = "BtnBR"
        Me.BtnBR.Size = New System.Drawing.Size(375, 44)
        Me.BtnBR.TabIndex = 21
        Me.BtnBR.Text = "A Droite au-dessous du Polymorphe"
        Me.BtnBR.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnBR.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Btn_Cancel.FlatAppearance.BorderSize = 3
        Me.Btn_Cancel.Image = My.Resources.Resources.Cancel
        Me.Btn_Cancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Btn_Cancel.Location = New System.Drawing.Point(926, 571)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(116, 39)
        Me.Btn_Cancel.TabIndex = 30
        Me.Btn_Cancel.Text = "Quitter"
        Me.Btn_Cancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Btn_Cancel.UseVisualStyleBackColor = False
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Btn_OK.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Btn_OK.FlatAppearance.BorderSize = 3
        Me.Btn_OK.Image = My.Resources.Resources.Ok
        Me.Btn_OK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Btn_OK.Location = New System.Drawing.Point(787, 571)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(125, 39)
        Me.Btn_OK.TabIndex = 29
        Me.Btn_OK.Text = "Ok"
        Me.Btn_OK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Btn_OK.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(10, 68)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(301, 23)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Infos sur polymorphe secondaire"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Image = CType(resources.GetObject("Label4.Image"), System.Drawing.Image)
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Location = New System.Drawing.Point(10, 8)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(301, 23)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "Liste des champs pour la recherche"
        '
        'BtnRemoveLT
        '
        Me.BtnRemoveLT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRemoveLT.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRemoveLT.BackgroundImage = My.Resources.Resources.Cancel
        Me.BtnRemoveLT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnRemoveLT.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnRemoveLT.FlatAppearance.BorderSize = 3
        Me.BtnRemoveLT.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRemoveLT.ImageIndex = 0
        Me.BtnRemoveLT.Location = New System.Drawing.Point(936, 382)
        Me.BtnRemoveLT.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnRemoveLT.Name = "BtnRemoveLT"
        Me.BtnRemoveLT.Size = New System.Drawing.Size(32, 34)
        Me.BtnRemoveLT.TabIndex = 8
        Me.BtnRemoveLT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnRemoveLT.UseVisualStyleBackColor = False
        '
        'BtnCopyLT
        '
        Me.BtnCopyLT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCopyLT.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCopyLT.BackgroundImage = CType(resources.GetObject("BtnCopyLT.BackgroundImage"), System.Drawing.Image)
        Me.BtnCopyLT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnCopyLT.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnCopyLT.FlatAppearance.BorderSize = 3
        Me.BtnCopyLT.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCopyLT.ImageIndex = 1
        Me.BtnCopyLT.Location = New System.Drawing.Point(975, 382)
        Me.BtnCopyLT.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnCopyLT.Name = "BtnCopyLT"
        Me.BtnCopyLT.Size = New System.Drawing.Size(32, 34)
        Me.BtnCopyLT.TabIndex = 9
        Me.BtnCopyLT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnCopyLT.UseVisualStyleBackColor = False
        '
        'BtnPasteLT
        '
        Me.BtnPasteLT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPasteLT.BackColor = System.Drawing.SystemColors.Control
        Me.BtnPasteLT.BackgroundImage = CType(resources.GetObject("BtnPasteLT.BackgroundImage"), System.Drawing.Image)
        Me.BtnPasteLT.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnPasteLT.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnPasteLT.FlatAppearance.BorderSize = 3
        Me.BtnPasteLT.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPasteLT.ImageIndex = 2
        Me.BtnPasteLT.Location = New System.Drawing.Point(1011, 382)
        Me.BtnPasteLT.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnPasteLT.Name = "BtnPasteLT"
        Me.BtnPasteLT.Size = New System.Drawing.Size(32, 34)
        Me.BtnPasteLT.TabIndex = 10
        Me.BtnPasteLT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnPasteLT.UseVisualStyleBackColor = False
        '
        'BtnPasteLB
        '
        Me.BtnPasteLB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPasteLB.BackColor = System.Drawing.SystemColors.Control
        Me.BtnPasteLB.BackgroundImage = CType(resources.GetObject("BtnPasteLB.BackgroundImage"), System.Drawing.Image)
        Me.BtnPasteLB.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnPasteLB.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnPasteLB.FlatAppearance.BorderSize = 3
        Me.BtnPasteLB.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPasteLB.ImageIndex = 2
        Me.BtnPasteLB.Location = New System.Drawing.Point(1011, 430)
        Me.BtnPasteLB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnPasteLB.Name = "BtnPasteLB"
        Me.BtnPasteLB.Size = New System.Drawing.Size(32, 34)
        Me.BtnPasteLB.TabIndex = 15
        Me.BtnPasteLB.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnPasteLB.UseVisualStyleBackColor = False
        '
        'BtnCopyLB
        '
        Me.BtnCopyLB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCopyLB.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCopyLB.BackgroundImage = CType(resources.GetObject("BtnCopyLB.BackgroundImage"), System.Drawing.Image)
        Me.BtnCopyLB.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnCopyLB.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnCopyLB.FlatAppearance.BorderSize = 3
        Me.BtnCopyLB.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCopyLB.ImageIndex = 1
        Me.BtnCopyLB.Location = New System.Drawing.Point(975, 430)
        Me.BtnCopyLB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnCopyLB.Name = "BtnCopyLB"
        Me.BtnCopyLB.Size = New System.Drawing.Size(32, 34)
        Me.BtnCopyLB.TabIndex = 14
        Me.BtnCopyLB.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnCopyLB.UseVisualStyleBackColor = False
        '
        'BtnRemoveLB
        '
        Me.BtnRemoveLB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRemoveLB.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRemoveLB.BackgroundImage = CType(resources.GetObject("BtnRemoveLB.BackgroundImage"), System.Drawing.Image)
        Me.BtnRemoveLB.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnRemoveLB.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnRemoveLB.FlatAppearance.BorderSize = 3
        Me.BtnRemoveLB.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRemoveLB.ImageIndex = 0
        Me.BtnRemoveLB.Location = New System.Drawing.Point(936, 430)
        Me.BtnRemoveLB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnRemoveLB.Name = "BtnRemoveLB"
        Me.BtnRemoveLB.Size = New System.Drawing.Size(32, 34)
        Me.BtnRemoveLB.TabIndex = 13
        Me.BtnRemoveLB.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnRemoveLB.UseVisualStyleBackColor = False
        '
        'BtnPasteBL
        '
        Me.BtnPasteBL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPasteBL.BackColor = System.Drawing.SystemColors.Control
        Me.BtnPasteBL.BackgroundImage = CType(resources.GetObject("BtnPasteBL.BackgroundImage"), System.Drawing.Image)
        Me.BtnPasteBL.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnPasteBL.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnPasteBL.FlatAppearance.BorderSize = 3
        Me.BtnPasteBL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPasteBL.ImageIndex = 2
        Me.BtnPasteBL.Location = New System.Drawing.Point(1011, 479)
        Me.BtnPasteBL.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnPasteBL.Name = "BtnPasteBL"
        Me.BtnPasteBL.Size = New System.Drawing.Size(32, 34)
        Me.BtnPasteBL.TabIndex = 20
        Me.BtnPasteBL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnPasteBL.UseVisualStyleBackColor = False
        '
        'BtnCopyBL
        '
        Me.BtnCopyBL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCopyBL.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCopyBL.BackgroundImage = CType(resources.GetObject("BtnCopyBL.BackgroundImage"), System.Drawing.Image)
        Me.BtnCopyBL.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnCopyBL.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnCopyBL.FlatAppearance.BorderSize = 3
        Me.BtnCopyBL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCopyBL.ImageIndex = 1
        Me.BtnCopyBL.Location = New System.Drawing.Point(975, 479)
        Me.BtnCopyBL.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnCopyBL.Name = "BtnCopyBL"
        Me.BtnCopyBL.Size = New System.Drawing.Size(32, 34)
        Me.BtnCopyBL.TabIndex = 19
        Me.BtnCopyBL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnCopyBL.UseVisualStyleBackColor = False
        '
        'BtnRemoveBL
        '
        Me.BtnRemoveBL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRemoveBL.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRemoveBL.BackgroundImage = CType(resources.GetObject("BtnRemoveBL.BackgroundImage"), System.Drawing.Image)
        Me.BtnRemoveBL.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnRemoveBL.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnRemoveBL.FlatAppearance.BorderSize = 3
        Me.BtnRemoveBL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRemoveBL.ImageIndex = 0
        Me.BtnRemoveBL.Location = New System.Drawing.Point(936, 479)
        Me.BtnRemoveBL.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnRemoveBL.Name = "BtnRemoveBL"
        Me.BtnRemoveBL.Size = New System.Drawing.Size(32, 34)
        Me.BtnRemoveBL.TabIndex = 18
        Me.BtnRemoveBL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnRemoveBL.UseVisualStyleBackColor = False
        '
        'BtnPasteBR
        '
        Me.BtnPasteBR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPasteBR.BackColor = System.Drawing.SystemColors.Control
        Me.BtnPasteBR.BackgroundImage = CType(resources.GetObject("BtnPasteBR.BackgroundImage"), System.Drawing.Image)
        Me.BtnPasteBR.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnPasteBR.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnPasteBR.FlatAppearance.BorderSize = 3
        Me.BtnPasteBR.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPasteBR.ImageIndex = 2
        Me.BtnPasteBR.Location = New System.Drawing.Point(1011, 529)
        Me.BtnPasteBR.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnPasteBR.Name = "BtnPasteBR"
        Me.BtnPasteBR.Size = New System.Drawing.Size(32, 34)
        Me.BtnPasteBR.TabIndex = 25
        Me.BtnPasteBR.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnPasteBR.UseVisualStyleBackColor = False
        '
        'BtnCopyBR
        '
        Me.BtnCopyBR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCopyBR.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCopyBR.BackgroundImage = CType(resources.GetObject("BtnCopyBR.BackgroundImage"), System.Drawing.Image)
        Me.BtnCopyBR.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnCopyBR.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnCopyBR.FlatAppearance.BorderSize = 3
        Me.BtnCopyBR.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCopyBR.ImageIndex = 1
        Me.BtnCopyBR.Location = New System.Drawing.Point(975, 529)
        Me.BtnCopyBR.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnCopyBR.Name = "BtnCopyBR"
        Me.BtnCopyBR.Size = New System.Drawing.Size(32, 34)
        Me.BtnCopyBR.TabIndex = 24
        Me.BtnCopyBR.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnCopyBR.UseVisualStyleBackColor = False
        '
        'BtnRemoveBR
        '
        Me.BtnRemoveBR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRemoveBR.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRemoveBR.BackgroundImage = CType(resources.GetObject("BtnRemoveBR.BackgroundImage"), System.Drawing.Image)
        Me.BtnRemoveBR.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnRemoveBR.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnRemoveBR.FlatAppearance.BorderSize = 3
        Me.BtnRemoveBR.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRemoveBR.ImageIndex = 0
        Me.BtnRemoveBR.Location = New System.Drawing.Point(936, 529)
        Me.BtnRemoveBR.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnRemoveBR.Name = "BtnRemoveBR"
        Me.BtnRemoveBR.Size = New System.Drawing.Size(32, 34)
        Me.BtnRemoveBR.TabIndex = 23
        Me.BtnRemoveBR.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BtnRemoveBR.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label6.Location = New System.Drawing.Point(316, 35)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(725, 37)
        Me.Label6.TabIndex = 52
        Me.Label6.Text = "Les champs de recherches sont utilisés lors d'une recherche rapide sans passer pa" &
    "r la colonne de filtre. Il faut séparer chaque champ par ; Les champs a indiquer" &
    " sont les noms physique des champs."
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Image = CType(resources.GetObject("Label7.Image"), System.Drawing.Image)
        Me.Label7.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label7.Location = New System.Drawing.Point(10, 100)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(301, 23)
        Me.Label7.TabIndex = 53
        Me.Label7.Text = "Répertoire Racine GED"
        '
        'Txt_GEDPath
        '
        Me.Txt_GEDPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_GEDPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_GEDPath.Location = New System.Drawing.Point(318, 96)
        Me.Txt_GEDPath.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Txt_GEDPath.Name = "Txt_GEDPath"
        Me.Txt_GEDPath.Size = New System.Drawing.Size(722, 26)
        Me.Txt_GEDPath.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label8.Location = New System.Drawing.Point(10, 316)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(301, 30)
        Me.Label8.TabIndex = 55
        Me.Label8.Text = "Colonne de clé primaire"
        Me.Label8.Visible = False
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label9.Location = New System.Drawing.Point(24, 343)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(1012, 29)
        Me.Label9.TabIndex = 56
        Me.Label9.Text = resources.GetString("Label9.Text")
        Me.Label9.Visible = False
        '
        'CbPk
        '
        Me.CbPk.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbPk.FormattingEnabled = True
        Me.CbPk.Location = New System.Drawing.Point(318, 316)
        Me.CbPk.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CbPk.Name = "CbPk"
        Me.CbPk.Size = New System.Drawing.Size(725, 23)
        Me.CbPk.TabIndex = 5
        Me.CbPk.Visible = False
        '
        'TxtHiddenPolLT
        '
        Me.TxtHiddenPolLT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtHiddenPolLT.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtHiddenPolLT.Location = New System.Drawing.Point(545, 382)
        Me.TxtHiddenPolLT.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TxtHiddenPolLT.Name = "TxtHiddenPolLT"
        Me.TxtHiddenPolLT.Size = New System.Drawing.Size(386, 26)
        Me.TxtHiddenPolLT.TabIndex = 7
        '
        'LblHiddenLB
        '
        Me.LblHiddenLB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblHiddenLB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHiddenLB.Image = CType(resources.GetObject("LblHiddenLB.Image"), System.Drawing.Image)
        Me.LblHiddenLB.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblHiddenLB.Location = New System.Drawing.Point(409, 434)
        Me.LblHiddenLB.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblHiddenLB.Name = "LblHiddenLB"
        Me.LblHiddenLB.Size = New System.Drawing.Size(130, 23)
        Me.LblHiddenLB.TabIndex = 60
        Me.LblHiddenLB.Text = "Masqué si"
        '
        'LblHiddenLT
        '
        Me.LblHiddenLT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblHiddenLT.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHiddenLT.Image = CType(resources.GetObject("LblHiddenLT.Image"), System.Drawing.Image)
        Me.LblHiddenLT.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblHiddenLT.Location = New System.Drawing.Point(409, 386)
        Me.LblHiddenLT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblHiddenLT.Name = "LblHiddenLT"
        Me.LblHiddenLT.Size = New System.Drawing.Size(130, 23)
        Me.LblHiddenLT.TabIndex = 62
        Me.LblHiddenLT.Text = "Masqué si"
        '
        'TxtHiddenPolLB
        '
        Me.TxtHiddenPolLB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtHiddenPolLB.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtHiddenPolLB.Location = New System.Drawing.Point(545, 431)
        Me.TxtHiddenPolLB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TxtHiddenPolLB.Name = "TxtHiddenPolLB"
        Me.TxtHiddenPolLB.Size = New System.Drawing.Size(386, 26)
        Me.TxtHiddenPolLB.TabIndex = 12
        '
        'LblHiddenBL
        '
        Me.LblHiddenBL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblHiddenBL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHiddenBL.Image = CType(resources.GetObject("LblHiddenBL.Image"), System.Drawing.Image)
        Me.LblHiddenBL.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblHiddenBL.Location = New System.Drawing.Point(409, 484)
        Me.LblHiddenBL.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblHiddenBL.Name = "LblHiddenBL"
        Me.LblHiddenBL.Size = New System.Drawing.Size(130, 23)
        Me.LblHiddenBL.TabIndex = 64
        Me.LblHiddenBL.Text = "Masqué si"
        '
        'TxtHiddenPolBL
        '
        Me.TxtHiddenPolBL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtHiddenPolBL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtHiddenPolBL.Location = New System.Drawing.Point(545, 481)
        Me.TxtHiddenPolBL.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TxtHiddenPolBL.Name = "TxtHiddenPolBL"
        Me.TxtHiddenPolBL.Size = New System.Drawing.Size(386, 26)
        Me.TxtHiddenPolBL.TabIndex = 17
        '
        'LblHiddenBR
        '
        Me.LblHiddenBR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblHiddenBR.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHiddenBR.Image = CType(resources.GetObject("LblHiddenBR.Image"), System.Drawing.Image)
        Me.LblHiddenBR.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblHiddenBR.Location = New System.Drawing.Point(409, 533)
        Me.LblHiddenBR.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblHiddenBR.Name = "LblHiddenBR"
        Me.LblHiddenBR.Size = New System.Drawing.Size(130, 23)
        Me.LblHiddenBR.TabIndex = 66
        Me.LblHiddenBR.Text = "Masqué si"
        '
        'TxtHiddenPolBR
        '
        Me.TxtHiddenPolBR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtHiddenPolBR.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtHiddenPolBR.Location = New System.Drawing.Point(545, 531)
        Me.TxtHiddenPolBR.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TxtHiddenPolBR.Name = "TxtHiddenPolBR"
        Me.TxtHiddenPolBR.Size = New System.Drawing.Size(386, 26)
        Me.TxtHiddenPolBR.TabIndex = 22
        '
        'Txt_PhotoPath
        '
        Me.Txt_PhotoPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_PhotoPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_PhotoPath.Location = New System.Drawing.Point(318, 127)
        Me.Txt_PhotoPath.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Txt_PhotoPath.Name = "Txt_PhotoPath"
        Me.Txt_PhotoPath.Size = New System.Drawing.Size(722, 26)
        Me.Txt_PhotoPath.TabIndex = 4
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Image = CType(resources.GetObject("Label10.Image"), System.Drawing.Image)
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label10.Location = New System.Drawing.Point(10, 130)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(301, 23)
        Me.Label10.TabIndex = 68
        Me.Label10.Text = "Répertoire Racine Photos"
        '
        'PolymorpheParam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1049, 618)
        Me.Controls.Add(Me.Txt_PhotoPath)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.LblHiddenBR)
        Me.Controls.Add(Me.TxtHiddenPolBR)
        Me.Controls.Add(Me.LblHiddenBL)
        Me.Controls.Add(Me.TxtHiddenPolBL)
        Me.Controls.Add(Me.LblHiddenLT)
        Me.Controls.Add(Me.TxtHiddenPolLB)
        Me.Controls.Add(Me.LblHiddenLB)
        Me.Controls.Add(Me.TxtHiddenPolLT)
        Me.Controls.Add(Me.CbPk)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Txt_GEDPath)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.BtnPasteBR)
        Me.Controls.Add(Me.BtnCopyBR)
        Me.Controls.Add(Me.BtnRemoveBR)
        Me.Controls.Add(Me.BtnPasteBL)
        Me.Controls.Add(Me.BtnCopyBL)
        Me.Controls.Add(Me.BtnRemoveBL)
        Me.Controls.Add(Me.BtnPasteLB)
        Me.Controls.Add(Me.BtnCopyLB)
        Me.Controls.Add(Me.BtnRemoveLB)
        Me.Controls.Add(Me.BtnPasteLT)
        Me.Controls.Add(Me.BtnCopyLT)
        Me.Controls.Add(Me.BtnRemoveLT)
        Me.Controls.Add(Me.BtnBR)
        Me.Controls.Add(Me.BtnBL)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.BtnLB)
        Me.Controls.Add(Me.BtnLT)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Txt_Ged)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Txt_PolSec)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Txt_Field_Search)
        Me.Controls.Add(Me.Label4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.IdSave = "PolymorpheParam"
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MinimumSize = New System.Drawing.Size(1065, 657)
        Me.Name = "PolymorpheParam"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "PolymorpheParam"
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub

    Friend WithEvents Label4 As Label
    Friend WithEvents Txt_Field_Search As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Txt_PolSec As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Txt_Ged As TextBox
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents Btn_OK As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents BtnLT As Button
    Friend WithEvents BtnLB As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents BtnBL As Button
    Friend WithEvents BtnBR As Button
    Friend WithEvents BtnRemoveLT As Button
    Friend WithEvents BtnCopyLT As Button
    Friend WithEvents BtnPasteLT As Button
    Friend WithEvents BtnPasteLB As Button
    Friend WithEvents BtnCopyLB As Button
    Friend WithEvents BtnRemoveLB As Button
    Friend WithEvents BtnPasteBL As Button
    Friend WithEvents BtnCopyBL As Button
    Friend WithEvents BtnRemoveBL As Button
    Friend WithEvents BtnPasteBR As Button
    Friend WithEvents BtnCopyBR As Button
    Friend WithEvents BtnRemoveBR As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Txt_GEDPath As TextBox
    Friend WithEvents Tp As ToolTip
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents CbPk As ComboBox
    Friend WithEvents TxtHiddenPolLT As TextBox
    Friend WithEvents LblHiddenLB As Label
    Friend WithEvents LblHiddenLT As Label
    Friend WithEvents TxtHiddenPolLB As TextBox
    Friend WithEvents LblHiddenBL As Label
    Friend WithEvents TxtHiddenPolBL As TextBox
    Friend WithEvents LblHiddenBR As Label
    Friend WithEvents TxtHiddenPolBR As TextBox
    Friend WithEvents Txt_PhotoPath As TextBox
    Friend WithEvents Label10 As Label
End Class
