''' <summary>
''' Image editor of an image cell: load from a file or the clipboard, draw with the mouse, or clear.
''' OK with no image means the cell is emptied.
''' </summary>
Public Class PolyImageEditor

    Private _LastPoint As Point?

    Public Sub SetImage(Img As Image)
        ' A 32-bit copy can be drawn on whatever the stored format (indexed PNG, GIF …).
        PBox.Image = If(Img Is Nothing, Nothing, New Bitmap(Img))
    End Sub

    Private Sub TSOpen_Click(sender As Object, e As EventArgs) Handles TSOpen.Click
        Using Dg As New OpenFileDialog With {.Filter = "Fichiers image|*.BMP;*.JPG;*.GIF;*.TIFF;*.PNG;*.JPEG"}
            If Dg.ShowDialog() = DialogResult.OK Then
                Using Img As Image = Image.FromFile(Dg.FileName)
                    SetImage(Img)
                End Using
            End If
        End Using
    End Sub

    Private Sub TSPaste_Click(sender As Object, e As EventArgs) Handles TSPaste.Click
        ' As the grid's paste: only when the clipboard holds an image, the bytes of the grid's own copy (copy.seq) before it.
        Dim Copy As String = Application.StartupPath & "\copy.seq"
        Dim Img As Image = If(Not Clipboard.ContainsImage, Nothing, If(IO.File.Exists(Copy), GetImageFromBytes(IO.File.ReadAllBytes(Copy)), Clipboard.GetImage))
        If Img IsNot Nothing Then SetImage(Img)
    End Sub

    Private Sub TSClear_Click(sender As Object, e As EventArgs) Handles TSClear.Click
        PBox.Image = Nothing
    End Sub

    Private Sub TSOk_Click(sender As Object, e As EventArgs) Handles TSOk.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub TSCancel_Click(sender As Object, e As EventArgs) Handles TSCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub PolyImageEditor_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then TSCancel_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Maps a point of the box to the image, which is shown zoomed and centred.
    ''' </summary>
    Private Function ToImage(P As Point) As Point
        Dim Z As Single = Math.Min(PBox.Width / PBox.Image.Width, PBox.Height / PBox.Image.Height)
        Return New Point(CInt((P.X - (PBox.Width - PBox.Image.Width * Z) / 2) / Z), CInt((P.Y - (PBox.Height - PBox.Image.Height * Z) / 2) / Z))
    End Function

    Private Sub PBox_MouseDown(sender As Object, e As MouseEventArgs) Handles PBox.MouseDown
        If Not TSDraw.Checked Or e.Button <> MouseButtons.Left Then Exit Sub
        ' Drawing on an empty cell starts on a white sheet the size of the box.
        If PBox.Image Is Nothing Then
            Dim B As New Bitmap(Math.Max(1, PBox.Width), Math.Max(1, PBox.Height))
            Using g As Graphics = Graphics.FromImage(B)
                g.Clear(Color.White)
            End Using
            PBox.Image = B
        End If
        _LastPoint = ToImage(e.Location)
    End Sub

    Private Sub PBox_MouseMove(sender As Object, e As MouseEventArgs) Handles PBox.MouseMove
        If _LastPoint Is Nothing Or PBox.Image Is Nothing Then Exit Sub
        Dim NewPoint As Point = ToImage(e.Location)
        Using g As Graphics = Graphics.FromImage(PBox.Image), Pn As New Pen(Color.Black, 2)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.DrawLine(Pn, _LastPoint.Value, NewPoint)
        End Using
        _LastPoint = NewPoint
        PBox.Invalidate()
    End Sub

    Private Sub PBox_MouseUp(sender As Object, e As MouseEventArgs) Handles PBox.MouseUp
        _LastPoint = Nothing
    End Sub

End Class
