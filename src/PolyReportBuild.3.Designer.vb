Partial Class PolyReportBuild
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents TS_InsFooterGroup As ToolStripMenuItem
    Friend WithEvents TS_Definition As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents TS_InsPageHeader As ToolStripMenuItem
    Friend WithEvents TS_InsPageFooter As ToolStripMenuItem
    Friend WithEvents Sep_Ins1 As ToolStripSeparator
    Friend WithEvents Sep_Group1 As ToolStripSeparator
    Friend WithEvents Sep_Group2 As ToolStripSeparator
    Friend WithEvents TS_NextPage As ToolStripMenuItem
    Friend WithEvents TS_PreviousPage As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TS_Refresh As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents TS_Print As ToolStripMenuItem
    Friend WithEvents TS_Table As ToolStripMenuItem
    Friend WithEvents TS_InsGraphic As ToolStripMenuItem
    Friend WithEvents TS_InsQRCode As ToolStripMenuItem
    Friend WithEvents TSZoom1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents TS_AugH As ToolStripMenuItem
    Friend WithEvents TS_AugV As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents TSPlanM As ToolStripMenuItem
    Friend WithEvents TSPlanP As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As ToolStripSeparator
    Friend WithEvents TSCalcul As ToolStripMenuItem
    Friend WithEvents TSSum As ToolStripMenuItem
    Friend WithEvents TSCount As ToolStripMenuItem
    Friend WithEvents TSAvg As ToolStripMenuItem
    Friend WithEvents TSVar As ToolStripMenuItem
    Friend WithEvents TSStdev As ToolStripMenuItem
    Friend WithEvents TSMin As ToolStripMenuItem
    Friend WithEvents TSMax As ToolStripMenuItem
    Friend WithEvents TSZoom1_1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TSZoomPP As ToolStripMenuItem
    Friend WithEvents TSZoomLP As ToolStripMenuItem
    Friend WithEvents TS_Polygrid As ToolStripMenuItem
    Friend WithEvents TS_CopySection As ToolStripMenuItem
    Friend WithEvents Ts_PasteSection As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents TS_PasteRight As ToolStripMenuItem
    Friend WithEvents TS_PasteBottom As ToolStripMenuItem
End Class
