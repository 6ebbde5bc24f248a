''' <summary>
''' Carries a warning's message, title and query as event arguments.
''' </summary>
Public Class PolyDataWarning
    Inherits EventArgs
    Public Property Message As String = ""
    Public Property Title As String = ""
    Public Property Query As String = ""
End Class
