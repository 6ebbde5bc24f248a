' Keeps a single name in the row's PARAMETERS column, loaded by LoadData and written back on each
' text change once loading ends.
Imports SQPZFunctions

Public Class ActionPerso
    Private _Dr As DataRow
    Private StopEvt As Boolean = True
    Public Sub LoadData(Dr As DataRow, P As PolyGrid)
        _Dr = Dr
        Dim S() As String = General.Isnull(Dr("PARAMETERS"), "").ToString.Split("¥")
        ' A value containing "¥" splits into several parts and is not loaded, leaving the box
        ' empty.
        If S.Length = 1 Then
            Txt_Name.Text = S(0)
        End If
        StopEvt = False
    End Sub

    Private Sub Txt_TextChanged(sender As Object, e As EventArgs) Handles Txt_Name.TextChanged
        SaveDr()
    End Sub
    Private Sub SaveDr()
        If StopEvt Then Exit Sub
        Dim S As String = Txt_Name.Text
        _Dr("PARAMETERS") = S
    End Sub
End Class
