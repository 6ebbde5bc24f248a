<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GetSecurity
    Inherits BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Ok As System.Windows.Forms.Button
    Friend WithEvents TxtSecurityCode As System.Windows.Forms.TextBox
    Private WithEvents TxtKey As System.Windows.Forms.TextBox
    Friend WithEvents BtnDemo As System.Windows.Forms.Button
    Friend WithEvents Tp As System.Windows.Forms.ToolTip
    Friend WithEvents Annuler As System.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtSecurityCode = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtKey = New System.Windows.Forms.TextBox()
        Me.Ok = New System.Windows.Forms.Button()
        Me.Annuler = New System.Windows.Forms.Button()
        Me.BtnDemo = New System.Windows.Forms.Button()
        Me.Tp = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Tan
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(629, 28)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Votre poste n'a pas de clé de licence"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(0, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(629, 120)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Vous pouvez obtenir une clé de licence en contactant Exemple Logiciels au 01.00" &
    ".00.00.00, ou envoyez l'identifiant ainsi que le code par courriel à l'adresse : " &
    "licence@editeur.example"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(12, 155)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(116, 27)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Code Personnel"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtSecurityCode
        '
        Me.TxtSecurityCode.Location = New System.Drawing.Point(138, 155)
        Me.TxtSecurityCode.Name = "TxtSecurityCode"
        Me.TxtSecurityCode.ReadOnly = True
        Me.TxtSecurityCode.Size = New System.Drawing.Size(481, 30)
        Me.TxtSecurityCode.TabIndex = 4
        Me.TxtSecurityCode.TabStop = False
        Me.TxtSecurityCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(12, 192)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(116, 26)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Clé de licence"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtKey
        '
        Me.TxtKey.Location = New System.Drawing.Point(138, 192)
        Me.TxtKey.Name = "TxtKey"
        Me.TxtKey.Size = New System.Drawing.Size(481, 30)
        Me.TxtKey.TabIndex = 6
        Me.TxtKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Ok
        '
        Me.Ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ok.BackColor = System.Drawing.Color.Transparent
        Me.Ok.CausesValidation = False
        Me.Ok.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Ok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Ok.Enabled = False
        Me.Ok.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Ok.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ok.ForeColor = System.Drawing.Color.White
        Me.Ok.Image = My.Resources.Resources.Ok
        Me.Ok.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Ok.Location = New System.Drawing.Point(317, 218)
        Me.Ok.Name = "Ok"
        Me.Ok.Size = New System.Drawing.Size(174, 56)
        Me.Ok.TabIndex = 17
        Me.Ok.TabStop = False
        Me.Ok.Text = "Valider la Clé"
        Me.Ok.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Ok.UseVisualStyleBackColor = False
        '
        'Annuler
        '
        Me.Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Annuler.BackColor = System.Drawing.Color.Transparent
        Me.Annuler.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Annuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Annuler.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Annuler.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Annuler.ForeColor = System.Drawing.Color.White
        Me.Annuler.Image = My.Resources.Resources.Cancel
        Me.Annuler.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Annuler.Location = New System.Drawing.Point(497, 218)
        Me.Annuler.Name = "Annuler"
        Me.Annuler.Size = New System.Drawing.Size(122, 56)
        Me.Annuler.TabIndex = 18
        Me.Annuler.TabStop = False
        Me.Annuler.Text = "Annuler"
        Me.Annuler.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Annuler.UseVisualStyleBackColor = False
        '
        'BtnDemo
        '
        Me.BtnDemo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDemo.BackColor = System.Drawing.Color.Transparent
        Me.BtnDemo.CausesValidation = False
        Me.BtnDemo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BtnDemo.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.BtnDemo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnDemo.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnDemo.ForeColor = System.Drawing.Color.White
        Me.BtnDemo.Image = My.Resources.Resources.Modify
        Me.BtnDemo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnDemo.Location = New System.Drawing.Point(138, 218)
        Me.BtnDemo.Name = "BtnDemo"
        Me.BtnDemo.Size = New System.Drawing.Size(173, 56)
        Me.BtnDemo.TabIndex = 19
        Me.BtnDemo.TabStop = False
        Me.BtnDemo.Text = "Version Démo"
        Me.BtnDemo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Tp.SetToolTip(Me.BtnDemo, "Version de démonstration valable 60 jours.")
        Me.BtnDemo.UseVisualStyleBackColor = False
        '
        'GetSecurity
        '
        Me.AcceptButton = Me.Ok
        Me.AutoScaleBaseSize = New System.Drawing.Size(10, 23)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CancelButton = Me.Annuler
        Me.ClientSize = New System.Drawing.Size(629, 286)
        Me.Controls.Add(Me.BtnDemo)
        Me.Controls.Add(Me.Annuler)
        Me.Controls.Add(Me.Ok)
        Me.Controls.Add(Me.TxtKey)
        Me.Controls.Add(Me.TxtSecurityCode)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.IdSave = "GetSecurity"
        Me.Name = "GetSecurity"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Séquoia PX.NET - Enregistrement Licence"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
