' Rebuilds and paints the report designer surface, and also paints a scaled page preview. In
' design mode the handler clears the layout table Dt and resets the shared vertical cursor _y. It
' then calls ScrutXml, which walks the "polyreport" XML recursively, adds one row per section and
' object, and advances _y. Afterwards the handler stretches end-section lines and rectangles,
' sizes the control from the final _y, and paints objects, selection, the rubber band, measurement
' guides, the subreport marker and section drag hints. In preview mode it only scales and paints
' the objects.
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.XPath
Imports SQPZFunctions
Imports SQPZFunctions.XmlUtilities

Partial Public Class PolyReportBuild
    Inherits UserControl

    Private Sub PolyReportBuild_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Painting is skipped while _StopRedraw is set, so a paint started by resizing the control
        ' inside this handler does not rebuild Dt again.
        If Not Pold Is Nothing AndAlso Not _StopRedraw Then
            Try
                ' The flag is raised before any work because the assignments to Height and Width
                ' below can raise a new Paint.
                _StopRedraw = True
                e.Graphics.CompositingQuality = CompositingQuality.HighQuality
                e.Graphics.SmoothingMode = SmoothingMode.HighQuality
                e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic

                e.Graphics.Clear(If(Create, Color.DarkGray, Color.White))
                If Create Then

                    ' While _Redim is set, the rows from the previous pass are kept, so the
                    ' positions shown during a resize are not recomputed from the XML.
                    If Not _Redim Then

                        Dt.Rows.Clear()
                        ' Rows are stacked from the bottom of the top ruler, whose height is _Hrl.
                        _y = _Hrl

                        ScrutXml(Doc.SelectSingleNode("polyreport"), e.Graphics)
                        For Each dr As DataRow In Dt.Rows
                            Dim elt As XmlElement = CObj(dr("ELT"))
                            ' A line or rectangle with an "endsection" id is stretched to the
                            ' bottom of the row carrying that id, plus "topendsection" scaled by
                            ' _Zoom. For example, a target row with Y=200 and H=20, topendsection
                            ' 5 and zoom 2 gives TopBottom=230, so an object at Y=100 gets H=130.
                            If {"line", "rectangle"}.Contains(elt.Name) Then
                                Dim A As String = elt.GetAttribute("endsection")
                                If A <> "" Then

                                    ' Every row is scanned and nothing stops the loop early, so if
                                    ' several rows share the id, the last one decides the height.
                                    For Each dr1 As DataRow In Dt.Rows

                                        If CType(dr1("ELT"), XmlElement).GetAttribute("id") = A Then

                                            Dim TopBottom As Integer = CInt(CObj(dr1("Y")) + CObj(dr1("H")) + GetAttribute(elt, "topendsection", True) * _Zoom)
                                            dr("H") = CObj(CObj(TopBottom) - CObj(dr("Y")))

                                        End If
                                    Next
                                End If
                            End If

                        Next
                    End If
                    ' The control height follows the stacked content, with _Ps added as a bottom
                    ' margin.
                    Height = Convert.ToInt32(_y + _Ps)
                    ' Fills the left ruler band, which is _Vrl wide.
                    e.Graphics.FillRectangle(_BrB, 0, 0, _Vrl, Height)
                    PaintAllObjects(e.Graphics)
                    PaintAllSelected(e.Graphics)

                    ' The top ruler is filled after the objects at Math.Abs(Top). When the control
                    ' is scrolled up in its parent, Top is negative, so the band stays at the
                    ' visible top edge over the objects.
                    e.Graphics.FillRectangle(_BrB, New RectangleF(0, Math.Abs(Top), Width, _Hrl))


                    ' The rubber band is drawn only while a selection drag is active, with no
                    ' resize and no section drag. The GetPointOrder results are used as left,
                    ' right, top and bottom.
                    If StartPoint.X > -1 And _Ecx > -1 And Not _Redim And SectionDragDrop Is Nothing Then
                        Dim pt() As Decimal = GetPointOrder(StartPoint.X, _Ecx, StartPoint.Y, _Ecy)
                        e.Graphics.DrawRectangle(Pens.Olive, New Rectangle(pt(0), pt(2), pt(1) - pt(0), pt(3) - pt(2)))
                    End If

                    If SoM <> SizeOrMove.NONE And CurrentCell() IsNot Nothing Then

                        ' While sizing or moving, the guides follow the current cell's X, Y, W and
                        ' H.
                        RDDrop = New Rectangle(CurrentCell.Item("X"), CurrentCell.Item("Y"), CurrentCell.Item("W"), CurrentCell.Item("H"))

                    End If
                    If RDDrop <> Nothing And SoM <> SizeOrMove.RedimSection And SoM <> SizeOrMove.RedimLastSection Then
                        Dim Font As New Font("Arial", 8)
                        Dim Brush As New SolidBrush(Color.White)
                        ' Holding Ctrl switches the millimetre labels to one decimal.
                        Dim Form As String = If(My.Computer.Keyboard.CtrlKeyDown, "0.0", "0") & "mm"
                        Dim Strf As New StringFormat() With {.Alignment = StringAlignment.Far}
                        Dim h As Short = 0
                        ' h is the content top of the section holding the guide, so vertical
                        ' labels are relative to it. For example, section Y=100, title height 20,
                        ' RDDrop.Y=160 and zoom 2 give (160-120)/2 = 20mm.
                        Dim SecDr As DataRow = GetSectionDrByY(RDDrop.Y, True)

                        If SecDr IsNot Nothing Then
                            h = CObj(SecDr("Y")) + _HeightSectionTitle
                        End If
                        e.Graphics.DrawLine(GetColorLineRDDrop(RDDrop, "left"), RDDrop.X, 0, RDDrop.X, Height)
                        ' Horizontal positions remove the ruler width and undo the zoom. The far
                        ' alignment makes the left-edge label end on its line.
                        e.Graphics.DrawString(Format((RDDrop.X - _Vrl) / _Zoom, Form), Font, Brush, New PointF(RDDrop.X, Math.Abs(Top)), Strf)
                        e.Graphics.DrawLine(GetColorLineRDDrop(RDDrop, "right"), RDDrop.X + RDDrop.Width, 0, RDDrop.X + RDDrop.Width, Height)
                        ' With a non-zero width, the right-edge label starts on its line and the
                        ' width label is centred between the two edges.
                        If RDDrop.Width > 0 Then
                            Strf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(Format((RDDrop.X + RDDrop.Width - _Vrl) / _Zoom, Form), Font, Brush, New PointF(RDDrop.X + RDDrop.Width, Math.Abs(Top)), Strf)
                            Strf.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(Format(RDDrop.Width / _Zoom, Form), Font, Brush, New RectangleF(RDDrop.X, Math.Abs(Top), RDDrop.Width, _Hrl), Strf)
                        End If

                        e.Graphics.DrawLine(GetColorLineRDDrop(RDDrop, "top"), 0, RDDrop.Y, Width, RDDrop.Y)
                        Strf.Alignment = StringAlignment.Near
                        Dim txt As String = Format((RDDrop.Y - h) / _Zoom, Form)
                        Dim TSize As SizeF = e.Graphics.MeasureString(txt, Font)
                        ' Vertical labels sit in the right margin, which starts at Width - _Ps.
                        ' Each is backed by the ruler brush so it stays readable over objects.
                        Dim Rect As New RectangleF(Width - _Ps, RDDrop.Y - TSize.Height, TSize.Width + 10, TSize.Height)

                        e.Graphics.FillRectangle(_BrB, Rect)
                        e.Graphics.DrawString(txt, Font, Brush, Rect, Strf)

                        If RDDrop.Height > 0 Then
                            e.Graphics.DrawLine(GetColorLineRDDrop(RDDrop, "bottom"), 0, RDDrop.Y + RDDrop.Height, Width, RDDrop.Y + RDDrop.Height)
                            txt = Format((RDDrop.Y + RDDrop.Height - h) / _Zoom, Form)
                            TSize = e.Graphics.MeasureString(txt, Font)
                            Rect = New RectangleF(Width - _Ps, RDDrop.Y + RDDrop.Height, TSize.Width + 10, TSize.Height)
                            e.Graphics.FillRectangle(_BrB, Rect)
                            e.Graphics.DrawString(txt, Font, Brush, Rect, Strf)

                            txt = Format(RDDrop.Height / _Zoom, Form)
                            TSize = e.Graphics.MeasureString(txt, Font)
                            ' The height label is centred vertically on the guide box.
                            Rect = New RectangleF(Width - _Ps, RDDrop.Y + (RDDrop.Height / 2) - (TSize.Height / 2), TSize.Width + 10, TSize.Height)
                            e.Graphics.FillRectangle(_BrB, Rect)
                            e.Graphics.DrawString(txt, Font, Brush, Rect, Strf)
                        End If
                        ' These objects are not in Using blocks, so they are disposed here by
                        ' hand.
                        Strf.Dispose()
                        Brush.Dispose()
                        Font.Dispose()

                    End If

                    ' When SR_Elt is set, a red line marks its zoomed width. Each page header and
                    ' page footer row gets a red French notice that these sections will not show
                    ' in a subreport and that a group header should be used instead.
                    If SR_Elt IsNot Nothing Then

                        Dim x As Integer = CObj(GetAttribute(SR_Elt, "width", True) * _Zoom) + _Vrl

                        Using RedPen As New Pen(Color.Red, 2)
                            e.Graphics.DrawLine(RedPen, x, 0, x, Height)
                        End Using

                        For Each dr As DataRow In Dt.Rows

                            Dim elt As XmlElement = CObj(dr("ELT"))
                            If {"pageheader", "pagefooter"}.Contains(elt.Name) Then

                                Dim Strf As New StringFormat() With {.Alignment = StringAlignment.Center,
                                                                     .LineAlignment = StringAlignment.Center}
                                ' The notice box runs from the row's X to the red line. When the
                                ' section has a positive height, the box moves below the section
                                ' title and takes that height.
                                Dim r As New RectangleF(CObj(dr("X")), CObj(dr("Y")), x, CObj(dr("H")))
                                Dim heigth As Short = GetAttribute(elt, "height", True) * _Zoom
                                If heigth > 0 Then
                                    r = New RectangleF(r.X, r.Y + _HeightSectionTitle, r.Width, heigth)
                                End If

                                Using MsgFont As New Font("Arial", 14), MsgBrush As New SolidBrush(Color.Red)
                                    e.Graphics.DrawString("Les en-têtes et pieds de page d'un sous-état ne seront pas visible." & vbCrLf &
                                                          "Créer un en-tête de groupe pour indquer des infos globales à votre sous-état", MsgFont, MsgBrush, r, Strf)
                                End Using

                            End If

                        Next

                    End If
                    ' During a section drag, the row under YSectionDragDrop gets a marker unless
                    ' it is the dragged section itself. The threshold is Y + (H + MidH)/2; for
                    ' example, Y=100, H=20 and height 40 at zoom 2 give MidH=80 and a threshold of
                    ' 150. Above it the OnTop icon shows, otherwise OnBottom.
                    If SectionDragDrop IsNot Nothing And YSectionDragDrop >= 0 Then
                        Dim drEndByY As DataRow = GetSectionDrByY(YSectionDragDrop, True)
                        If SectionDragDrop IsNot drEndByY("ELT") Then
                            Dim MidH As Decimal = GetAttribute(CType(drEndByY("ELT"), XmlElement), "height", True) * _Zoom
                            If YSectionDragDrop < CObj(drEndByY("Y")) + CObj(drEndByY("H") + MidH) / 2 Then
                                e.Graphics.DrawImage(My.Resources.OnTop, New Point(_Hrl + 20, drEndByY("Y") + _HeightSectionTitle))
                            Else
                                e.Graphics.DrawImage(My.Resources.OnBottom, New Point(_Hrl + 20, CObj(drEndByY("Y")) + drEndByY("H") + MidH - My.Resources.OnBottom.Height))
                            End If
                        End If
                    End If

                Else

                    ' In preview, drawing is scaled by _Zoom2 and the control is resized from
                    ' OWidth and OHeight.
                    e.Graphics.ScaleTransform(_Zoom2, _Zoom2)
                    Width = Convert.ToInt32(OWidth * _Zoom2)
                    Height = Convert.ToInt32(OHeight * _Zoom2)
                    PaintAllObjects(e.Graphics)
                End If
                ' The flag is cleared on success here and on any exception in the Catch, so later
                ' paints can run.
                _StopRedraw = False
                ' The page total is read from the PAGE column of the last row, so it assumes rows
                ' are in page order.
                PolyStatusInfos("Page N° " & CurrentPage.ToString & If(Dt.Rows.Count > 0, "/" & Dt.Rows(Dt.Rows.Count - 1).Item("PAGE").ToString, ""), Nothing)

            Catch ex As Exception
                _StopRedraw = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Recursively turns the children of a report element into Dt rows, advancing the shared _y
    ''' cursor. A section gets a title row at _y, its children are processed below it, and then _y
    ''' moves by its zoomed "height". Container sections (headers, footers, details, group) skip
    ''' that last step, because their nested sections have already advanced _y.
    ''' </summary>
    Private Sub ScrutXml(Elt As XmlElement, g As Graphics)

        For i As Integer = 0 To Elt.ChildNodes.Count - 1
            ' Only element nodes are processed. Text and comment children are ignored.
            If Elt.ChildNodes(i).GetType Is GetType(XmlElement) Then
                Dim ElY As XmlElement = CType(Elt.ChildNodes(i), XmlElement)
                ' A missing or zero "plan" becomes 1 and is passed as the layer value. Section
                ' title rows use -10 instead.
                Dim plan As Integer = GetAttribute(ElY, "plan", True)
                If plan = 0 Then
                    plan = 1
                End If

                Select Case ElY.Name
                    Case "group", "header", "detail", "footer", "pageheader", "pagefooter", "headers", "details", "footers"
                        ' The title row spans the control width minus the _Ps margin, and its
                        ' height is _HeightSectionTitle.
                        Dim rd As RectangleF = New Rectangle(0, _y, Width - _Ps, _HeightSectionTitle)

                        LoadInDt21(ElY, rd, -10, Nothing, PrMain, False, 0, 0, 0, 0)
                        _y += rd.Height
                        ScrutXml(ElY, g)

                        If {"headers", "footers", "details", "group"}.Contains(ElY.Name) Then
                            Continue For
                        End If
                        _y += GetAttribute(ElY, "height", True) * _Zoom

                    Case "cell", "image", "chart"

                        Dim rd As RectangleF = GetCellRect(ElY, Nothing)
                        ' Images pass a loaded image as the row payload. Cells and charts pass
                        ' their inner XML after GetValidXml.
                        LoadInDt21(ElY, rd, plan, If(ElY.Name = "image", GetImageFromElement(ElY, PrMain), GetValidXml(ElY.InnerXml)), PrMain, False, 0, 0, 0, 0)
                    Case "drawing"
                        Dim rd As RectangleF = GetCellRect(ElY, Nothing)
                        LoadInDt21(ElY, rd, plan, My.Resources.Dessin, PrMain, False, 0, 0, 0, 0)
                    Case "line", "rectangle", "subreport", "polygrid"
                        ' Coordinates come from the attributes, scaled by zoom and offset by the
                        ' current section top. For example, left 10, top 5, width 30, height 4,
                        ' zoom 2 and _y=100 give SP (20,110) and EP (80,118). The rectangle is
                        ' then _Vrl+20, 110, 60, 8.
                        Dim SP As New Point(GetAttribute(ElY, "left", True) * _Zoom, _y + GetAttribute(ElY, "top", True) * _Zoom)
                        Dim EP As New Point((GetAttribute(ElY, "left", True) + GetAttribute(ElY, "width", True)) * _Zoom, _y + (GetAttribute(ElY, "top", True) + GetAttribute(ElY, "height", True)) * _Zoom)
                        Dim rd As RectangleF = New Rectangle(_Vrl + SP.X, SP.Y, EP.X - SP.X, EP.Y - SP.Y)
                        ' The element keeps its grid from one paint to the next, so its child control is not replaced.
                        Dim PG As PolyGrid = If(ElY.Name <> "polygrid", Nothing, If(Controls.OfType(Of PolyGrid).FirstOrDefault(Function(c) c.Tag Is ElY), New PolyGrid With {.Tag = ElY}))
                        ' A found or new grid is sized to the rectangle, linked back to this
                        ' control, loaded from the element, and stored as the row payload.
                        If PG IsNot Nothing Then
                            PG.Width = rd.Width
                            PG.Height = rd.Height
                            PG.PRBCreate = Me
                            LoadPg(ElY, PG, PrMain)
                        End If
                        LoadInDt21(ElY, rd, plan, PG, PrMain, False, 0, 0, 0, 0)
                End Select

            End If
        Next
    End Sub

End Class
