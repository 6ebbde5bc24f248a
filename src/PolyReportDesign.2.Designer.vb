Partial Class PolyReportDesign
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Pnl_CreateMode As Panel
    Friend WithEvents Lbl_NotUsed As Label
    Friend WithEvents Btn_Xml As Button
    Friend WithEvents Btn_Close As Button
    Friend WithEvents Panel5 As Panel
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents TS_Report As ToolStripSplitButton
    Friend WithEvents TS_NewPolyReport As ToolStripMenuItem
    Friend WithEvents Ts_DeletePolyReport As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents TS_OpenPolyReport As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents Ts_CopyPolyReport As ToolStripMenuItem
    Friend WithEvents Ts_PastePolyReport As ToolStripMenuItem
    Friend WithEvents Btn_Delete As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents Btn_AlignBottom As Button
    Friend WithEvents Btn_AlignMiddle As Button
    Friend WithEvents Btn_AlignTop As Button
    Friend WithEvents Btn_AlignRight As Button
    Friend WithEvents Btn_AlignCenter As Button
    Friend WithEvents Btn_AlignLeft As Button
    Friend WithEvents Label8 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Btn_Format As Button
    Friend WithEvents Btn_ForeColor As Button
    Friend WithEvents Btn_BackColor As Button
    Friend WithEvents Btn_Underline As Button
    Friend WithEvents Btn_Italic As Button
    Friend WithEvents Btn_Bold As Button
    Friend WithEvents Btn_Undo As Button
    Friend WithEvents Cb_Size As ComboBox
    Friend WithEvents Cb_Font As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Sp As SplitContainer
    Friend WithEvents Btn_Redo As Button
    Friend WithEvents Pg As PolyGrid
    Friend WithEvents TSM_Border As ToolStrip
    Friend WithEvents TS_Border As ToolStripSplitButton
    Friend WithEvents TS_BorderAll As ToolStripMenuItem
    Friend WithEvents TS_BorderNone As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TS_BorderLeft As ToolStripMenuItem
End Class
