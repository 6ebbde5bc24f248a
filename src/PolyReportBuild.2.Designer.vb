Partial Class PolyReportBuild
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Cmnu As ContextMenuStrip
    Friend WithEvents TS_Cut As ToolStripMenuItem
    Friend WithEvents TS_Copy As ToolStripMenuItem
    Friend WithEvents TS_Paste As ToolStripMenuItem
    Friend WithEvents Ts_Del As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents TS_Align As ToolStripMenuItem
    Friend WithEvents TS_AlignLeft As ToolStripMenuItem
    Friend WithEvents TS_AlignCenter As ToolStripMenuItem
    Friend WithEvents TS_AlignRight As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents TS_AlignTop As ToolStripMenuItem
    Friend WithEvents TS_AlignMiddle As ToolStripMenuItem
    Friend WithEvents TS_AlignBottom As ToolStripMenuItem
    Friend WithEvents Ts_Size As ToolStripMenuItem
    Friend WithEvents TS_UniformHeight As ToolStripMenuItem
    Friend WithEvents TS_UniformWidth As ToolStripMenuItem
    Friend WithEvents TS_UniformAll As ToolStripMenuItem
    Friend WithEvents Ts_Repartition As ToolStripMenuItem
    Friend WithEvents TS_RepH As ToolStripMenuItem
    Friend WithEvents TS_RepV As ToolStripMenuItem
    Friend WithEvents Ts_RedH As ToolStripMenuItem
    Friend WithEvents Ts_RedV As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents InsérerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TS_InsText As ToolStripMenuItem
    Friend WithEvents TS_InsLine As ToolStripMenuItem
    Friend WithEvents TS_InsRect As ToolStripMenuItem
    Friend WithEvents TS_InsSubReport As ToolStripMenuItem
    Friend WithEvents CmnuSG As ContextMenuStrip
    Friend WithEvents TS_InsSectionBefore As ToolStripMenuItem
    Friend WithEvents TS_InsSectionAfter As ToolStripMenuItem
    Friend WithEvents TS_DelSection As ToolStripMenuItem
    Friend WithEvents TS_InsGroupParent As ToolStripMenuItem
    Friend WithEvents TS_InsGroupChild As ToolStripMenuItem
    Friend WithEvents TS_DelGroup As ToolStripMenuItem
    Friend WithEvents TSP_Copy As ToolStripMenuItem
    Friend WithEvents TS_Create As ToolStripMenuItem
    Friend WithEvents CmnuPreview As ContextMenuStrip
    Friend WithEvents TS_InsHeaderGroup As ToolStripMenuItem
End Class
