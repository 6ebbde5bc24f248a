<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Samarkand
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
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(Samarkand))
        SSt = New StatusStrip()
        SSt_Infos = New ToolStripStatusLabel()
        SST_Alert = New ToolStripStatusLabel()
        Sst_Operation = New ToolStripStatusLabel()
        Sst_Progress = New ToolStripProgressBar()
        P = New Polymorphes()
        TpNotification = New ToolTip(components)
        SSt.SuspendLayout()
        SuspendLayout()
        ' 
        ' SSt
        ' 
        SSt.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point)
        SSt.ImageScalingSize = New Size(20, 20)
        SSt.Items.AddRange(New ToolStripItem() {SSt_Infos, SST_Alert, Sst_Operation, Sst_Progress})
        SSt.Location = New Point(0, 1383)
        SSt.Name = "SSt"
        SSt.Padding = New Padding(2, 0, 30, 0)
        SSt.ShowItemToolTips = True
        SSt.Size = New Size(2082, 55)
        SSt.TabIndex = 1
        SSt.Text = "StatusStrip1"
        ' 
        ' SSt_Infos
        ' 
        SSt_Infos.Name = "SSt_Infos"
        SSt_Infos.Size = New Size(1829, 45)
        SSt_Infos.Spring = True
        SSt_Infos.Text = "Bienvenue dans Séquoia"
        SSt_Infos.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' SST_Alert
        ' 
        SST_Alert.ForeColor = Color.Red
        SST_Alert.Name = "SST_Alert"
        SST_Alert.Size = New Size(0, 45)
        ' 
        ' Sst_Operation
        ' 
        Sst_Operation.Name = "Sst_Operation"
        Sst_Operation.Size = New Size(0, 45)
        Sst_Operation.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Sst_Progress
        ' 
        Sst_Progress.Alignment = ToolStripItemAlignment.Right
        Sst_Progress.Name = "Sst_Progress"
        Sst_Progress.Size = New Size(217, 43)
        ' 
        ' P
        ' 
        P.BackColor = SystemColors.WindowFrame
        P.CurrentPolyGrid = Nothing
        P.Dock = DockStyle.Fill
        P.Location = New Point(0, 0)
        P.Margin = New Padding(4, 5, 4, 5)
        P.Name = "P"
        P.Size = New Size(2082, 1383)
        P.TabIndex = 2
        P.Tactile = False
        P.TactileKeyboard = False
        P.Visible = False
        ' 
        ' TpNotification
        ' 
        TpNotification.IsBalloon = True
        ' 
        ' Samarkand
        ' 
        AutoScaleDimensions = New SizeF(13F, 32F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(2082, 1438)
        Controls.Add(P)
        Controls.Add(SSt)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        KeyPreview = True
        Margin = New Padding(4, 5, 4, 5)
        Name = "Samarkand"
        Text = "Séquoia PX.NET"
        WindowState = FormWindowState.Maximized
        SSt.ResumeLayout(False)
        SSt.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents SSt As System.Windows.Forms.StatusStrip
    Friend WithEvents SSt_Infos As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents P As Polymorphes
    Friend WithEvents Sst_Progress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents Sst_Operation As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SST_Alert As ToolStripStatusLabel
    Friend WithEvents TpNotification As ToolTip
    Friend WithEvents Tps As Timer
    Friend WithEvents Ni As NotifyIcon
End Class
