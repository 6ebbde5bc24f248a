' Shows a small notification window that can be dragged by its title label and closed with its
' button. Clicking the message label opens a view through Pols.LoadPolymorphe and then closes the
' window. User and PolsArgs must be set before that click, because they choose what is opened.
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports System.Security.Policy
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class PolyNotif

    Private MouseStartPoint As Point
    Public User As String
    Public PolsArgs As String

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close
        Me.Dispose
    End Sub
    Private Sub LblTitle_MouseDown(sender As Object, e As MouseEventArgs) Handles LblTitle.MouseDown
        ' Stores the negated grab point, so that offsetting the screen mouse position by it keeps
        ' that point under the cursor. For example, a press at (10,5) with the mouse later at
        ' (300,200) gives a location of (290,195).
        MouseStartPoint = New Point(0 - e.X, 0 - e.Y)
    End Sub
    Private Sub LblTitle_MouseMove(sender As Object, e As MouseEventArgs) Handles LblTitle.MouseMove
        Try
            If e.Button = MouseButtons.Left Then
                Dim P As Point = MousePosition
                P.Offset(MouseStartPoint.X, MouseStartPoint.Y)
                Me.Location = P
            End If
        Catch
        End Try
    End Sub

    Private Sub Lbl_Click(sender As Object, e As EventArgs) Handles Lbl.Click
        ' With no arguments, the message list is opened and its row whose DESIGNATION matches User
        ' is searched for.
        If PolsArgs = "" Then
            Pols.LoadPolymorphe("MESSAGERIE", "", "", "Messagerie", "", False, True, True, True, False, False, False, True, False, Nothing)
            Pols.CurrentPolyGrid.SearchRowue("DESIGNATION", User)
        Else
            ' Only the first two comma-separated parts are used. Fewer than two makes s(1) throw,
            ' which the catch reports as a status message.
            Dim s As String() = PolsArgs.Split(",")
            ' ChildBalise, ChildBaliseArg, ChildAfficheCode, ChildLibelle, ChildWhereClausesPerso As String
            Try
                Pols.LoadPolymorphe(s(0), s(1), "", "", "")
            Catch ex As Exception
                PolyStatusInfos("Erreur de programmation de l'évènement", Nothing)
            End Try
        End If
        ' Runs after either branch, so the window closes even when loading failed.
        BtnClose_Click(Nothing, Nothing)
    End Sub
End Class
