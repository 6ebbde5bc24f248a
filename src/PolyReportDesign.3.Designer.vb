Partial Class PolyReportDesign
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents TS_BorderTop As ToolStripMenuItem
    Friend WithEvents TS_BorderRight As ToolStripMenuItem
    Friend WithEvents TS_BorderBottom As ToolStripMenuItem
    Friend WithEvents Btn_AlignsLeft As Button
    Friend WithEvents Btn_AlignsBottom As Button
    Friend WithEvents Btn_AlignsMiddle As Button
    Friend WithEvents Btn_AlignsTop As Button
    Friend WithEvents Btn_AlignsRight As Button
    Friend WithEvents Btn_AlignsCenter As Button
    Friend WithEvents Tc As TabControl
    Friend WithEvents CmnuTc As ContextMenuStrip
    Friend WithEvents TSClose As ToolStripMenuItem
    Friend WithEvents TSCloseAll As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TSClosedAll As ToolStripMenuItem
    Friend WithEvents SpRight As SplitContainer
    Friend WithEvents PgPolyreports As PolyGrid
    Friend WithEvents BtnSave As Button
    Friend WithEvents Btn_UniformAll As Button
    Friend WithEvents Btn_UniformHeight As Button
    Friend WithEvents Btn_UniformWidth As Button
    Friend WithEvents Tp As ToolTip
    Friend WithEvents Bn_RepVert As Button
    Friend WithEvents Btn_RepHoriz As Button
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents TS_Objects As ToolStripSplitButton
    Friend WithEvents TS_TextBox As ToolStripMenuItem
    Friend WithEvents Ts_Line As ToolStripMenuItem
    Friend WithEvents TS_Rectangle As ToolStripMenuItem
    Friend WithEvents TS_SubReport As ToolStripMenuItem
    Friend WithEvents Btn_Pinceau As Button
    Friend WithEvents TS_Image As ToolStripMenuItem
    Friend WithEvents TS_Graphic As ToolStripMenuItem
    Friend WithEvents TS_Table As ToolStripMenuItem
    Friend WithEvents TS_QRCode As ToolStripMenuItem
    Friend WithEvents Btn_PlanP As Button
    Friend WithEvents Btn_PlanM As Button
    Friend WithEvents Btn_ClosePreview As Button
    Friend WithEvents TS_BorderColor As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents Ts_Polygrid As ToolStripMenuItem
End Class
