''' <summary>
''' Saisie de la valeur d'une variable @x dans un éditeur SQL ; une seule instance sert pour toutes les
''' variables (PolyQuery.TsReplaceArobase_Click).
''' </summary>
Public Class ReplaceArobase

    Private Sub ReplaceArobase_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Pqy.Focus()
    End Sub

End Class
