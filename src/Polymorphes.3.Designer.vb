Partial Class Polymorphes
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Btn_Help As Button
    Friend WithEvents Btn_Hidden As Button
    Friend WithEvents Btn_3D As Button
    Friend WithEvents Btn_Freeze As Button
    Friend WithEvents Btn_CellColor As Button
    Friend WithEvents Btn_Hypertext As Button
    Friend WithEvents Btn_Secure As Button
    Friend WithEvents Btn_Required As Button
    Friend WithEvents Btn_RefreshAll As Button
    Friend WithEvents Btn_AlwaysActive As Button
    Friend WithEvents Btn_ReadOnly As Button
    Friend WithEvents Label10 As Label
    Friend WithEvents CPMnu As PolyMenu
    Friend WithEvents Sp As SplitContainer
    Friend WithEvents PgPolymorphes As PolyGrid
    Friend WithEvents BtnPar As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Txt_SQL As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Pg_TableMain As PolyGrid
    Friend WithEvents Label2 As Label
    Friend WithEvents Txt_Id As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents CmnuCreate As ContextMenuStrip
    Friend WithEvents Cmnu_InsRight As ToolStripMenuItem
    Friend WithEvents Cmnu_InsLeft As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents Cmnu_InsTop As ToolStripMenuItem
    Friend WithEvents Cmnu_InsBottom As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents Cmnu_HideTop As ToolStripMenuItem
    Friend WithEvents Cmnu_HideBottom As ToolStripMenuItem
    Friend WithEvents Label12 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Txt_Height As TextBox
    Friend WithEvents Txt_Width As TextBox
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents Ts_Close As ToolStripMenuItem
    Friend WithEvents Pnl_CPmnu As Panel
    Friend WithEvents Tp As ToolTip
    Public WithEvents PMnu As PolyMenu
End Class
