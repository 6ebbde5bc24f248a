Partial Class Polymorphes
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Pnl_Right As Panel
    Friend WithEvents LblSearch As Label
    Public WithEvents TxtSearch As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Txt_Group As TextBox
    Friend WithEvents Txt_Hidden As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents PBox_Sequoia As PictureBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Txt_Display As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Txt_Title As TextBox
    Friend WithEvents Cmnu As ContextMenuStrip
    Friend WithEvents TSAssist As ToolStripMenuItem
    Friend WithEvents TSAdmin As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TSCB As ToolStripMenuItem
    Friend WithEvents Lbl_NotUsed As Label
    Friend WithEvents TSTactile As ToolStripMenuItem
    Friend WithEvents TS_CreateNewField As ToolStripMenuItem
    Public WithEvents Spc_Double As SplitContainer
    Friend WithEvents TSCreateCopy As ToolStripMenuItem
    Friend WithEvents TSCreatePaste As ToolStripMenuItem
    Friend WithEvents Tps_SC As Timer
    Friend WithEvents TsPropertyGroupOrUser As ToolStripMenuItem
    Friend WithEvents Lbl_ReduceMenu As Label
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents Lbl_ReduceCMenu As Label
    Friend WithEvents BtnAction As Panel
    Friend WithEvents BtnYouTube As Panel
    Friend WithEvents FLP As FlowLayoutPanel
    Friend WithEvents Cmnu_Pivot As ToolStripMenuItem
    Friend WithEvents TSInsert As ToolStripMenuItem
    Friend WithEvents TS_CreateSelect As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents TSDeleteField As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents TSMenuOnLeft As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As ToolStripSeparator
    Friend WithEvents TSGroupField As ToolStripMenuItem
    Friend WithEvents TSDissociateField As ToolStripMenuItem
End Class
