Namespace PolyQuery

    Public Class PolyQuery
        ''' <summary>
        ''' True when the text before position Start (-1 or out of range = the end) ends with Word, case ignored.
        ''' </summary>
        Public Shared Function IsLastWord(Text As String, Start As Integer, Word As String) As Boolean
            If String.IsNullOrEmpty(Text) OrElse String.IsNullOrEmpty(Word) Then Return False
            If Start < 0 OrElse Start > Text.Length Then Start = Text.Length
            Return Text.Substring(0, Start).EndsWith(Word, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

End Namespace
