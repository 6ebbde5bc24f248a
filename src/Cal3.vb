Public Class Cal3
    Public Display As String
    Public D As Date
    ''' <summary>
    ''' Copies both arguments into the public fields, which callers may later overwrite.
    ''' </summary>
    Public Sub New(_Display As String, _D As Date)
        Display = _Display
        D = _D
    End Sub
End Class
