<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyQueryProperty
    Inherits Global.Sequoia_PX_NET.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l’aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l’aide de l’éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(PolyQueryProperty))
        Pqy = New PolyQuery(Nothing, Nothing)
        Cb = New ComboBox()
        Label1 = New Label()
        Label2 = New Label()
        Label3 = New Label()
        BtnAnnuler = New Button()
        BtnAppliquer = New Button()
        Label4 = New Label()
        ChLimit = New CheckBox()
        BtnEdit = New Button()
        BtnTest = New Button()
        Tp = New ToolTip(components)
        ChMultiple = New CheckBox()
        NUDHeight = New NumericUpDown()
        ChIndependantWindow = New CheckBox()
        TxtSearchField = New TextBox()
        ChSelectCell = New CheckBox()
        ChRefresh = New CheckBox()
        TxtRowHeight = New TextBox()
        BtnInitHidden = New Button()
        Label7 = New Label()
        P2 = New PolyGrid()
        P1 = New PolyGrid()
        Label5 = New Label()
        Label6 = New Label()
        CType(NUDHeight, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Pqy
        ' 
        Pqy.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Pqy.BackColor = Color.White
        Pqy.Location = New Point(14, 82)
        Pqy.Margin = New Padding(5)
        Pqy.IsReadOnly = False
        Pqy.IsXmlData = False
        Pqy.LineHeight = 16.77083F
        Pqy.Name = "Pqy"
        Pqy.Size = New Size(1196, 157)
        Pqy.TabIndex = 0
        Pqy.Zoom = 1.0F
        ' 
        ' Cb
        ' 
        Cb.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Cb.FormattingEnabled = True
        Cb.Location = New Point(120, 493)
        Cb.Margin = New Padding(2, 4, 2, 4)
        Cb.Name = "Cb"
        Cb.Size = New Size(208, 28)
        Cb.TabIndex = 2
        Tp.SetToolTip(Cb, "Si Vide, la première colonne de votre liste déroulante sera la colonne résultat.")
        ' 
        ' Label1
        ' 
        Label1.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Label1.AutoSize = True
        Label1.Location = New Point(11, 496)
        Label1.Margin = New Padding(2, 0, 2, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(105, 20)
        Label1.TabIndex = 1
        Label1.Text = "Colonne résultat. "
        ' 
        ' Label2
        ' 
        Label2.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Label2.Location = New Point(11, 244)
        Label2.Margin = New Padding(2, 0, 2, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(333, 51)
        Label2.TabIndex = 3
        Label2.Text = "Liste des champs que vous ne souhaitez pas visualiser" & vbCrLf & "dans votre liste déroulante (Guid par exemple)"
        ' 
        ' Label3
        ' 
        Label3.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Label3.Location = New Point(362, 244)
        Label3.Margin = New Padding(2, 0, 2, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(333, 51)
        Label3.TabIndex = 5
        Label3.Text = "Liste de mappage entre votre liste déroulante " & vbCrLf & "et le polymorphe sous-jacent."
        ' 
        ' BtnAnnuler
        ' 
        BtnAnnuler.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnAnnuler.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtnAnnuler.Image = My.Resources.Resources.Cancel
        BtnAnnuler.ImageAlign = ContentAlignment.MiddleLeft
        BtnAnnuler.Location = New Point(1108, 640)
        BtnAnnuler.Margin = New Padding(2, 4, 2, 4)
        BtnAnnuler.Name = "BtnAnnuler"
        BtnAnnuler.Size = New Size(103, 43)
        BtnAnnuler.TabIndex = 31
        BtnAnnuler.Text = "Annuler"
        BtnAnnuler.TextAlign = ContentAlignment.MiddleRight
        BtnAnnuler.UseVisualStyleBackColor = True
        ' 
        ' BtnAppliquer
        ' 
        BtnAppliquer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BtnAppliquer.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtnAppliquer.Image = My.Resources.Resources.Ok
        BtnAppliquer.ImageAlign = ContentAlignment.MiddleLeft
        BtnAppliquer.Location = New Point(1004, 640)
        BtnAppliquer.Margin = New Padding(2, 4, 2, 4)
        BtnAppliquer.Name = "BtnAppliquer"
        BtnAppliquer.Size = New Size(101, 43)
        BtnAppliquer.TabIndex = 30
        BtnAppliquer.Text = "Valider"
        BtnAppliquer.TextAlign = ContentAlignment.MiddleRight
        BtnAppliquer.UseVisualStyleBackColor = True
        ' 
        ' Label4
        ' 
        Label4.Location = New Point(11, 16)
        Label4.Margin = New Padding(2, 0, 2, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(650, 61)
        Label4.TabIndex = 10
        Label4.Text = "Chaine de la requête de votre liste déroulante. Tout colonne dont le nom commence par __ ne sera pas visible." & vbCrLf & "Vous pouvez faire une liste simple en tapant LIST:A|B|C"
        ' 
        ' ChLimit
        ' 
        ChLimit.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        ChLimit.AutoSize = True
        ChLimit.Location = New Point(361, 490)
        ChLimit.Margin = New Padding(2, 4, 2, 4)
        ChLimit.Name = "ChLimit"
        ChLimit.Size = New Size(224, 24)
        ChLimit.TabIndex = 11
        ChLimit.Text = "Limiter la saisie à la liste déroulante"
        Tp.SetToolTip(ChLimit, "L'utilisateur ne pourra pas saisir autre chose que ce que vous avez dans" & vbCrLf & "la liste déroulante.")
        ChLimit.UseVisualStyleBackColor = True
        ' 
        ' BtnEdit
        ' 
        BtnEdit.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BtnEdit.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtnEdit.Image = My.Resources.Resources.EditCell
        BtnEdit.Location = New Point(1095, 4)
        BtnEdit.Margin = New Padding(2, 4, 2, 4)
        BtnEdit.Name = "BtnEdit"
        BtnEdit.Size = New Size(59, 55)
        BtnEdit.TabIndex = 13
        BtnEdit.TextAlign = ContentAlignment.MiddleRight
        Tp.SetToolTip(BtnEdit, "Accéder à l'éditeur de requête")
        BtnEdit.UseVisualStyleBackColor = True
        ' 
        ' BtnTest
        ' 
        BtnTest.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BtnTest.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        BtnTest.Image = My.Resources.Resources.Execute
        BtnTest.Location = New Point(1158, 4)
        BtnTest.Margin = New Padding(2, 4, 2, 4)
        BtnTest.Name = "BtnTest"
        BtnTest.Size = New Size(57, 55)
        BtnTest.TabIndex = 14
        BtnTest.TextAlign = ContentAlignment.MiddleRight
        Tp.SetToolTip(BtnTest, "Testez votre requête (F5)")
        BtnTest.UseVisualStyleBackColor = True
        ' 
        ' ChMultiple
        ' 
        ChMultiple.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        ChMultiple.AutoSize = True
        ChMultiple.Location = New Point(361, 510)
        ChMultiple.Margin = New Padding(2, 4, 2, 4)
        ChMultiple.Name = "ChMultiple"
        ChMultiple.Size = New Size(110, 24)
        ChMultiple.TabIndex = 15
        ChMultiple.Text = "Choix Multiple."
        Tp.SetToolTip(ChMultiple, "Si mappage, une ligne sera créée dans votre polymorphe pour chaque choix, " & vbCrLf & "sinon l'ensemble des choix sera affecté à la cellule séparée par |" & vbCrLf)
        ChMultiple.UseVisualStyleBackColor = True
        ' 
        ' NUDHeight
        ' 
        NUDHeight.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        NUDHeight.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        NUDHeight.Location = New Point(457, 596)
        NUDHeight.Margin = New Padding(2, 3, 2, 3)
        NUDHeight.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        NUDHeight.Name = "NUDHeight"
        NUDHeight.Size = New Size(54, 25)
        NUDHeight.TabIndex = 25
        Tp.SetToolTip(NUDHeight, "0 = Largeur de la cellule")
        ' 
        ' ChIndependantWindow
        ' 
        ChIndependantWindow.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        ChIndependantWindow.AutoSize = True
        ChIndependantWindow.Location = New Point(361, 530)
        ChIndependantWindow.Margin = New Padding(2, 4, 2, 4)
        ChIndependantWindow.Name = "ChIndependantWindow"
        ChIndependantWindow.Size = New Size(205, 24)
        ChIndependantWindow.TabIndex = 23
        ChIndependantWindow.Text = "Fenêtre indépendante avec filtre"
        Tp.SetToolTip(ChIndependantWindow, "Cette option vous permet d'ouvrir la liste déroulante dans une fenêtre indépendante avec la" & vbCrLf & "possibilité de rechercher avec la barre de filtre." & vbCrLf)
        ChIndependantWindow.UseVisualStyleBackColor = True
        ' 
        ' TxtSearchField
        ' 
        TxtSearchField.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        TxtSearchField.Location = New Point(120, 540)
        TxtSearchField.Multiline = True
        TxtSearchField.Name = "TxtSearchField"
        TxtSearchField.Size = New Size(208, 56)
        TxtSearchField.TabIndex = 3
        Tp.SetToolTip(TxtSearchField, resources.GetString("TxtSearchField.ToolTip"))
        ' 
        ' ChSelectCell
        ' 
        ChSelectCell.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        ChSelectCell.AutoSize = True
        ChSelectCell.Location = New Point(361, 550)
        ChSelectCell.Margin = New Padding(2, 4, 2, 4)
        ChSelectCell.Name = "ChSelectCell"
        ChSelectCell.Size = New Size(282, 24)
        ChSelectCell.TabIndex = 32
        ChSelectCell.Text = "Sélection de cellule pour effectuer des calculs"
        Tp.SetToolTip(ChSelectCell, "Cette option vous permet d'ouvrir la liste déroulante dans une fenêtre indépendante avec la" & vbCrLf & "possibilité de rechercher avec la barre de filtre." & vbCrLf)
        ChSelectCell.UseVisualStyleBackColor = True
        ' 
        ' ChRefresh
        ' 
        ChRefresh.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        ChRefresh.AutoSize = True
        ChRefresh.Location = New Point(361, 570)
        ChRefresh.Margin = New Padding(2, 4, 2, 4)
        ChRefresh.Name = "ChRefresh"
        ChRefresh.Size = New Size(191, 24)
        ChRefresh.TabIndex = 33
        ChRefresh.Text = "Rafraichir à chaque ouverture"
        Tp.SetToolTip(ChRefresh, "Cette option vous permet d'actualiser la liste déroulante à chaque ouverture de celle-ci")
        ChRefresh.UseVisualStyleBackColor = True
        ' 
        ' TxtRowHeight
        ' 
        TxtRowHeight.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        TxtRowHeight.Location = New Point(641, 596)
        TxtRowHeight.Multiline = True
        TxtRowHeight.Name = "TxtRowHeight"
        TxtRowHeight.Size = New Size(54, 25)
        TxtRowHeight.TabIndex = 35
        Tp.SetToolTip(TxtRowHeight, resources.GetString("TxtRowHeight.ToolTip"))
        ' 
        ' BtnInitHidden
        ' 
        BtnInitHidden.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        BtnInitHidden.Size = New Size(315, 25)
        BtnInitHidden.Location = New Point(14, 455)
        BtnInitHidden.Name = "BtnInitHidden"
        BtnInitHidden.Text = "Tout Désélectionner"
        BtnInitHidden.TabIndex = 35
        Tp.SetToolTip(TxtRowHeight, resources.GetString("TxtRowHeight.ToolTip"))
        ' 
        ' Label7
        ' 
        Label7.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Label7.AutoSize = True
        Label7.Location = New Point(357, 598)
        Label7.Margin = New Padding(2, 0, 2, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(82, 20)
        Label7.TabIndex = 21
        Label7.Text = "Hauteur Liste"
        ' 
        ' P2
        ' 
        P2.AllowDrop = True
        P2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        P2.BackColor = SystemColors.Window
        P2.BorderStyle = BorderStyle.FixedSingle
        P2.CurrentCell = Nothing
        P2.CurrentDr = Nothing
        P2.FixedHeightLine = -1F
        P2.Flashing = Nothing
        P2.GED = False
        P2.HSVisible = False
        P2.IsActionQuery = False
        P2.IsComboBox = False
        P2.IsGrid = True
        P2.Location = New Point(361, 297)
        P2.Margin = New Padding(2, 2, 2, 2)
        P2.MaxHeightLine = -1F
        P2.Name = "P2"
        P2.ParentPolyCombo = Nothing
        P2.ParentPolyList = Nothing
        P2.SelectedValue = Nothing
        P2.SelectedValues = Nothing
        P2.SimpleMenu = False
        P2.Size = New Size(850, 183)
        P2.SQLString = Nothing
        P2.TabIndex = 4
        P2.VisibilityFieldName = False
        P2.VSVisible = False
        P2.Xml = Nothing
        ' 
        ' P1
        ' 
        P1.AllowDrop = True
        P1.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        P1.BackColor = SystemColors.Window
        P1.BorderStyle = BorderStyle.FixedSingle
        P1.CurrentCell = Nothing
        P1.CurrentDr = Nothing
        P1.FixedHeightLine = -1F
        P1.Flashing = Nothing
        P1.GED = False
        P1.HSVisible = False
        P1.IsActionQuery = False
        P1.IsComboBox = False
        P1.IsGrid = True
        P1.Location = New Point(14, 297)
        P1.Margin = New Padding(2, 2, 2, 2)
        P1.MaxHeightLine = -1F
        P1.Name = "P1"
        P1.ParentPolyCombo = Nothing
        P1.ParentPolyList = Nothing
        P1.SelectedValue = Nothing
        P1.SelectedValues = Nothing
        P1.SimpleMenu = False
        P1.Size = New Size(315, 158)
        P1.SQLString = Nothing
        P1.TabIndex = 1
        P1.VisibilityFieldName = False
        P1.VSVisible = False
        P1.Xml = Nothing
        ' 
        ' Label5
        ' 
        Label5.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Label5.Location = New Point(11, 543)
        Label5.Margin = New Padding(2, 0, 2, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(105, 70)
        Label5.TabIndex = 24
        Label5.Text = "Colonnes de recherche " & vbLf & "(Séparé par ; ou |)"
        ' 
        ' Label6
        ' 
        Label6.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Label6.AutoSize = True
        Label6.Location = New Point(524, 598)
        Label6.Margin = New Padding(2, 0, 2, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(112, 20)
        Label6.TabIndex = 34
        Label6.Text = "Hauteur des lignes"
        ' 
        ' PolyQueryProperty
        ' 
        AutoScaleDimensions = New SizeF(7F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1227, 696)
        Controls.Add(TxtRowHeight)
        Controls.Add(Label6)
        Controls.Add(ChRefresh)
        Controls.Add(ChSelectCell)
        Controls.Add(TxtSearchField)
        Controls.Add(Label5)
        Controls.Add(ChIndependantWindow)
        Controls.Add(NUDHeight)
        Controls.Add(Label7)
        Controls.Add(P2)
        Controls.Add(P1)
        Controls.Add(BtnInitHidden)
        Controls.Add(ChMultiple)
        Controls.Add(BtnTest)
        Controls.Add(BtnEdit)
        Controls.Add(ChLimit)
        Controls.Add(Label4)
        Controls.Add(Pqy)
        Controls.Add(BtnAnnuler)
        Controls.Add(BtnAppliquer)
        Controls.Add(Label3)
        Controls.Add(Label2)
        Controls.Add(Cb)
        Controls.Add(Label1)
        Font = New Font("Arial Narrow", 11.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        IdSave = "PolyQueryProperty"
        KeyPreview = True
        Margin = New Padding(2, 4, 2, 4)
        MinimizeBox = False
        MinimumSize = New Size(800, 735)
        Name = "PolyQueryProperty"
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Propriétés d'une liste déroulante"
        CType(NUDHeight, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Cb As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents BtnAnnuler As Button
    Friend WithEvents BtnAppliquer As Button
    Friend WithEvents Pqy As PolyQuery
    Friend WithEvents Label4 As Label
    Friend WithEvents ChLimit As CheckBox
    Friend WithEvents BtnEdit As Button
    Friend WithEvents BtnTest As Button
    Friend WithEvents Tp As ToolTip
    Friend WithEvents ChMultiple As CheckBox
    Friend WithEvents P1 As PolyGrid
    Friend WithEvents P2 As PolyGrid
    Friend WithEvents Label7 As Label
    Friend WithEvents NUDHeight As NumericUpDown
    Friend WithEvents ChIndependantWindow As CheckBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TxtSearchField As TextBox
    Friend WithEvents ChSelectCell As CheckBox
    Friend WithEvents ChRefresh As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TxtRowHeight As TextBox
    Friend WithEvents BtnInitHidden As Button
End Class
