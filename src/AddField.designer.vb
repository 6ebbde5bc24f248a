<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AddField
    Inherits Sequoia_PX_NET.BaseForm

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
        Label1 = New Label()
        CBTable = New ComboBox()
        Label2 = New Label()
        Label3 = New Label()
        TxtSize = New TextBox()
        Label4 = New Label()
        TxtDecimal = New TextBox()
        BtnAdd = New Button()
        BtnClose = New Button()
        TxtFieldName = New TextBox()
        CbType = New ComboBox()
        Label5 = New Label()
        Label6 = New Label()
        Label7 = New Label()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(38, 25)
        Label1.Margin = New Padding(10, 0, 10, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(123, 20)
        Label1.TabIndex = 1
        Label1.Text = "Nom de la Table"
        ' 
        ' CBTable
        ' 
        CBTable.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        CBTable.DropDownStyle = ComboBoxStyle.DropDownList
        CBTable.Enabled = False
        CBTable.FormattingEnabled = True
        CBTable.Location = New Point(371, 18)
        CBTable.Margin = New Padding(10, 9, 10, 9)
        CBTable.Name = "CBTable"
        CBTable.Size = New Size(783, 28)
        CBTable.TabIndex = 0
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(38, 105)
        Label2.Margin = New Padding(10, 0, 10, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(119, 20)
        Label2.TabIndex = 3
        Label2.Text = "Nom du Champ"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(38, 364)
        Label3.Margin = New Padding(10, 0, 10, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(45, 20)
        Label3.TabIndex = 4
        Label3.Text = "Taille"
        ' 
        ' TxtSize
        ' 
        TxtSize.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TxtSize.Location = New Point(371, 351)
        TxtSize.Margin = New Padding(10, 9, 10, 9)
        TxtSize.Name = "TxtSize"
        TxtSize.Size = New Size(783, 26)
        TxtSize.TabIndex = 3
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(38, 435)
        Label4.Margin = New Padding(10, 0, 10, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(126, 20)
        Label4.TabIndex = 6
        Label4.Text = "Nb de décimales"
        ' 
        ' TxtDecimal
        ' 
        TxtDecimal.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TxtDecimal.Location = New Point(371, 426)
        TxtDecimal.Margin = New Padding(10, 9, 10, 9)
        TxtDecimal.Name = "TxtDecimal"
        TxtDecimal.Size = New Size(783, 26)
        TxtDecimal.TabIndex = 4
        ' 
        ' BtnAdd
        ' 
        BtnAdd.Image = My.Resources.Resources.Plus
        BtnAdd.ImageAlign = ContentAlignment.MiddleLeft
        BtnAdd.Location = New Point(703, 500)
        BtnAdd.Margin = New Padding(10, 9, 10, 9)
        BtnAdd.Name = "BtnAdd"
        BtnAdd.Size = New Size(219, 89)
        BtnAdd.TabIndex = 5
        BtnAdd.Text = "Ajouter"
        BtnAdd.TextAlign = ContentAlignment.MiddleRight
        BtnAdd.UseVisualStyleBackColor = True
        ' 
        ' BtnClose
        ' 
        BtnClose.Image = My.Resources.Resources.Cancel
        BtnClose.ImageAlign = ContentAlignment.MiddleLeft
        BtnClose.Location = New Point(941, 500)
        BtnClose.Margin = New Padding(10, 9, 10, 9)
        BtnClose.Name = "BtnClose"
        BtnClose.Size = New Size(219, 89)
        BtnClose.TabIndex = 6
        BtnClose.Text = "Fermer"
        BtnClose.TextAlign = ContentAlignment.MiddleRight
        BtnClose.UseVisualStyleBackColor = True
        ' 
        ' TxtFieldName
        ' 
        TxtFieldName.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TxtFieldName.Location = New Point(526, 96)
        TxtFieldName.Margin = New Padding(10, 9, 10, 9)
        TxtFieldName.Name = "TxtFieldName"
        TxtFieldName.Size = New Size(628, 26)
        TxtFieldName.TabIndex = 1
        ' 
        ' CbType
        ' 
        CbType.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        CbType.DropDownStyle = ComboBoxStyle.DropDownList
        CbType.FormattingEnabled = True
        CbType.Location = New Point(371, 271)
        CbType.Margin = New Padding(10, 9, 10, 9)
        CbType.Name = "CbType"
        CbType.Size = New Size(783, 28)
        CbType.TabIndex = 2
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(38, 278)
        Label5.Margin = New Padding(10, 0, 10, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(134, 20)
        Label5.TabIndex = 10
        Label5.Text = "Type de Données"
        ' 
        ' Label6
        ' 
        Label6.ForeColor = Color.Red
        Label6.Image = My.Resources.Resources._Error
        Label6.ImageAlign = ContentAlignment.MiddleLeft
        Label6.Location = New Point(309, 163)
        Label6.Margin = New Padding(10, 0, 10, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(851, 74)
        Label6.TabIndex = 11
        Label6.Text = "Pour éviter les conflits lors de MAJ, Séquoia ajoutera " & vbCrLf & "automatiquement SPECIF_ devant le nom de champ."
        Label6.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(361, 105)
        Label7.Margin = New Padding(10, 0, 10, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(76, 20)
        Label7.TabIndex = 12
        Label7.Text = "SPECIF_"
        ' 
        ' AddField
        ' 
        AutoScaleDimensions = New SizeF(9F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1197, 614)
        Controls.Add(Label7)
        Controls.Add(Label6)
        Controls.Add(CbType)
        Controls.Add(Label5)
        Controls.Add(BtnClose)
        Controls.Add(BtnAdd)
        Controls.Add(TxtDecimal)
        Controls.Add(Label4)
        Controls.Add(TxtSize)
        Controls.Add(Label3)
        Controls.Add(Label2)
        Controls.Add(CBTable)
        Controls.Add(Label1)
        Controls.Add(TxtFieldName)
        Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        IdSave = "AddField"
        Margin = New Padding(10, 9, 10, 9)
        Name = "AddField"
        StartPosition = FormStartPosition.Manual
        Text = "Ajouter un  Champ"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents CBTable As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents TxtSize As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TxtDecimal As TextBox
    Friend WithEvents BtnAdd As Button
    Friend WithEvents BtnClose As Button
    Friend WithEvents TxtFieldName As TextBox
    Friend WithEvents CbType As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
End Class
