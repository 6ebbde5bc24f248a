''' <summary>
''' Results: OK copy, Yes open, No save, Retry mail; Escape gives Cancel.
''' </summary>
Public Class ExportTo
End Class
