' Paints the report surface onto a Graphics object and writes grid column widths back into the
' report XML. PaintAllObjects reads layout rows from Dt, where each row holds the XML element, its
' position and size, colours, font, padding and value, and draws each one according to the element
' name. In design mode (Create) it draws every row, adds section band strips and titles, and hosts
' grids as live child controls. Otherwise it draws only rows whose PAGE equals CurrentPage, filled
' with their values. Each rotated draw is wrapped by RotationGraphic and ReinitTransform so that
' the rotation does not carry over to the next element.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core
Imports System.Xml
Imports SQPZFunctions
Partial Public Class PolyReportBuild
    Inherits UserControl

#Region "Déclarations"

#End Region
#Region "Zoom"
#End Region

#Region "Dessin du Design"

    ''' <summary>
    ''' Works in up to four passes: it disposes grids that are no longer laid out, paints the
    ''' section strips in design mode, paints every element row, and finally draws a resize guide
    ''' for the section being resized. An exception in one row is swallowed, so the remaining rows
    ''' still paint.
    ''' </summary>
    Private Sub PaintAllObjects(ByVal g As Graphics)
        Dim RedimRect As RectangleF
        ' Walks backwards because Dispose removes the control. A grid whose element is no longer
        ' laid out is disposed; design mode adds the others once as child controls further down.
        For r As Int16 = CType(Me.Controls.Count - 1, Int16) To 0 Step -1
            If Me.Controls(r).GetType() Is GetType(PolyGrid) AndAlso Not Dt.Rows.Cast(Of DataRow).Any(Function(d) d("VALUE") Is Me.Controls(r)) Then Me.Controls(r).Dispose()
        Next
        Dim BrBl As SolidBrush = _BrBl
        ' Stays zero unless the band for _RedimSectionElt is found and has a positive rounded
        ' height, and only then is the guide at the end drawn.
        Dim RedimHeight As Decimal
        Dim Rct As RectangleF
        If Create Then
            ' Inside this branch Create is true, so the filter is empty and all rows are read,
            ' ordered by PLAN descending.
            For Each DrB As DataRow In Dt.Select(If(Create, "", " PAGE = " & CurrentPage.ToString), "PLAN DESC")
                Dim x As XmlElement = DrB!ELT
                If {"header", "detail", "footer", "pageheader", "pagefooter"}.Contains(x.Name) Then
                    Rct = New Rectangle(DrB!X, DrB!Y, DrB!W, DrB!H)
                    ' The strip starts just below the band row's own rectangle and spans from _Vrl
                    ' to the width minus _Ps. Its height is the XML height times _Zoom: for a band
                    ' at Y 40 with H 20, height 100 and zoom 1.5, the strip has top 60 and height
                    ' 150.
                    Dim rx As RectangleF = New Rectangle(_Vrl, Rct.Top + Rct.Height, Me.Width - _Vrl - _Ps, GetAttribute(x, "height", True) * _Zoom)
                    g.FillRectangle(New SolidBrush(GetColor(x.GetAttribute("backcolor"), Color.White)), rx)
                    If x.Name = "detail" Then
                        Dim ColWidth As Decimal = GetAttribute(x.ParentNode, "columnwidth", True)
                        ' When the parent has a positive columnwidth, the area past that width is
                        ' shaded. For example, columnwidth 200 at zoom 0.5 leaves the first 100
                        ' pixels in the band colour and greys the rest.
                        If ColWidth > 0 Then
                            ColWidth *= _Zoom
                            g.FillRectangle(New SolidBrush(Color.LightSlateGray), New Rectangle(rx.Left + ColWidth, rx.Top, rx.Width - ColWidth, rx.Height))
                        End If
                    End If
                    If _RedimSectionElt Is x Then
                        ' Formatting and converting back rounds the height to a whole number, or
                        ' to tenths while Ctrl is held: 12.46 becomes 12, or 12.5 with Ctrl.
                        RedimHeight = Format(GetAttribute(_RedimSectionElt, "height", True), If(My.Computer.Keyboard.CtrlKeyDown, "0.0", "0"))
                        RedimRect = rx
                    End If
                End If
            Next
        End If
        ' Rows are painted in this order, so a later row covers an earlier one and elements with a
        ' lower PLAN end up on top.
        For Each DrB As DataRow In Dt.Select(If(Create, "", "PAGE = " & CurrentPage.ToString), "PLAN DESC, Y, X")
            Try
                Dim elt As XmlElement = DrB("ELT")
                ' Hardx and Hardy shift every element, and the line case subtracts them again
                ' before passing coordinates to PaintOneBorder.
                Dim rect As New RectangleF(DrB!X + Hardx, DrB!Y + Hardy, DrB!W, DrB!H)
                Dim Rotation As Decimal = GetAttribute(elt, "rotation", True)

                ' A line is drawn even with zero width or height, as a purely horizontal or
                ' vertical line needs, while any other element with both W and H at zero is
                ' skipped.
                If elt.Name = "line" Or (elt.Name <> "line" And (DrB("H") > 0 Or DrB("W") > 0)) Then
                    Select Case elt.Name
                        Case "group", "header", "detail", "footer", "pageheader", "pagefooter", "headers", "details", "footers"
                            g.FillRectangle(New SolidBrush(If(Create, DrB!BACKCOLOR, GetColor(elt.GetAttribute("backcolor"), Color.White))), rect)
                            If Create Then g.DrawString(GetLibSectionTitle(elt), DrB!FONT, New SolidBrush(DrB!FORECOLOR), rect, _STFormatSection)
                        Case "cell"
                            DrawForme(elt, g, rect, DrB!BACKCOLOR, Rotation)
                            If Not Create Then
                                'barre de progression
                                Dim prg As String = "__ProgressBar__" + elt.InnerText.Replace("{", "").Replace("}", "")
                                Dim Dr As DataRow = DrB!DR
                                If Dr.Table.Columns.Contains(prg) Then
                                    Dim p = SQPZFunctions.General.Isnull(Dr(prg), 0)
                                    If p > 0 Then
                                        g.FillRectangle(New SolidBrush(Color.YellowGreen), New RectangleF(rect.Left, rect.Top, rect.Width * Dr(prg), rect.Height))
                                    End If
                                End If
                            End If
                            Dim Sleectd As Boolean = False
                            ' A preview cell at 96 DPI that contains the StartMenu point (edges
                            ' included) is repainted light blue, and Sleectd carries that state to
                            ' the RTF background below.
                            If Not Create And StartMenu <> Nothing And g.DpiX = 96 AndAlso
                                rect.Left <= StartMenu.X And rect.Left + rect.Width >= StartMenu.X And
                                rect.Top <= StartMenu.Y And rect.Top + rect.Height >= StartMenu.Y Then
                                DrawForme(elt, g, rect, Color.LightBlue, Rotation)
                                Sleectd = True
                            End If
                            If Create Then g.DrawRectangle(Pens.LightGray, New Rectangle(rect.Left, rect.Top, rect.Width, rect.Height))
                            Dim VAL = DrB("VALUE")
                            If VAL IsNot Nothing And VAL IsNot DBNull.Value Then
                                ' Boolean cells draw only a framed box, crossed by both diagonals
                                ' when the value is "1".
                                If DrB("BOOLEAN_VALUE") Then
                                    Dim p As New Pen(New SolidBrush(DrB!FORECOLOR))
                                    g.DrawRectangle(p, New Rectangle(rect.X, rect.Y, rect.Width, rect.Height))
                                    If VAL = "1" Then
                                        g.DrawLine(p, rect.X, rect.Y, rect.X + rect.Width, rect.Y + rect.Height)
                                        g.DrawLine(p, rect.X, rect.Y + rect.Height, rect.X + rect.Width, rect.Y)
                                    End If
                                Else
                                    Dim qrc As String = elt.GetAttribute("qrcode")
                                    ' When the qrcode attribute is "true", the value is replaced
                                    ' by a QR bitmap sized to the row's W and H, and an empty
                                    ' value encodes a fixed default text instead.
                                    If qrc = "true" Then VAL = GetQrCode(If(VAL = Nothing, "www.editeur-logiciel.example", VAL), DrB!W, DrB!H)
                                    If VAL IsNot Nothing Then
                                        If VAL.GetType Is GetType(Bitmap) Then
                                            RotationGraphic(g, Rotation, rect)
                                            g.DrawImage(VAL, rect)
                                            ReinitTransform(g)

                                        Else
                                            ' Text that begins with the RTF header is rendered
                                            ' through RTBP, and any other text goes through
                                            ' DrawString.
                                            If VAL.StartsWith("{\rtf1") Then
                                                Try
                                                    ' A transparent row background becomes white because
                                                    ' RTBP needs a solid colour, and the fallback is
                                                    ' also white if the colour cast fails.
                                                    RTBP.BackColor = If(Sleectd = False, If(CType(DrB!BACKCOLOR, Color) = Color.Transparent, Color.White, DrB!BACKCOLOR), System.Drawing.Color.LightBlue)
                                                Catch
                                                    RTBP.BackColor = Color.White
                                                End Try
                                                ' The RTF zoom is _Zoom2 when DpiX is under 100 and
                                                ' 0.97 otherwise. The padded target rectangle is
                                                ' scaled by _Zoom2 only outside design mode: with
                                                ' left 10, PADL 2 and _Zoom2 1.5, the left edge is
                                                ' 18.
                                                RTBP.PrintRTF(RTBP.GetRTFZoom(VAL, If(g.DpiX < 100, _Zoom2, 0.97)), g, New Rectangle((rect.Left + DrB!PADL) * If(Create, 1, _Zoom2), (rect.Top + DrB!PADT) * If(Create, 1, _Zoom2), (rect.Width - DrB!PADL - DrB!PADR) * If(Create, 1, _Zoom2), (rect.Height - DrB!PADT - DrB!PADB) * If(Create, 1, _Zoom2)), False)
                                            Else
                                                SetCellAlignment(elt, _STFormatCell)
                                                Dim Font As Font = DrB!FONT
                                                ' Above 100 DPI the font is shrunk by 4%. A fresh
                                                ' Font is built so that the row's own font is never
                                                ' changed, and only this copy is disposed.
                                                Font = New Font(Font.FontFamily, Font.Size * If(g.DpiX < 100, 1, 0.96F), Font.Style)
                                                RotationGraphic(g, Rotation, rect)
                                                g.DrawString(VAL, Font, New SolidBrush(DrB!FORECOLOR), New RectangleF(rect.Left + DrB!PADL, rect.Top + DrB!PADT, rect.Width - DrB!PADL - DrB!PADR, rect.Height - DrB!PADT - DrB!PADB), _STFormatCell)
                                                ReinitTransform(g)
                                                Font.Dispose()
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            PaintBorder(DrB, g, Rotation)
                        Case "image"
                            ' Continue For also skips PaintBorder, so a null image gets no border.
                            If IsDBNull(DrB("VALUE")) Then Continue For
                            Try
                                Dim img As Image = DrB("VALUE")
                                RotationGraphic(g, Rotation, rect)
                                g.DrawImage(img, rect)
                                ReinitTransform(g)
                            Catch ex As Exception
                                ' The transform is reset here as well, so a failed DrawImage does
                                ' not leave the rotation applied to later elements.
                                ReinitTransform(g)
                            End Try
                            PaintBorder(DrB, g, Rotation)

                        Case "drawing"
                            ' In design mode the drawing is painted with no value.
                            PaintDrawing(If(Create, Nothing, DrB("VALUE")), rect, g, Rotation)
                            PaintBorder(DrB, g, Rotation)
                        Case "chart"
                            ' In design mode the chart is drawn from its definition, while the
                            ' preview draws the stored image, ignores any failure and still resets
                            ' the transform.
                            If Create Then
                                DrawChart(DrB, g)
                            Else
                                RotationGraphic(g, Rotation, rect)
                                Try
                                    g.DrawImage(DrB("VALUE"), rect)
                                Catch
                                End Try
                                ReinitTransform(g)
                            End If
                            PaintBorder(DrB, g, Rotation)
                        Case "line", "rectangle", "subreport"
                            If elt.Name = "line" Then
                                PaintOneBorder(DrB, "border-left", g, rect.Left - Hardx, rect.Top - Hardy, rect.Left + rect.Width - Hardx, rect.Top + rect.Height - Hardy, Nothing, Rotation)
                            Else
                                ' A rectangle is always filled with its backcolor attribute, which
                                ' defaults to transparent, while a subreport is filled only in
                                ' design mode.
                                If elt.Name <> "subreport" Or Create Then g.FillRectangle(New SolidBrush(GetColor(GetAttribute(elt, "backcolor", False), Color.Transparent)), rect)
                                If Create Then
                                    RotationGraphic(g, Rotation, rect)
                                    If GetAttribute(elt, "forme", False) = "ellipse" Then
                                        g.DrawEllipse(Pens.LightGray, New Rectangle(rect.Left, rect.Top, rect.Width, rect.Height))
                                    Else
                                        g.DrawRectangle(Pens.LightGray, New Rectangle(rect.Left, rect.Top, rect.Width, rect.Height))
                                    End If
                                    ReinitTransform(g)
                                End If
                                PaintBorder(DrB, g, Rotation)
                            End If
                            If Create And elt.Name = "subreport" Then g.DrawString("Sous-Etat " + elt.GetAttribute("reportname"), New Font("Arial", 16), New SolidBrush(Color.Tan), rect, New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
                        Case "polygrid"
                            ' For grids, VALUE holds the PolyGrid control itself. Its colours are
                            ' taken from the attributes on every paint, and the title border
                            ' reuses the cell border colour.
                            Dim df As PolyGrid = DrB!VALUE
                            df.PDefaultBackColorPolymoprhe = GetColor(elt.GetAttribute("backcolor"), Color.White)
                            df.PDefaultBackColorTitleColumn = GetColor(elt.GetAttribute("backcolor2"), DefaultBackColorTitleColumn)
                            df.PDefaultBorderLineColorCell = GetColor(elt.GetAttribute("backcolor3"), DefaultBorderLineColorCell)
                            df.PDefaultBorderLineColorTitle = df.PDefaultBorderLineColorCell
                            df.PDefaultFontColorTitleColumn = GetColor(elt.GetAttribute("forecolor"), DefaultFontColorTitleColumn)
                            df.CurrentCell = Nothing
                            ' In design mode the grid is a live child control placed over rect.
                            ' The loop at the top disposes it once its element is gone.
                            If Create Then
                                g.DrawRectangle(Pens.LightGray, New Rectangle(rect.Left, rect.Top, rect.Width, rect.Height))
                                df.Left = rect.Left
                                df.Top = rect.Top
                                df.Width = rect.Width
                                df.Height = rect.Height
                                ' The Parent check means the grid is added to Controls only once,
                                ' however often the surface repaints.
                                If df.Parent IsNot Me Then Me.Controls.Add(df)
                                df.Visible = True
                            Else
                                If df.CurrentDt Is Nothing Then g.DrawString("Grille de données vide", New Font("Arial", 16), New SolidBrush(Color.Tan), rect, New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
                                df.Left = rect.Left
                                df.Top = rect.Top
                                df.Width = rect.Width
                                df.Height = rect.Height
                                ' In preview the grid is placed over rect and then painted onto g
                                ' through RefreshPolyGrid at _Zoom2, because Create is false on
                                ' this branch.
                                RefreshPolyGrid(df, g, True, rect.X, rect.Y, If(Create, 1, _Zoom2), IIf(Create, 1, _Zoom2))
                            End If

                            PaintBorder(DrB, g, Rotation)

                        Case Else
                    End Select
                End If
            Catch ex As Exception
            End Try
        Next
        ' The guide runs vertically through the horizontal centre of the resized section's strip,
        ' from its top to its bottom.
        If RedimHeight > 0 Then PaintDimVertical(g, (RedimRect.Left + RedimRect.Width / 2), RedimRect.Top, RedimRect.Bottom)
    End Sub

    ''' <summary>
    ''' Applies only when the current element is a polygrid. The widths of the visible columns are
    ''' divided by the grid Zoom, rounded with CInt and joined by semicolons, so widths 150 and 75
    ''' at zoom 1.5 give "100;50". When no column is visible, nothing changes.
    ''' </summary>
    Public Sub SetColumnWidth(Pg As PolyGrid)
        Dim x As XmlElement = CurrentElement()
        If x Is Nothing Then Exit Sub
        If x.Name = "polygrid" Then
            Dim s As String = ""
            For Each cel In Pg.Columns
                If cel.Hidden = False Then s += CInt(cel.Width / Pg.Zoom).ToString + ";"
            Next
            If s = "" Then Exit Sub
            ' Removes the trailing semicolon left by the loop.
            s = s.Substring(0, s.Length - 1)
            ' The undo snapshot is pushed before the attribute changes, so undo restores the
            ' previous widths, and ObjectSelection is raised afterwards with the updated element.
            PushUndo()
            x.SetAttribute("columnswidth", s.ToString.ToLower)
            RaiseEvent ObjectSelection(x)
        End If
    End Sub


#End Region

End Class
