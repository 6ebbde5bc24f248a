Partial Class PolyGrid
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents TSOrderCresc As ToolStripMenuItem
    Friend WithEvents TSOrderDesc As ToolStripMenuItem
    Friend WithEvents TSReinit As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents Ts_Size_Col As ToolStripMenuItem
    Friend WithEvents TS_Size_Cols As ToolStripMenuItem
    Friend WithEvents CmnuColumnHeader As ContextMenuStrip
    Friend WithEvents TSAdjustCol As ToolStripMenuItem
    Friend WithEvents TSAdjustCols As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents TSNavigator As ToolStripMenuItem
    Friend WithEvents Tp As ToolTip
    Friend WithEvents CmnuText As ContextMenuStrip
    Friend WithEvents TSCancelText As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents TSCutText As ToolStripMenuItem
    Public WithEvents TSCopyText As ToolStripMenuItem
    Public WithEvents TSPasteText As ToolStripMenuItem
    Friend WithEvents TSDeleteText As ToolStripMenuItem
    Friend WithEvents TSSelectAllText As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As ToolStripSeparator
    Friend WithEvents TSRefreshText As ToolStripMenuItem
    Friend WithEvents TSCopyXml As ToolStripMenuItem
    Friend WithEvents TSPrint As ToolStripMenuItem
    Friend WithEvents TSRgpd As ToolStripMenuItem
    Friend WithEvents TSCreateIndex As ToolStripMenuItem
    Friend WithEvents TSCreateLink As ToolStripMenuItem
    Friend WithEvents TSNewUnder As ToolStripMenuItem
    Friend WithEvents TSSearch As ToolStripMenuItem
    Friend WithEvents TSCut As ToolStripMenuItem
    Friend WithEvents Cmnu_GED As ContextMenuStrip
    Friend WithEvents TsGED_ReinitFilter As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Public WithEvents TsGED_Delete As ToolStripMenuItem
    Public WithEvents TsGED_Copy As ToolStripMenuItem
    Public WithEvents TsGED_Paste As ToolStripMenuItem
    Friend WithEvents TsGED_Refresh As ToolStripMenuItem
    Friend WithEvents TSGED_CreateDir As ToolStripMenuItem
    Friend WithEvents TGED_OpenExplorer As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents TSGed_Rename As ToolStripMenuItem
End Class
