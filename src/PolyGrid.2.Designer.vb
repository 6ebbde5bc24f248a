Partial Public Class PolyGrid
    Inherits System.Windows.Forms.UserControl

    Public WithEvents TSNew As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSDelete As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents TSCopySelection As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSPasteData As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSCopyBas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSRedo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSFrozen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSHideColumn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSViewAllColumn As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSShowTotal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents TSPreviousRecord As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSNextRecord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TS_Traduction As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSProperty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSExportXls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSCopyPublipostage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSDocX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSSendMail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSSearchOl As System.Windows.Forms.ToolStripMenuItem

    Public WithEvents Vs As System.Windows.Forms.VScrollBar

    Public WithEvents Hs As System.Windows.Forms.HScrollBar
    Friend WithEvents TSGed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ts_Unlock As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Cmnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSReinitFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SepFilter As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMultiSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tri As System.Windows.Forms.ToolStripMenuItem
End Class
