' Stand-in for System.Windows.Forms.DataVisualization.Charting.Chart and the elements it holds (Mono's assembly
' throws NotImplementedException on ChartAreas.Add, Series.Add and SaveImage). Only the members the program calls;
' the series are drawn plainly with GDI+ (columns, bars, lines, areas, points, pies).
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.IO

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class ChartNamedElement
        Public Property Name As String = ""
    End Class

    Public Class ChartNamedElementCollection(Of T As {ChartNamedElement, New})
        Implements IEnumerable(Of T)
        Private ReadOnly Items As New List(Of T)

        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return Items(index)
            End Get
        End Property
        Default Public ReadOnly Property Item(name As String) As T
            Get
                ' A name that no element has gives Nothing here, while the library's collection
                ' throws an ArgumentException for it.
                Return Items.FirstOrDefault(Function(i) i.Name = name)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Function Add(name As String) As T
            If Items.Any(Function(i) i.Name = name) Then Throw New ArgumentException("Un élément nommé '" & name & "' existe déjà.")
            Dim e As New T With {.Name = name}
            Items.Add(e)
            Return e
        End Function
        Public Sub Add(item As T)
            Items.Add(item)
        End Sub
        Public Sub Clear()
            Items.Clear()
        End Sub
        Public Sub RemoveAt(index As Integer)
            Items.RemoveAt(index)
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class Axis
        Public Property Title As String = ""
        Public Property TitleFont As Font = New Font("Arial", 9)
        Public Property TitleForeColor As Color = Color.Black
        Public Property Interval As Double
    End Class

    Public Class ChartArea3DStyle
        ''' <summary>
        ''' Enable3D is only stored: Render always draws flat, where the library draws the area in
        ''' 3D.
        ''' </summary>
        Public Property Enable3D As Boolean
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement
        Public Property AxisX As New Axis
        Public Property AxisY As New Axis
        Public Property Area3DStyle As New ChartArea3DStyle
    End Class

    Public Class Legend
        Inherits ChartNamedElement
        Public Property DockedToChartArea As String = ""
    End Class

    Public Class ElementPosition
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single
    End Class

    Public Class Title
        Inherits ChartNamedElement
        Public Property Text As String = ""
        Public Property Font As Font = New Font("Arial", 12)
        Public Property ForeColor As Color = Color.Black
        Public Property DockedToChartArea As String = ""
        Public Property Alignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property Position As New ElementPosition
    End Class
    Public Class HitTestResult
        Public Property ChartElementType As ChartElementType
        Public Property [Object] As Object
    End Class

    Public Class DataPoint
        Public Property AxisLabel As String = ""
        Public Property YValues As Double()
    End Class

    Public Class DataPointCollection
        Inherits List(Of DataPoint)
        Public Overloads Function AddXY(xValue As Object, yValue As Object) As Integer
            ' The x value only ever becomes label text, whereas the library keeps a numeric x as
            ' the point's XValue.
            Add(New DataPoint With {.AxisLabel = If(xValue Is Nothing, "", xValue.ToString), .YValues = {ToDouble(yValue)}})
            Return Count - 1
        End Function
        Public Overloads Function AddY(ParamArray yValue() As Object) As Integer
            Add(New DataPoint With {.AxisLabel = (Count + 1).ToString, .YValues = yValue.Select(Function(v) ToDouble(v)).ToArray})
            Return Count - 1
        End Function
        Private Shared Function ToDouble(v As Object) As Double
            Dim d As Double
            If v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso Double.TryParse(v.ToString, d) Then Return d
            Return 0
        End Function
    End Class

    Public Class Series
        Inherits ChartNamedElement
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property Color As Color = Color.Empty
        Public Property IsValueShownAsLabel As Boolean
        ''' <summary>
        ''' BackGradientStyle and BackHatchStyle are only stored: Render fills every shape with a
        ''' plain color, while the library draws gradients and hatching.
        ''' </summary>
        Public Property BackGradientStyle As GradientStyle
        Public Property BackHatchStyle As ChartHatchStyle
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    Public Class PrintingManager
        Private ReadOnly Owner As Chart
        Private ReadOnly Doc As New PrintDocument
        Friend Sub New(c As Chart)
            Owner = c
            ' Drawn into a bitmap of the margins' size (1/100 inch units), then on the page: Mono places text on the
            ' printer's Graphics in points whatever its page unit.
            AddHandler Doc.PrintPage, Sub(s, e)
                                          Using b As New Bitmap(e.MarginBounds.Width, e.MarginBounds.Height), g = Graphics.FromImage(b)
                                              Owner.Render(g, New Rectangle(0, 0, b.Width, b.Height))
                                              e.Graphics.DrawImage(b, e.MarginBounds)
                                          End Using
                                      End Sub
        End Sub
        Public Sub PageSetup()
            Using d As New PageSetupDialog With {.Document = Doc}
                d.ShowDialog()
            End Using
        End Sub
        Public Sub Print(showPrintDialog As Boolean)
            If showPrintDialog Then
                Using d As New PrintDialog With {.Document = Doc}
                    If d.ShowDialog() <> DialogResult.OK Then Exit Sub
                End Using
            End If
            Doc.Print()
        End Sub
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property ChartAreas As New ChartNamedElementCollection(Of ChartArea)
        Public ReadOnly Property Legends As New ChartNamedElementCollection(Of Legend)
        Public ReadOnly Property Series As New ChartNamedElementCollection(Of Series)
        Public ReadOnly Property Titles As New ChartNamedElementCollection(Of Title)
        Public Property Palette As ChartColorPalette
        Public Property BackGradientStyle As GradientStyle
        Public ReadOnly Property Printing As PrintingManager

        Private Shared ReadOnly Colors As Color() = {Color.SteelBlue, Color.DarkOrange, Color.SeaGreen, Color.Firebrick,
            Color.MediumPurple, Color.Goldenrod, Color.CadetBlue, Color.Sienna, Color.OliveDrab, Color.HotPink}

        Public Sub New()
            Printing = New PrintingManager(Me)
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        Public Overloads Sub SaveImage(stream As Stream, format As ChartImageFormat)
            Using b As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
                Using g = Graphics.FromImage(b)
                    Render(g, New Rectangle(0, 0, b.Width, b.Height))
                End Using
                b.Save(stream, If(format = ChartImageFormat.Png, ImageFormat.Png, If(format = ChartImageFormat.Bmp, ImageFormat.Bmp, ImageFormat.Jpeg)))
            End Using
        End Sub
        Public Overloads Sub SaveImage(fileName As String, format As ChartImageFormat)
            Using f As New FileStream(fileName, FileMode.Create)
                SaveImage(f, format)
            End Using
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Render(e.Graphics, ClientRectangle)
        End Sub

        ' A title is hit inside the rectangle where Render last drew it.
        Public Function HitTest(x As Integer, y As Integer) As HitTestResult
            ' Only titles are ever found here. Points, legends, axes and the plot area all give
            ' ChartElementType.Nothing, unlike the library.
            Dim t = Titles.FirstOrDefault(Function(i) i.Position.X <= x AndAlso x <= i.Position.X + i.Position.Width AndAlso i.Position.Y <= y AndAlso y <= i.Position.Y + i.Position.Height)
            Return New HitTestResult With {.ChartElementType = If(t Is Nothing, ChartElementType.Nothing, ChartElementType.Title), .Object = t}
        End Function

        Private Function SeriesColor(s As Series, i As Integer) As Color
            If s.Color <> Color.Empty Then Return s.Color
            Dim c = Colors(i Mod Colors.Length)
            ' Grayscale is the only palette that changes anything, by graying the fixed color
            ' list. The library gives every palette its own set of colors.
            If Palette = ChartColorPalette.Grayscale Then Dim v = CInt(c.GetBrightness * 255) : c = Color.FromArgb(v, v, v)
            Return c
        End Function

        Friend Sub Render(g As Graphics, r As Rectangle)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.FillRectangle(New SolidBrush(BackColor), r)
            Dim top = r.Top + 4
            For Each t In Titles
                If t.Text = "" Then Continue For
                Dim sz = g.MeasureString(t.Text, t.Font, r.Width)
                Dim x = If(t.Alignment = ContentAlignment.TopLeft, r.Left + 4, r.Left + (r.Width - sz.Width) / 2)
                g.DrawString(t.Text, t.Font, New SolidBrush(t.ForeColor), x, top)
                ' Position receives the pixel rectangle of the drawn title, whereas the library's
                ' ElementPosition is in percent of the chart's size.
                t.Position = New ElementPosition With {.X = x, .Y = top, .Width = sz.Width, .Height = sz.Height}
                top += CInt(sz.Height) + 2
            Next
            Dim drawn = Series.Where(Function(s) s.Points.Count > 0).ToList
            ' Legend on the right: a swatch and the name of each series.
            Dim lf As New Font("Arial", 8)
            Dim lw = If(drawn.Count = 0, 0, CInt(drawn.Max(Function(s) g.MeasureString(s.Name, lf).Width)) + 24)
            For i = 0 To drawn.Count - 1
                g.FillRectangle(New SolidBrush(SeriesColor(drawn(i), i)), r.Right - lw, top + i * 14 + 2, 10, 10)
                g.DrawString(drawn(i).Name, lf, Brushes.Black, r.Right - lw + 14, top + i * 14)
            Next
            ' Only the first chart area is used, and every series is drawn in it whatever its
            ' ChartArea name says, whereas the library gives each area its own plot.
            Dim area = If(ChartAreas.Count > 0, ChartAreas(0), New ChartArea)
            Dim plot As New Rectangle(r.Left + 40, top + 4, r.Width - 52 - lw, r.Bottom - top - 40)
            If area.AxisY.Title <> "" Then g.DrawString(area.AxisY.Title, area.AxisY.TitleFont, New SolidBrush(area.AxisY.TitleForeColor), r.Left + 2, top + 4)
            If area.AxisX.Title <> "" Then g.DrawString(area.AxisX.Title, area.AxisX.TitleFont, New SolidBrush(area.AxisX.TitleForeColor), plot.Left + plot.Width / 2, plot.Bottom + 16)
            If plot.Width < 10 Or plot.Height < 10 Or drawn.Count = 0 Then Exit Sub
            Dim type = drawn(0).ChartType
            ' When the first series is of a pie type, only that series is drawn, and funnels and
            ' pyramids come out as pies. The library draws those two as stacked slices.
            If type = SeriesChartType.Pie Or type = SeriesChartType.Doughnut Or type = SeriesChartType.Funnel Or type = SeriesChartType.Pyramid Then
                DrawPie(g, drawn(0), plot, lf)
                Exit Sub
            End If
            Dim max = Math.Max(0, drawn.Max(Function(s) s.Points.Max(Function(p) p.YValues(0))))
            Dim min = Math.Min(0, drawn.Min(Function(s) s.Points.Min(Function(p) p.YValues(0))))
            If max = min Then max = min + 1
            Dim horizontal = type = SeriesChartType.Bar Or type = SeriesChartType.StackedBar Or type = SeriesChartType.StackedBar100 Or type = SeriesChartType.RangeBar
            g.DrawLine(Pens.Gray, plot.Left, plot.Top, plot.Left, plot.Bottom)
            g.DrawLine(Pens.Gray, plot.Left, plot.Bottom, plot.Right, plot.Bottom)
            Dim n = drawn.Max(Function(s) s.Points.Count)
            Dim slot = If(horizontal, plot.Height, plot.Width) / CSng(n)
            For i = 0 To n - 1
                Dim lbl = drawn(0).Points(Math.Min(i, drawn(0).Points.Count - 1)).AxisLabel
                If horizontal Then g.DrawString(lbl, lf, Brushes.Black, r.Left + 2, plot.Bottom - (i + 0.5F) * slot - 6) Else g.DrawString(lbl, lf, Brushes.Black, plot.Left + i * slot, plot.Bottom + 2)
            Next
            For si = 0 To drawn.Count - 1
                Dim s = drawn(si)
                Dim c = SeriesColor(s, si)
                Dim pts As New List(Of PointF)
                For i = 0 To s.Points.Count - 1
                    Dim v = s.Points(i).YValues(0)
                    Dim f = CSng((v - min) / (max - min))
                    Dim f0 = CSng((0 - min) / (max - min))
                    Dim lp As PointF
                    Select Case s.ChartType
                        ' Stacked types are not stacked, spline and step lines become straight
                        ' segments, and radar and polar points lie along the category axis, unlike
                        ' in the library.
                        Case SeriesChartType.Line, SeriesChartType.Spline, SeriesChartType.StepLine, SeriesChartType.FastLine, SeriesChartType.Point, SeriesChartType.FastPoint, SeriesChartType.Bubble,
                             SeriesChartType.Area, SeriesChartType.SplineArea, SeriesChartType.StackedArea, SeriesChartType.StackedArea100, SeriesChartType.Radar, SeriesChartType.Polar
                            lp = New PointF(plot.Left + (i + 0.5F) * slot, plot.Bottom - f * plot.Height)
                            pts.Add(lp)
                        Case Else
                            Dim w = slot * 0.8F / drawn.Count
                            Dim rc As RectangleF
                            If horizontal Then
                                Dim x0 = plot.Left + Math.Min(f, f0) * plot.Width
                                rc = New RectangleF(x0, plot.Bottom - (i + 0.9F) * slot + si * w, Math.Abs(f - f0) * plot.Width, w)
                                lp = New PointF(rc.Right + 2, rc.Top)
                            Else
                                Dim y0 = plot.Bottom - Math.Max(f, f0) * plot.Height
                                rc = New RectangleF(plot.Left + (i + 0.1F) * slot + si * w, y0, w, Math.Abs(f - f0) * plot.Height)
                                lp = New PointF(rc.Left, rc.Top - 12)
                            End If
                            g.FillRectangle(New SolidBrush(c), rc)
                    End Select
                    If s.IsValueShownAsLabel Then g.DrawString(v.ToString, lf, Brushes.Black, lp)
                Next
                If pts.Count > 0 Then
                    Select Case s.ChartType
                        Case SeriesChartType.Point, SeriesChartType.FastPoint, SeriesChartType.Bubble
                            For Each p In pts : g.FillEllipse(New SolidBrush(c), p.X - 4, p.Y - 4, 8, 8) : Next
                        Case SeriesChartType.Area, SeriesChartType.SplineArea, SeriesChartType.StackedArea, SeriesChartType.StackedArea100
                            pts.Insert(0, New PointF(pts(0).X, plot.Bottom))
                            pts.Add(New PointF(pts(pts.Count - 1).X, plot.Bottom))
                            g.FillPolygon(New SolidBrush(Color.FromArgb(180, c)), pts.ToArray)
                        Case Else
                            If pts.Count > 1 Then g.DrawLines(New Pen(c, 2), pts.ToArray) Else g.FillEllipse(New SolidBrush(c), pts(0).X - 3, pts(0).Y - 3, 6, 6)
                    End Select
                End If
            Next
        End Sub

        Private Sub DrawPie(g As Graphics, s As Series, plot As Rectangle, lf As Font)
            Dim total = s.Points.Sum(Function(p) Math.Abs(p.YValues(0)))
            If total = 0 Then Exit Sub
            Dim d = Math.Min(plot.Width, plot.Height)
            Dim rc As New Rectangle(plot.Left + (plot.Width - d) \ 2, plot.Top + (plot.Height - d) \ 2, d, d)
            Dim start As Single = -90
            For i = 0 To s.Points.Count - 1
                Dim sweep = CSng(Math.Abs(s.Points(i).YValues(0)) / total * 360)
                ' Slices always take the fixed color list and ignore Series.Color and Palette,
                ' both of which the library applies to pie points.
                g.FillPie(New SolidBrush(Colors(i Mod Colors.Length)), rc, start, sweep)
                Dim a = (start + sweep / 2) * Math.PI / 180
                Dim lbl = s.Points(i).AxisLabel & If(s.IsValueShownAsLabel, " " & s.Points(i).YValues(0).ToString, "")
                g.DrawString(lbl, lf, Brushes.Black, CSng(rc.Left + d / 2 + Math.Cos(a) * d / 3), CSng(rc.Top + d / 2 + Math.Sin(a) * d / 3))
                start += sweep
            Next
            If s.ChartType = SeriesChartType.Doughnut Then g.FillEllipse(New SolidBrush(BackColor), rc.Left + d \ 4, rc.Top + d \ 4, d \ 2, d \ 2)
        End Sub
    End Class

End Namespace
