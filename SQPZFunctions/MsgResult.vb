''' <summary>
''' Carries one message box's inputs (text, title, kind, progress, keyboard, password flag, default
''' value) and its outcome, the dialog response and the entered text.
''' </summary>
Public Class MsgResult
    Public Property Message As String = ""
    Public Property Title As String = ""
    Public Property TypeMessage As General.TypeMessage
    Public Property Progress As Integer = -1
    Public Property DefaultValue As Object
    Public Property Keyboard As String = ""
    Public Property Password As Boolean
    Public Property Response As DialogResult = DialogResult.None
    Public Property Result As String = ""
End Class
