''' <summary>
''' Results: OK copy, Yes open, Abort save, Retry mail; Escape gives Cancel.
''' </summary>
Public Class ExportTo
End Class
