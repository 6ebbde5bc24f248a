<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolyHelp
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Sp = New System.Windows.Forms.SplitContainer()
        Lk_Forum = New System.Windows.Forms.LinkLabel()
        LblPresentation = New System.Windows.Forms.LinkLabel()
        LblHelp = New System.Windows.Forms.LinkLabel()
        LblNews = New System.Windows.Forms.LinkLabel()
        CType(Sp, System.ComponentModel.ISupportInitialize).BeginInit()
        Sp.Panel1.SuspendLayout()
        Sp.SuspendLayout()
        SuspendLayout()
        ' 
        ' Sp
        ' 
        Sp.BackColor = Color.White
        Sp.Dock = DockStyle.Fill
        Sp.IsSplitterFixed = True
        Sp.Location = New Point(0, 0)
        Sp.Margin = New Padding(2)
        Sp.Name = "Sp"
        Sp.Orientation = Orientation.Horizontal
        ' 
        ' Sp.Panel1
        ' 
        Sp.Panel1.Controls.Add(Lk_Forum)
        Sp.Panel1.Controls.Add(LblPresentation)
        Sp.Panel1.Controls.Add(LblHelp)
        Sp.Panel1.Controls.Add(LblNews)
        Sp.Size = New Size(500, 510)
        Sp.SplitterDistance = 33
        Sp.SplitterWidth = 3
        Sp.TabIndex = 0
        ' 
        ' Lk_Forum
        ' 
        Lk_Forum.AutoSize = True
        Lk_Forum.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Lk_Forum.Location = New Point(389, 8)
        Lk_Forum.Margin = New Padding(2, 0, 2, 0)
        Lk_Forum.Name = "Lk_Forum"
        Lk_Forum.Size = New Size(55, 20)
        Lk_Forum.TabIndex = 3
        Lk_Forum.TabStop = True
        Lk_Forum.Text = "Forum"
        ' 
        ' LblPresentation
        ' 
        LblPresentation.AutoSize = True
        LblPresentation.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblPresentation.Location = New Point(286, 8)
        LblPresentation.Margin = New Padding(2, 0, 2, 0)
        LblPresentation.Name = "LblPresentation"
        LblPresentation.Size = New Size(99, 20)
        LblPresentation.TabIndex = 2
        LblPresentation.TabStop = True
        LblPresentation.Text = "Présentation"
        ' 
        ' LblHelp
        ' 
        LblHelp.AutoSize = True
        LblHelp.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblHelp.Location = New Point(161, 8)
        LblHelp.Margin = New Padding(2, 0, 2, 0)
        LblHelp.Name = "LblHelp"
        LblHelp.Size = New Size(107, 20)
        LblHelp.TabIndex = 1
        LblHelp.TabStop = True
        LblHelp.Text = "Aide générale"
        ' 
        ' LblNews
        ' 
        LblNews.AutoSize = True
        LblNews.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblNews.Location = New Point(10, 8)
        LblNews.Margin = New Padding(2, 0, 2, 0)
        LblNews.Name = "LblNews"
        LblNews.Size = New Size(124, 20)
        LblNews.TabIndex = 0
        LblNews.TabStop = True
        LblNews.Text = "Les Nouveautés"
        ' 
        ' PolyHelp
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(Sp)
        Margin = New Padding(2)
        Name = "PolyHelp"
        Size = New Size(500, 510)
        Sp.Panel1.ResumeLayout(False)
        Sp.Panel1.PerformLayout()
        CType(Sp, System.ComponentModel.ISupportInitialize).EndInit()
        Sp.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Public WithEvents Sp As SplitContainer
    Friend WithEvents LblPresentation As LinkLabel
    Friend WithEvents LblHelp As LinkLabel
    Friend WithEvents LblNews As LinkLabel
    Friend WithEvents Lk_Forum As LinkLabel
    Friend WithEvents Rtb As New RichTextBox
End Class
