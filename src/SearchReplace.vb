''' <summary>
''' Boîte non modale de recherche et remplacement de PolyQuery : elle ne fait que lever les événements,
''' l'éditeur cherche, souligne et remplace.
''' </summary>
Public Class SearchReplace

    Public Event Replace(Word As String, Replace As String)
    Public Event Underline(Word As String, NextOccur As Boolean)
    Public Event ClearUnderline()
    Public Event CancelReplace()

    ''' <summary>
    ''' Each change of the text raises Underline with NextOccur False, while the Next button raises
    ''' it with True. Emptying the box raises ClearUnderline rather than a search for an empty word.
    ''' </summary>
    Private Sub TxtSearch_TextChanged(sender As Object, e As EventArgs) Handles TxtSearch.TextChanged
        If TxtSearch.Text = "" Then
            RaiseEvent ClearUnderline()
        Else
            RaiseEvent Underline(TxtSearch.Text, False)
        End If
    End Sub

    Private Sub BtnNext_Click(sender As Object, e As EventArgs) Handles BtnNext.Click
        ' Nothing happens while the search box is empty.
        If TxtSearch.Text <> "" Then RaiseEvent Underline(TxtSearch.Text, True)
    End Sub

    Private Sub BtnReplace_Click(sender As Object, e As EventArgs) Handles BtnReplace.Click
        ' Only the search word has to be given. An empty replacement text is still sent and
        ' replaces the word by nothing.
        If TxtSearch.Text <> "" Then RaiseEvent Replace(TxtSearch.Text, TxtReplace.Text)
    End Sub

    Private Sub BtnCancelReplace_Click(sender As Object, e As EventArgs) Handles BtnCancelReplace.Click
        RaiseEvent CancelReplace()
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Close()
    End Sub

End Class
