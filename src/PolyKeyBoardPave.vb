''' <summary>
''' Draws an on-screen keyboard as a grid of NbCol by NbLine cells, one per line-break-separated
''' entry of List, filled left to right and wrapped into rows. Mouse moves store the pointer
''' position and repaint. Each paint highlights the cell under the pointer and records its label as
''' ActiveChar. A click then toggles CapsLock for the "maj" key or raises KeyPressed with
''' ActiveChar. NbCol, NbLine and List must be set before the control first paints.
''' </summary>
Public Class PolyKeyBoardPave
    Inherits UserControl
    Public Nums As String = "1|2|3|4|5|6|7|8|9|.|0|00"
    Public Alphas As String = "a|z|e|r|t|y|u|i|o|p|q|s|d|f|g|h|j|k|l|m|MAJ|w|x|c|v|b|n|.|,|Espace"
    Public AlphasNums As String = "1|2|3|4|5|6|7|8|9|0|a|z|e|r|t|y|u|i|o|p|q|s|d|f|g|h|j|k|l|m|MAJ|w|x|c|v|b|n|.|,|Espace"
    Public NbCol As Short
    Public NbLine As Short
    Public MoveX As Short
    Public MoveY As Short
    Public List As String
    Public ActiveChar As String
    Public CapsLock As Boolean = False

    Public Sub New()
        Me.DoubleBuffered = True

    End Sub

    Private Sub PolyKeyBoardPave_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint


        Dim x As Single = 0
        Dim y As Single = 0
        Dim w As Single = Width / NbCol
        Dim h As Single = Height / NbLine
        Dim BorderPen As Pen = New Pen(Color.LightGray, 3)

        ' Key letters scale with width: 220 pixels wide gives 12pt, 440 gives 24pt.
        Dim FontBig As Font = New Font("Arial", 12 * Width / 220)
        Dim FontSmall As Font = New Font("Arial", 12)

        Dim sf As StringFormat = New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        Dim items As String() = List.Split(vbCrLf)
        For Each item As String In items


            item = item.Replace(vbLf, "").Replace(vbCr, "")

            If CapsLock Then item = item.ToUpper

            ' Strict comparisons mean a pointer exactly on a cell edge matches no cell, so
            ' ActiveChar keeps its earlier value.
            If MoveX > x And MoveX < (x + w) And MoveY > y And MoveY < y + h Then
                e.Graphics.FillRectangle(Brushes.LightGray, New Rectangle(x, y, w, h))
                ActiveChar = item.Replace(vbCr, "").Replace(vbLf, "")
                If ActiveChar.ToLower = "espace" Then ActiveChar = " "
            End If
            e.Graphics.DrawRectangle(BorderPen, New Rectangle(x, y, w, h))
            e.Graphics.DrawString(item, IIf(item.Length = 1, FontBig, FontSmall), Brushes.Black, New RectangleF(x, y, w, h), sf)

            x += w
            ' CInt rounding absorbs float drift: at width 100 with 3 columns, x sums to about
            ' 99.99998, which rounds to 100 and still wraps.
            If CInt(x) >= Width Then
                x = 0
                y += h
            End If
        Next

        BorderPen.Dispose()
        FontBig.Dispose()
        FontSmall.Dispose()
        sf.Dispose()
    End Sub



    Public Event KeyPressed(ByVal C As String)

    Private Sub PolyKeyBoardPave_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        MoveX = e.X
        MoveY = e.Y
        Refresh()
    End Sub

    Private Sub PolyKeyBoardPave_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        MoveX = e.X
        MoveY = e.Y

        ' Acts on the cell highlighted by the last paint. ActiveChar stays Nothing until a paint
        ' has found the pointer inside a cell.
        If ActiveChar.ToLower = "maj" Then
            CapsLock = Not (CapsLock)
        Else
            RaiseEvent KeyPressed(ActiveChar)
        End If

        Refresh()
    End Sub


End Class
