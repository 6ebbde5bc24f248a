<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Duplique_Article
    Inherits System.Windows.Forms.Form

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
        Me.LblTitre = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtArticle = New System.Windows.Forms.TextBox()
        Me.TxtDésignation = New System.Windows.Forms.TextBox()
        Me.ChkArticle = New System.Windows.Forms.CheckBox()
        Me.ChkTarif = New System.Windows.Forms.CheckBox()
        Me.ChkNomenclature = New System.Windows.Forms.CheckBox()
        Me.BtnValider = New System.Windows.Forms.Button()
        Me.BtnAnnuler = New System.Windows.Forms.Button()
        Me.ChkConfig = New System.Windows.Forms.CheckBox()
        Me.ChkIndice = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'LblTitre
        '
        Me.LblTitre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblTitre.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTitre.Location = New System.Drawing.Point(24, 17)
        Me.LblTitre.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.LblTitre.Name = "LblTitre"
        Me.LblTitre.Size = New System.Drawing.Size(1138, 44)
        Me.LblTitre.TabIndex = 0
        Me.LblTitre.Text = "Duplication à partir de l'article :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 90)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(214, 25)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Nouveau Code Article :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(26, 136)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(207, 25)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Nouvelle Désignation :"
        '
        'TxtArticle
        '
        Me.TxtArticle.Location = New System.Drawing.Point(274, 75)
        Me.TxtArticle.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TxtArticle.MaxLength = 50
        Me.TxtArticle.Name = "TxtArticle"
        Me.TxtArticle.Size = New System.Drawing.Size(884, 30)
        Me.TxtArticle.TabIndex = 3
        '
        'TxtDésignation
        '
        Me.TxtDésignation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDésignation.Location = New System.Drawing.Point(274, 123)
        Me.TxtDésignation.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TxtDésignation.Name = "TxtDésignation"
        Me.TxtDésignation.Size = New System.Drawing.Size(884, 30)
        Me.TxtDésignation.TabIndex = 4
        '
        'ChkArticle
        '
        Me.ChkArticle.AutoSize = True
        Me.ChkArticle.Checked = True
        Me.ChkArticle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkArticle.Enabled = False
        Me.ChkArticle.Location = New System.Drawing.Point(32, 185)
        Me.ChkArticle.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ChkArticle.Name = "ChkArticle"
        Me.ChkArticle.Size = New System.Drawing.Size(249, 29)
        Me.ChkArticle.TabIndex = 5
        Me.ChkArticle.Text = "Dupliquer la Fiche Article"
        Me.ChkArticle.UseVisualStyleBackColor = True
        '
        'ChkTarif
        '
        Me.ChkTarif.AutoSize = True
        Me.ChkTarif.Checked = True
        Me.ChkTarif.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkTarif.Location = New System.Drawing.Point(32, 229)
        Me.ChkTarif.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ChkTarif.Name = "ChkTarif"
        Me.ChkTarif.Size = New System.Drawing.Size(181, 29)
        Me.ChkTarif.TabIndex = 6
        Me.ChkTarif.Text = "Dupliquer le Tarif"
        Me.ChkTarif.UseVisualStyleBackColor = True
        '
        'ChkNomenclature
        '
        Me.ChkNomenclature.AutoSize = True
        Me.ChkNomenclature.Checked = True
        Me.ChkNomenclature.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkNomenclature.Location = New System.Drawing.Point(32, 273)
        Me.ChkNomenclature.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ChkNomenclature.Name = "ChkNomenclature"
        Me.ChkNomenclature.Size = New System.Drawing.Size(263, 29)
        Me.ChkNomenclature.TabIndex = 7
        Me.ChkNomenclature.Text = "Dupliquer la Nomenclature"
        Me.ChkNomenclature.UseVisualStyleBackColor = True
        '
        'BtnValider
        '
        Me.BtnValider.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnValider.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Ok
        Me.BtnValider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnValider.Location = New System.Drawing.Point(886, 349)
        Me.BtnValider.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.BtnValider.Name = "BtnValider"
        Me.BtnValider.Size = New System.Drawing.Size(131, 48)
        Me.BtnValider.TabIndex = 8
        Me.BtnValider.Text = "Valider"
        Me.BtnValider.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnValider.UseVisualStyleBackColor = True
        '
        'BtnAnnuler
        '
        Me.BtnAnnuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnAnnuler.Image = Global.Sequoia_PX_NET.My.Resources.Resources.Cancel
        Me.BtnAnnuler.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAnnuler.Location = New System.Drawing.Point(1029, 349)
        Me.BtnAnnuler.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.BtnAnnuler.Name = "BtnAnnuler"
        Me.BtnAnnuler.Size = New System.Drawing.Size(133, 48)
        Me.BtnAnnuler.TabIndex = 9
        Me.BtnAnnuler.Text = "Annuler"
        Me.BtnAnnuler.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnAnnuler.UseVisualStyleBackColor = True
        '
        'ChkConfig
        '
        Me.ChkConfig.AutoSize = True
        Me.ChkConfig.Checked = True
        Me.ChkConfig.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkConfig.Location = New System.Drawing.Point(32, 317)
        Me.ChkConfig.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ChkConfig.Name = "ChkConfig"
        Me.ChkConfig.Size = New System.Drawing.Size(371, 29)
        Me.ChkConfig.TabIndex = 10
        Me.ChkConfig.Text = "Dupliquer les Variables (Configurateur)"
        Me.ChkConfig.UseVisualStyleBackColor = True
        '
        'ChkIndice
        '
        Me.ChkIndice.AutoSize = True
        Me.ChkIndice.Checked = True
        Me.ChkIndice.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkIndice.Location = New System.Drawing.Point(32, 361)
        Me.ChkIndice.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ChkIndice.Name = "ChkIndice"
        Me.ChkIndice.Size = New System.Drawing.Size(214, 29)
        Me.ChkIndice.TabIndex = 11
        Me.ChkIndice.Text = "Dupliquer les Indices"
        Me.ChkIndice.UseVisualStyleBackColor = True
        '
        'Duplique_Article
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1186, 419)
        Me.Controls.Add(Me.ChkIndice)
        Me.Controls.Add(Me.ChkConfig)
        Me.Controls.Add(Me.BtnAnnuler)
        Me.Controls.Add(Me.BtnValider)
        Me.Controls.Add(Me.ChkNomenclature)
        Me.Controls.Add(Me.ChkTarif)
        Me.Controls.Add(Me.ChkArticle)
        Me.Controls.Add(Me.TxtDésignation)
        Me.Controls.Add(Me.TxtArticle)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LblTitre)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Duplique_Article"
        Me.Text = "Duplication d'article"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LblTitre As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents TxtArticle As TextBox
    Friend WithEvents TxtDésignation As TextBox
    Friend WithEvents ChkArticle As CheckBox
    Friend WithEvents ChkTarif As CheckBox
    Friend WithEvents ChkNomenclature As CheckBox
    Friend WithEvents BtnValider As Button
    Friend WithEvents BtnAnnuler As Button
    Friend WithEvents ChkConfig As CheckBox
    Friend WithEvents ChkIndice As CheckBox
End Class
