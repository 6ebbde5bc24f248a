''' <summary>
''' Closes the dialog with OK whenever a mouse button is released over the list; Escape clears the
''' selection first, so callers get OK with nothing selected.
''' </summary>
Public Class EltChoice
    Private Sub LB_MouseUp(sender As Object, e As MouseEventArgs) Handles LB.MouseUp
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub EltChoice_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp, Label1.KeyUp, LB.KeyUp
        If e.KeyCode = Keys.Escape Then
            LB.SelectedItems.Clear()
            ' Passing Nothing is harmless here because the mouse-up handler reads neither its
            ' sender nor its event arguments.
            LB_MouseUp(Nothing, Nothing)
        End If
    End Sub
End Class
