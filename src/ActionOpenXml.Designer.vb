<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ActionOpenXml
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur de composants Windows
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur de composants Windows
    'Elle peut être modifiée à l'aide du Concepteur de composants Windows.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Lk_Excel = New Windows.Forms.LinkLabel()
        ChVisu = New Windows.Forms.CheckBox()
        TxtQuery = New Windows.Forms.TextBox()
        Label2 = New Windows.Forms.Label()
        TxtHyperlink = New Windows.Forms.TextBox()
        Button2 = New Windows.Forms.Button()
        BtnModify = New Windows.Forms.Button()
        Label1 = New Windows.Forms.Label()
        TxtFileName = New Windows.Forms.TextBox()
        BtnTxtFilename = New Windows.Forms.Button()
        Ch_DontOpen = New Windows.Forms.CheckBox()
        SuspendLayout()
        ' 
        ' Lk_Excel
        ' 
        Lk_Excel.AutoSize = True
        Lk_Excel.Location = New Drawing.Point(14, 14)
        Lk_Excel.Margin = New Windows.Forms.Padding(5, 0, 5, 0)
        Lk_Excel.Name = "Lk_Excel"
        Lk_Excel.Size = New Drawing.Size(233, 20)
        Lk_Excel.TabIndex = 34
        Lk_Excel.TabStop = True
        Lk_Excel.Text = "Chemin de votre document de liaison"
        ' 
        ' ChVisu
        ' 
        ChVisu.Anchor = CType((Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Left), Windows.Forms.AnchorStyles)
        ChVisu.AutoSize = True
        ChVisu.Location = New Drawing.Point(18, 327)
        ChVisu.Margin = New Windows.Forms.Padding(5, 6, 5, 6)
        ChVisu.Name = "ChVisu"
        ChVisu.Size = New Drawing.Size(305, 24)
        ChVisu.TabIndex = 33
        ChVisu.Text = "Visualiser le résultat de la requête avant fusion"
        ChVisu.UseVisualStyleBackColor = True
        ' 
        ' TxtQuery
        ' 
        TxtQuery.Anchor = CType((((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Bottom) Or Windows.Forms.AnchorStyles.Left) Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        TxtQuery.Location = New Drawing.Point(18, 143)
        TxtQuery.Margin = New Windows.Forms.Padding(5, 6, 5, 6)
        TxtQuery.Multiline = True
        TxtQuery.Name = "TxtQuery"
        TxtQuery.Size = New Drawing.Size(466, 178)
        TxtQuery.TabIndex = 31
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ImageAlign = Drawing.ContentAlignment.MiddleRight
        Label2.Location = New Drawing.Point(14, 89)
        Label2.Margin = New Windows.Forms.Padding(5, 0, 5, 0)
        Label2.Name = "Label2"
        Label2.Size = New Drawing.Size(195, 40)
        Label2.TabIndex = 30
        Label2.Text = "Requête de fusion " & vbCrLf & "(vide = enregistrement courant)"
        ' 
        ' TxtHyperlink
        ' 
        TxtHyperlink.Anchor = CType(((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Left) Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        TxtHyperlink.AutoCompleteMode = Windows.Forms.AutoCompleteMode.SuggestAppend
        TxtHyperlink.AutoCompleteSource = Windows.Forms.AutoCompleteSource.FileSystem
        TxtHyperlink.Location = New Drawing.Point(18, 54)
        TxtHyperlink.Margin = New Windows.Forms.Padding(5, 6, 5, 6)
        TxtHyperlink.Name = "TxtHyperlink"
        TxtHyperlink.Size = New Drawing.Size(466, 26)
        TxtHyperlink.TabIndex = 29
        ' 
        ' Button2
        ' 
        Button2.Anchor = CType((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        Button2.Image = My.Resources.Resources.Modify
        Button2.ImageAlign = Drawing.ContentAlignment.MiddleLeft
        Button2.Location = New Drawing.Point(301, 102)
        Button2.Margin = New Windows.Forms.Padding(4, 5, 4, 5)
        Button2.Name = "Button2"
        Button2.Size = New Drawing.Size(183, 35)
        Button2.TabIndex = 106
        Button2.Text = "Modifier la requête"
        Button2.TextAlign = Drawing.ContentAlignment.MiddleRight
        Button2.UseVisualStyleBackColor = True
        ' 
        ' BtnModify
        ' 
        BtnModify.Anchor = CType((Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        BtnModify.Image = My.Resources.Resources.Open1
        BtnModify.ImageAlign = Drawing.ContentAlignment.MiddleLeft
        BtnModify.Location = New Drawing.Point(301, 5)
        BtnModify.Margin = New Windows.Forms.Padding(4, 5, 4, 5)
        BtnModify.Name = "BtnModify"
        BtnModify.Size = New Drawing.Size(183, 35)
        BtnModify.TabIndex = 107
        BtnModify.Text = "Rechercher"
        BtnModify.TextAlign = Drawing.ContentAlignment.MiddleRight
        BtnModify.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.Anchor = CType((Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Left), Windows.Forms.AnchorStyles)
        Label1.AutoSize = True
        Label1.ImageAlign = Drawing.ContentAlignment.MiddleRight
        Label1.Location = New Drawing.Point(14, 357)
        Label1.Margin = New Windows.Forms.Padding(5, 0, 5, 0)
        Label1.Name = "Label1"
        Label1.Size = New Drawing.Size(152, 20)
        Label1.TabIndex = 108
        Label1.Text = "Nom du fichier de sortie"
        ' 
        ' TxtFileName
        ' 
        TxtFileName.Anchor = CType(((Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Left) Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        TxtFileName.AutoCompleteMode = Windows.Forms.AutoCompleteMode.SuggestAppend
        TxtFileName.AutoCompleteSource = Windows.Forms.AutoCompleteSource.FileSystem
        TxtFileName.Location = New Drawing.Point(18, 383)
        TxtFileName.Margin = New Windows.Forms.Padding(5, 6, 5, 6)
        TxtFileName.Name = "TxtFileName"
        TxtFileName.Size = New Drawing.Size(418, 26)
        TxtFileName.TabIndex = 109
        ' 
        ' BtnTxtFilename
        ' 
        BtnTxtFilename.Anchor = CType((Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Right), Windows.Forms.AnchorStyles)
        BtnTxtFilename.ImageAlign = Drawing.ContentAlignment.MiddleLeft
        BtnTxtFilename.Location = New Drawing.Point(445, 383)
        BtnTxtFilename.Margin = New Windows.Forms.Padding(4, 5, 4, 5)
        BtnTxtFilename.Name = "BtnTxtFilename"
        BtnTxtFilename.Size = New Drawing.Size(39, 26)
        BtnTxtFilename.TabIndex = 110
        BtnTxtFilename.Text = "..."
        BtnTxtFilename.UseVisualStyleBackColor = True
        ' 
        ' Ch_DontOpen
        ' 
        Ch_DontOpen.Anchor = CType((Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Left), Windows.Forms.AnchorStyles)
        Ch_DontOpen.AutoSize = True
        Ch_DontOpen.Location = New Drawing.Point(18, 412)
        Ch_DontOpen.Margin = New Windows.Forms.Padding(5, 6, 5, 6)
        Ch_DontOpen.Name = "Ch_DontOpen"
        Ch_DontOpen.Size = New Drawing.Size(221, 24)
        Ch_DontOpen.TabIndex = 111
        Ch_DontOpen.Text = "Ne pas ouvrir le fichier de fusion"
        Ch_DontOpen.UseVisualStyleBackColor = True
        ' 
        ' ActionOpenXml
        ' 
        AutoScaleDimensions = New Drawing.SizeF(8F, 20F)
        AutoScaleMode = Windows.Forms.AutoScaleMode.Font
        Controls.Add(Ch_DontOpen)
        Controls.Add(BtnTxtFilename)
        Controls.Add(TxtFileName)
        Controls.Add(Label1)
        Controls.Add(BtnModify)
        Controls.Add(Button2)
        Controls.Add(Lk_Excel)
        Controls.Add(ChVisu)
        Controls.Add(TxtQuery)
        Controls.Add(Label2)
        Controls.Add(TxtHyperlink)
        Font = New Drawing.Font("Arial Narrow", 12F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CByte(0))
        Margin = New Windows.Forms.Padding(4)
        Name = "ActionOpenXml"
        Size = New Drawing.Size(489, 442)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Lk_Excel As Windows.Forms.LinkLabel
    Friend WithEvents ChVisu As Windows.Forms.CheckBox
    Friend WithEvents TxtQuery As Windows.Forms.TextBox
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents TxtHyperlink As Windows.Forms.TextBox
    Friend WithEvents Button2 As Windows.Forms.Button
    Friend WithEvents BtnModify As Windows.Forms.Button
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents TxtFileName As Windows.Forms.TextBox
    Friend WithEvents BtnTxtFilename As Windows.Forms.Button
    Friend WithEvents Ch_DontOpen As Windows.Forms.CheckBox
End Class
