Partial Class Polymorphes
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Cmnu_TotalColumn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CmnuTxtSearch As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSCancelText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSCutText As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSCopyText As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSPasteText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSDeleteText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSSelectAllText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSRefreshText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Cmnu_FixedHeightLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Cmnu_MaxHeightLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMenuProg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSNewMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSDeleteMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TpNotif As System.Windows.Forms.ToolTip
    Friend WithEvents PTab As PolyTabs
    Friend WithEvents TSColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSReinitPwdSa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSRestartSQLServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSCopyBase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSInstallService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_APIKey As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSInstallApi As ToolStripMenuItem

    Public Event PolymorpheBeforeLoadData As PolymorpheBeforeLoadDataEventHandler
    Public Event PolymorpheBeforeValueValidate As PolymorpheBeforeValueValidateEventHandler
    Public Event PolymorpheValueValidate As PolymorpheValueValidateEventHandler
    Public Event PolymorpheBeforeDeletedDataRow As PolymorpheBeforeDeletedDataRowEventHandler
End Class
