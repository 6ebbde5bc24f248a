' Paints report elements onto a Graphics surface: filled shapes, vector drawings described row by
' row in a DataTable, per-side borders with optional rounded corners, a vertical size label in
' millimetres and selection marks. Element geometry comes from DataRows holding X, Y, W, H and an
' XML element in ELT whose attributes carry shape and border settings. Rotated drawing is wrapped
' between RotationGraphic and ReinitTransform, and ReinitTransform restores the zoom scale only
' while GlobalRotation is zero. Border attributes use a semicolon form of style, width, colour and
' an optional corner radius.
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports SQPZFunctions.General

Partial Public Class PolyReportBuild
    Inherits UserControl

    ''' <summary>
    ''' Rotates the surface around r, then fills r as a rectangle when "forme" is empty or as an
    ''' ellipse when it is "ellipse". Any other value draws nothing before the transform is
    ''' restored.
    ''' </summary>
    Private Sub DrawForme(Elt As XmlElement, g As Graphics, r As RectangleF, c As Color, rotation As Decimal)
        RotationGraphic(g, rotation, r)
        Dim Forme = GetAttribute(Elt, "forme", False)
        Using b As New Drawing.SolidBrush(c)
            If Forme = "" Then g.FillRectangle(b, r) Else If Forme = "ellipse" Then g.FillEllipse(b, r)
        End Using
        ReinitTransform(g)
    End Sub
    ''' <summary>
    ''' Draws the rows of Dtx as shapes offset by r's top-left corner. In Create mode it only
    ''' centres the Dessin resource image in r and returns.
    ''' </summary>
    Private Sub PaintDrawing(Dtx As DataTable, r As RectangleF, g As Drawing.Graphics, rotation As Decimal)
        If Create Then
            Using i As Image = My.Resources.Dessin

                g.DrawImage(i, New Rectangle(CInt(r.X + r.Width / 2 - i.Width / 2), CInt(r.Y + r.Height / 2 - i.Height / 2), i.Width, i.Height))
            End Using
            Return
        End If
        Dim startx, starty As Decimal

        startx = r.Left
        starty = r.Top
        ' Sorting by ID sets painting order, so later rows draw over earlier ones.
        For Each Dr As DataRow In Dtx.Select("", "ID")
            Dim T As String = Isnull(Dr("TYPE"), "").ToString.ToLower
            ' A missing background colour gives Transparent, which skips the fill; the outline pen
            ' is still used even when it is transparent.
            Dim Br As New SolidBrush(GetColor(Isnull(Dr("COULEUR_FOND"), ""), Color.Transparent))
            Dim Pen As New Pen(GetColor(Isnull(Dr("COULEUR_TRAIT"), ""), Color.Transparent))
            Select Case T
                Case "r", "rect", "rectangle"
                    ' Coordinates are relative to r's corner, e.g. r at (100,50) with X=10, Y=5
                    ' draws at (110,55).
                    Dim ff As RectangleF = New Rectangle(startx + Dr("X"), starty + Dr("Y"), Dr("W"), Dr("H"))
                    If Br.Color <> Color.Transparent Then g.FillRectangle(Br, ff)
                    g.DrawRectangle(Pen, New Rectangle(ff.Left, ff.Top, ff.Width, ff.Height))
                    PaintDrawingText(Dr, ff, g)
                Case "l", "line"
                    g.DrawLine(Pen, startx + Dr("X"), starty + Dr("Y"), startx + Dr("X1"), starty + Dr("Y1"))
                ' "arc" gets no fill and no text; ANGLE_DEPART and ANGLE_REMPLISSAGE give the
                ' start and sweep in degrees, each defaulting to 0.
                Case "c", "circle", "elipse", "arc"
                    Dim ff As RectangleF = New Rectangle(startx + Dr("X"), starty + Dr("Y"), Dr("W"), Dr("H"))
                    If Br.Color <> Color.Transparent And T <> "arc" Then g.FillEllipse(Br, ff)
                    If T = "arc" Then
                        g.DrawArc(Pen, ff, Isnull(Dr("ANGLE_DEPART"), 0), Isnull(Dr("ANGLE_REMPLISSAGE"), 0))
                    Else
                        g.DrawEllipse(Pen, ff)
                        PaintDrawingText(Dr, ff, g)
                    End If
                ' "p" and "polygone" close the outline and may be filled, while "ls" and "lines"
                ' draw an open polyline through the same points.
                Case "polygone", "ls", "p", "lines"
                    Dim Pts() As PointF = GetDrawPoints(Dr, startx, starty)
                    If Br.Color <> Color.Transparent And {"p", "polygone"}.Contains(T) Then g.FillPolygon(Br, Pts)
                    If {"p", "polygone"}.Contains(T) Then g.DrawPolygon(Pen, Pts) Else g.DrawLines(Pen, Pts)
            End Select
            Br.Dispose()
            Pen.Dispose()
        Next

    End Sub
    ''' <summary>
    ''' Parses POINTS as "x,y;x,y" and shifts each pair by the start offset, e.g. "10,20;30,40" with
    ''' start (5,7) gives (15,27) and (35,47). A pair without a comma or with non-numeric parts
    ''' throws.
    ''' </summary>
    Private Function GetDrawPoints(Dr As DataRow, Startx As Decimal, Starty As Decimal) As PointF()
        Dim Points() = Dr("POINTS").ToString.Split(";")
        Dim ar = New ArrayList
        For Each pt In Points
            ' The y text is added to the Decimal offset numerically through implicit conversion.
            ar.Add(New Drawing.PointF(CSng(CDec(CDbl(pt.Split(",")(0)) + Convert.ToDouble(Startx))), pt.Split(",")(1) + Starty))
        Next
        Return ar.ToArray(GetType(PointF))
    End Function
    ''' <summary>
    ''' Draws TEXTE centred both ways inside R, defaulting to black and "Arial,10,Normal"; null or
    ''' empty text draws nothing.
    ''' </summary>
    Private Sub PaintDrawingText(Dr As DataRow, R As RectangleF, g As Drawing.Graphics)
        If Not Isnull(Dr("TEXTE"), "") = "" Then
            Dim Br As New SolidBrush(GetColor(Isnull(Dr("COULEUR_POLICE"), ""), Color.Black))
            Dim F = GetFontFromString(Isnull(Dr("POLICE"), "Arial,10,Normal"))
            g.DrawString(Dr("TEXTE"), F, Br, R, New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
        End If
    End Sub

#Region "Dessin des bords"
    ''' <summary>
    ''' Returns to a zoom-only transform after rotated drawing; when GlobalRotation is non-zero the
    ''' current transform is left in place.
    ''' </summary>
    Private Sub ReinitTransform(g As Graphics)
        If GlobalRotation = 0 Then
            g.ResetTransform()
            g.ScaleTransform(_Zoom2, _Zoom2)
        End If
    End Sub
    ''' <summary>
    ''' Labels the span Bottom-Top divided by _Zoom as millimetres, in red near the bottom-left;
    ''' holding Ctrl adds one decimal. E.g. 300 units at _Zoom 3 gives "100 mm".
    ''' </summary>
    Private Sub PaintDimVertical(g As Graphics, Left As Integer, Top As Integer, Bottom As Integer)
        Dim s = Format((Bottom - Top) / _Zoom, If(My.Computer.Keyboard.CtrlKeyDown, "0.0", "0")) + " mm"
        Dim f = New Font("Arial", 12)
        Dim taille = g.MeasureString(s, f, 400)
        taille.Width += 30
        Dim Rec As New Rectangle(Left + 2, Bottom - taille.Height - 3, taille.Width, taille.Height)
        ' The height is raised only after the top is placed, so a taller box extends downward past
        ' Bottom.
        If Rec.Height < 50 Then Rec.Height = 50
        Using Br As New SolidBrush(Drawing.Color.Red)
            g.DrawString(s, f, Br, Rec)
        End Using
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Rectangular elements get each side from its own attribute. Ellipses use only border-left,
    ''' which must have exactly three fields, and are drawn around the rotated rectangle.
    ''' </summary>
    Private Sub PaintBorder(dr As DataRow, g As Drawing.Graphics, rotation As Decimal)
        Dim R As New RectangleF(CSng(dr("X")), CSng(dr("Y")), CSng(dr("W")), CSng(dr("H")))
        Dim Forme = GetAttribute(dr("ELT"), "forme", False)
        If Forme = "" Then
            PaintOneBorder(dr, "border-left", g, dr("X"), dr("Y"), dr("X"), CDec(dr("Y") + dr("H")), R, rotation)
            PaintOneBorder(dr, "border-top", g, dr("X"), dr("Y"), CDec(dr("X") + dr("W")), dr("Y"), R, rotation)
            PaintOneBorder(dr, "border-right", g, CDec(dr("X") + dr("W")), dr("Y"), CDec(dr("X") + dr("W")), CDec(dr("Y") + dr("H")), R, rotation)
            PaintOneBorder(dr, "border-bottom", g, dr("X"), CDec(dr("Y") + dr("H")), CDec(dr("X") + dr("W")), CDec(dr("Y") + dr("H")), R, rotation)
        ElseIf Forme = "ellipse" Then
            Dim Tabb() As String = GetAttribute(dr("ELT"), "border-left", False).Split(";")
            If Tabb.Length = 3 Then
                If Tabb(0).ToLower <> "none" Then
                    Dim Pen = New Pen(GetColor(Tabb(2), Color.Black), Tabb(1)) With
                         {.DashStyle = GetDashStyle(Tabb(0))}
                    RotationGraphic(g, rotation, R)
                    g.DrawEllipse(Pen, R)
                    ReinitTransform(g)
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Matching ignores case; unknown or empty names fall back to Solid.
    ''' </summary>
    Private Function GetDashStyle(S As String) As DashStyle
        Select Case S.ToLower
            Case "dash"
                Return DashStyle.Dash
            Case "dashdot"
                Return DashStyle.DashDot
            Case "dashdotdot"
                Return DashStyle.DashDotDot
            Case "dot"
                Return DashStyle.Dot
            Case Else
                Return DashStyle.Solid
        End Select
    End Function
    ''' <summary>
    ''' Draws one straight side from the attribute "style;width;color[;radius]". Each corner radius
    ''' is read from one side: left for top-left, top for top-right, right for bottom-right and
    ''' bottom for bottom-left.
    ''' </summary>
    Private Sub PaintOneBorder(Dr As DataRow, BorderName As String, g As Graphics, ByVal x As Decimal, ByVal y As Decimal, ByVal x1 As Decimal, ByVal y1 As Decimal, r As RectangleF, angle As Decimal)
        Dim St As String = GetAttribute(Dr("ELT"), BorderName, False)
        If St <> "" Then
            Dim arr, arrondi_top, arrondi_right, arrondi_bottom As Decimal
            arr = Border_GetArrondi(Dr, "border-left")
            arrondi_top = Border_GetArrondi(Dr, "border-top")
            arrondi_right = Border_GetArrondi(Dr, "border-right")
            arrondi_bottom = Border_GetArrondi(Dr, "border-bottom")
            ' When any radius is set, both ends of this side are pulled back. E.g. with X=0,
            ' W=100, left radius 10 and top radius 5, the top side runs from x=10 to x=95.
            If arr + arrondi_top + arrondi_right + arrondi_bottom > 0 Then
                Select Case BorderName
                    Case "border-left"
                        y += arr
                        y1 -= arrondi_bottom
                    Case "border-top"
                        x += arr
                        x1 -= arrondi_top
                    Case "border-right"
                        y += arrondi_top
                        y1 -= arrondi_right
                    Case "border-bottom"
                        x += arrondi_bottom
                        x1 -= arrondi_right
                End Select
            End If
            Dim Tabb() As String = St.Split(";")
            If Tabb.Length >= 3 Then
                If Tabb(0).ToLower <> "none" Then
                    Dim Pen = New Pen(GetColor(Tabb(2), Color.Black), Tabb(1)) With
                         {.DashStyle = GetDashStyle(Tabb(0))}

                    ' Endpoints are rotated around r by angle and then shifted by Hardx and Hardy.
                    Dim pt = GetxyFromRotation(r, CDec(x), CDec(y), angle)
                    Dim pt1 = GetxyFromRotation(r, CDec(x1), CDec(y1), angle)
                    g.DrawLine(Pen, pt.X + CSng(Hardx), pt.Y + CSng(Hardy), pt1.X + CSng(Hardx), pt1.Y + CSng(Hardy))
                    ' Any exception while drawing the corner arc is caught and ignored, so the
                    ' straight side stays drawn.
                    Try
                        If Tabb.Length > 3 Then
                            If IsNumeric(Tabb(3)) Then
                                ' The arc uses the already shortened ends to rebuild the corner
                                ' box. E.g. a left radius of 10 on a side from y=0 moves y to 10,
                                ' giving box (x, 0, 20, 20) and a sweep from 180 to 270 degrees at
                                ' the top-left.
                                If CDec(Tabb(3)) > 0 Then
                                    Select Case BorderName
                                        Case "border-left"
                                            g.DrawArc(Pen, New RectangleF(x + Hardx, y - arr + Hardy, arr * 2, arr * 2), 180, 90)
                                        Case "border-top"
                                            g.DrawArc(Pen, New RectangleF(x1 - arrondi_top + Hardx, y + Hardy, arrondi_top * 2, arrondi_top * 2), 270, 90)
                                        Case "border-right"
                                            g.DrawArc(Pen, New RectangleF(x - 2 * arrondi_right + Hardx, y1 - arrondi_right + Hardy, arrondi_right * 2, arrondi_right * 2), 0, 90)
                                        Case "border-bottom"
                                            g.DrawArc(Pen, New RectangleF(x - arrondi_bottom + Hardx, y - 2 * arrondi_bottom + Hardy, arrondi_bottom * 2, arrondi_bottom * 2), 90, 90)
                                    End Select
                                End If
                            End If
                        End If
                    Catch

                    End Try
                    Pen.Dispose()

                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Padding with ";;;;;" makes field 3 always exist, e.g. "solid;1;red;5" gives 5. An empty
    ''' attribute, or a non-numeric fourth field, gives 0.
    ''' </summary>
    Private Function Border_GetArrondi(dr As DataRow, Border As String) As Decimal
        Dim arr As Decimal
        Dim ARRound = (GetAttribute(dr("ELT"), Border, False) + ";;;;;").ToString.Split(";")(3)
        If IsNumeric(ARRound) Then arr = ARRound Else arr = 0
        Return arr
    End Function

    ''' <summary>
    ''' Marks every row of Dt whose ELT "selected" attribute starts with "true", rounding its bounds
    ''' to whole units.
    ''' </summary>
    Private Sub PaintAllSelected(g As Drawing.Graphics)
        For Each Dr As DataRow In Dt.Rows
            If Dr("ELT").GetAttribute("selected") Like "true*" Then _
            PaintSelected(New Rectangle(CInt(Dr("X")), CInt(Dr("Y")), CInt(Dr("W")), CInt(Dr("H"))), Dr("ELT"), g)

        Next
    End Sub
#End Region

End Class
