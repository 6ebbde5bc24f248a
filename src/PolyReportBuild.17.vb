Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Xml
Imports SQPZFunctions

Partial Public Class PolyReportBuild
    Inherits UserControl

    ''' <summary>
    ''' Half the side of a resize handle: each handle is an 8 × 8 px square centred on its point.
    ''' </summary>
    Private Const _HandleSize As Integer = 4
    ''' <summary>
    ''' OuterXml of the last copied section. It stays empty until a copy, and paste is enabled only
    ''' when it is not empty.
    ''' </summary>
    Private SectionCopy As String = ""
    ''' <summary>
    ''' Last page to print. PrintPages sets it, and Integer.MaxValue means up to the last page.
    ''' </summary>
    Private PrintToPage As Integer = Integer.MaxValue

#Region "Dessin"
    Private Function GetDecimalAtt(N As XmlNode, Att As String) As Decimal
        Return GetAttribute(TryCast(N, XmlElement), Att, True)
    End Function

    ''' <summary>
    ''' Bounds of two corners given in any order: (10, 4, 7, 2) gives {4, 10, 2, 7}.
    ''' </summary>
    Private Function GetPointOrder(x1 As Decimal, x2 As Decimal, y1 As Decimal, y2 As Decimal) As Decimal()
        Return {Math.Min(x1, x2), Math.Max(x1, x2), Math.Min(y1, y2), Math.Max(y1, y2)}
    End Function

    ''' <summary>
    ''' Guide line of one edge of RDDrop: red when another unselected object has an edge on the same line.
    ''' </summary>
    Private Function GetColorLineRDDrop(R As Rectangle, Side As String) As Pen
        Dim Horizontal As Boolean = Side = "top" Or Side = "bottom"
        ' Top and bottom are compared with the Y edges of the other objects, left and right with
        ' their X edges.
        Dim V As Integer = Select_(Side, R)
        For Each Dr As DataRow In Dt.Rows
            Dim Elt As XmlElement = Dr("ELT")
            ' Skips objects whose name is not in ocrs, and selected ones, whether "true" or
            ' "trueone".
            If Not ocrs.Contains(Elt.Name) OrElse Elt.GetAttribute("selected") Like "true*" Then Continue For
            Dim A As Integer = If(Horizontal, CInt(Dr("Y")), CInt(Dr("X")))
            Dim B As Integer = A + If(Horizontal, CInt(Dr("H")), CInt(Dr("W")))
            ' One-pixel tolerance: an edge of RDDrop at 100 matches an edge at 99, 100 or 101.
            If Math.Abs(A - V) <= 1 Or Math.Abs(B - V) <= 1 Then Return Pens.Red
        Next
        Return Pens.LightSteelBlue
    End Function
    ''' <summary>
    ''' Any side other than left, right or top gives the bottom.
    ''' </summary>
    Private Function Select_(Side As String, R As Rectangle) As Integer
        Select Case Side
            Case "left" : Return R.Left
            Case "right" : Return R.Right
            Case "top" : Return R.Top
            Case Else : Return R.Bottom
        End Select
    End Function

    ''' <summary>
    ''' Rotates about the rectangle's centre by moving the origin there, rotating in degrees, then
    ''' moving it back. An angle of 0 leaves the transform unchanged.
    ''' </summary>
    Private Sub RotationGraphic(g As Graphics, Angle As Decimal, R As RectangleF)
        If Angle = 0 Then Exit Sub
        Dim Cx As Single = R.X + R.Width / 2, Cy As Single = R.Y + R.Height / 2
        g.TranslateTransform(Cx, Cy)
        g.RotateTransform(Angle)
        g.TranslateTransform(-Cx, -Cy)
    End Sub

    ''' <summary>
    ''' The 8 handles of a selected object; a line keeps only its two ends.
    ''' </summary>
    Private Function GetHandles(R As Rectangle, Elt As XmlElement) As Dictionary(Of SizeOrMove, Rectangle)
        Dim Hd As New Dictionary(Of SizeOrMove, Rectangle)
        Dim Cx As Integer = R.Left + R.Width \ 2, Cy As Integer = R.Top + R.Height \ 2
        Dim Pts As New Dictionary(Of SizeOrMove, Point) From {
            {SizeOrMove.LeftTop, New Point(R.Left, R.Top)}, {SizeOrMove.Top, New Point(Cx, R.Top)}, {SizeOrMove.RightTop, New Point(R.Right, R.Top)},
            {SizeOrMove.Left, New Point(R.Left, Cy)}, {SizeOrMove.Right, New Point(R.Right, Cy)},
            {SizeOrMove.LeftBottom, New Point(R.Left, R.Bottom)}, {SizeOrMove.Bottom, New Point(Cx, R.Bottom)}, {SizeOrMove.RightBottom, New Point(R.Right, R.Bottom)}}
        For Each P In Pts
            If Elt.Name = "line" Then
                ' A line of zero width is vertical and keeps its Top and Bottom handles; any other
                ' line keeps Left and Right.
                If R.Width = 0 And P.Key <> SizeOrMove.Top And P.Key <> SizeOrMove.Bottom Then Continue For
                If R.Width <> 0 And P.Key <> SizeOrMove.Left And P.Key <> SizeOrMove.Right Then Continue For
            End If
            Hd.Add(P.Key, New Rectangle(P.Value.X - _HandleSize, P.Value.Y - _HandleSize, _HandleSize * 2, _HandleSize * 2))
        Next
        Return Hd
    End Function

    Private Sub PaintSelected(R As Rectangle, Elt As XmlElement, g As Graphics)
        ' "trueone" marks the primary selection, with filled blue handles; other selected objects
        ' get white handles.
        Dim One As Boolean = Elt.GetAttribute("selected") = "trueone"
        Using P As New Pen(If(One, Color.Blue, Color.RoyalBlue)) With {.DashStyle = Drawing2D.DashStyle.Dash}
            g.DrawRectangle(P, R)
        End Using
        For Each H In GetHandles(R, Elt).Values
            g.FillRectangle(If(One, Brushes.Blue, Brushes.White), H)
            g.DrawRectangle(Pens.Blue, H)
        Next
    End Sub

    ''' <summary>
    ''' Design chart: the Graphique icon and the chart title inside the object.
    ''' </summary>
    Private Sub DrawChart(Dr As DataRow, g As Graphics)
        ' Hardx and Hardy shift the drawing; PDoc_PrintPage sets them to the negated hard margins
        ' and resets them to 0.
        Dim R As New RectangleF(Dr("X") + Hardx, Dr("Y") + Hardy, Dr("W"), Dr("H"))
        g.DrawRectangle(Pens.LightGray, R.X, R.Y, R.Width, R.Height)
        Dim I As Image = My.Resources.Graphique
        ' The icon is drawn at its own size, centred in the object.
        g.DrawImage(I, New Rectangle(CInt(R.X + R.Width / 2 - I.Width / 2), CInt(R.Y + R.Height / 2 - I.Height / 2), I.Width, I.Height))
        Try
            Dim DtGraph As DataTable = PolyReportTableDefinition.GetPolyReportPropertyCell
            ' Only the part of VALUE before the first "¥" is read. Any failure is swallowed, so
            ' the frame and icon still show.
            LoadDatatableWithStringValue(DtGraph, Isnull(Dr("VALUE"), "").ToString.Split("¥")(0), "¦", "¶")
            If DtGraph.Rows.Count > 0 Then g.DrawString(Isnull(DtGraph.Rows(0)("TITRE"), "").ToString, _FtS, Brushes.DimGray, R, New StringFormat With {.Alignment = StringAlignment.Center})
        Catch
        End Try
    End Sub
#End Region

#Region "Moteur"
    ''' <summary>
    ''' Chart of a report: InnerXml holds the chart row and the series rows ("¥"); an empty SQL charts the report's data.
    ''' </summary>
    Private Function GetChart(Pr As PolyReport, Elt As XmlElement, W As Single, H As Single) As Bitmap
        ' Part 0 is the chart row and part 1 the series. Fewer than two parts, or a size under 1
        ' px, gives Nothing.
        Dim Parts() As String = GetValidXml(Elt.InnerXml).Split("¥")
        If Parts.Length < 2 Or W < 1 Or H < 1 Then Return Nothing
        Try
            Dim DtGraph As DataTable = PolyReportTableDefinition.GetPolyReportPropertyCell
            Dim DtSeries As DataTable = Appli.TablesDefinition.GetGraphSeries
            LoadDatatableWithStringValue(DtGraph, Parts(0), "¦", "¶")
            LoadDatatableWithStringValue(DtSeries, Parts(1), "¦", "¶")
            If DtGraph.Rows.Count = 0 Then Return Nothing
            Dim Sql As String = Isnull(DtGraph.Rows(0)("SQL"), "").ToString
            Dim Data As DataTable = Pr.Datas
            ' A non-empty SQL is first filled in against the print row by ReplaceAccodanceReport21
            ' and replaces Pr.Datas as the chart's data.
            If Sql <> "" Then Data = Pold.GetDataQuery(ReplaceAccodanceReport21(Elt, Sql, Pr, Pr.DrPrint, False, True, True), "", False, False, False, Nothing, 30000, False, False)
            ' Once Data is fetched, the SQL is cleared, so the row given to LoadData carries no
            ' query.
            DtGraph.Rows(0)("SQL") = DBNull.Value
            ' The chart is built off screen at W × H, saved as PNG into memory and read back as a
            ' Bitmap.
            Using G As New PolyGraph With {.Size = New Size(CInt(W), CInt(H))}
                G.Ch.Size = G.Size
                G.LoadData(DtGraph, DtSeries, False, Data)
                Using Ms As New IO.MemoryStream
                    G.Ch.SaveImage(Ms, DataVisualization.Charting.ChartImageFormat.Png)
                    Return New Bitmap(Ms)
                End Using
            End Using
        Catch
            ' Any failure gives no image rather than an error.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills the grid of a polygrid element from its SQL, with the element's zoom, column widths, header and total.
    ''' </summary>
    Private Sub LoadPg(Elt As XmlElement, Pg As PolyGrid, Pr As PolyReport)
        Dim Sql As String = GetValidXml(Elt.InnerXml)
        ' Placeholders are filled in only when there is a row being printed; otherwise the SQL is
        ' used as written.
        If Pr IsNot Nothing AndAlso Pr.DrPrint IsNot Nothing Then Sql = ReplaceAccodanceReport21(Elt, Sql, Pr, Pr.DrPrint, False, False, True)
        If IsNumeric(Elt.GetAttribute("zoom")) Then Pg.Zoom = CSng(Elt.GetAttribute("zoom"))
        ' Non-numeric parts are dropped: "80;x;120" gives {80, 120}.
        If Elt.GetAttribute("columnswidth") <> "" Then Pg.AutoColumnsWidth = Elt.GetAttribute("columnswidth").Split(";").Where(Function(s) IsNumeric(s)).Select(Function(s) CInt(s)).ToList
        Dim Dtg As DataTable = Nothing
        Try
            ' A blank SQL, or a failing query, leaves Dtg at Nothing.
            If Sql.Trim <> "" Then Dtg = Pold.GetDataQuery(Sql, "", False, False, Create, Nothing, 30000, False, False)
        Catch
        End Try
        Try
            ' A query that gives no table empties the grid, which then keeps no rows of its last query.
            Pg.LoadData(If(Dtg, New DataTable), False, Elt.GetAttribute("polygrid_header_hidden") <> "true", False, 0)
            Pg.ViewTotal = Elt.GetAttribute("polygrid_total") = "true"
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Formats a field value: numbers with the format (or the column's standard one), "n*" without trailing zeros,
    ''' dates with the format, text unchanged.
    ''' </summary>
    Private Function SetFormat(FieldName As String, Value As String, Fmt As String, Pr As PolyReport) As String
        ' Formats are looked up in Pr.Datas, else in the table of the print row. Without either,
        ' the value is returned as it came.
        Dim T As DataTable = If(Pr?.Datas, Pr?.DrPrint?.Table)
        If T Is Nothing OrElse Not T.Columns.Contains(FieldName) OrElse Value = "" Then Return Value
        Dim Col As DataColumn = T.Columns(FieldName)
        Try
            If ColumnIsNumeric(Col) Or Col.DataType Is GetType(Double) Then
                If Fmt = "" Then Fmt = GetStandardFormatDecimal(T, FieldName)
                ' "n*" is matched case-insensitively. An empty format that has no standard one
                ' leaves the number as written; otherwise 3 with "0.00" gives 3 with two decimals.
                If Fmt.ToLower = "n*" Then Return GetFormattingNumericAuto(Value)
                Return If(Fmt = "", Value, CDec(Value).ToString(Fmt))
            ElseIf Col.DataType Is GetType(Date) And Fmt <> "" Then
                Return CDate(Value).ToString(Fmt)
            End If
        Catch
        End Try
        Return Value
    End Function

    ''' <summary>
    ''' True when the element deletes duplicates ("deleteifdouble") and the value repeats the last one it printed.
    ''' </summary>
    Private Function ValueIsDouble(Elt As XmlElement, Value As String) As Boolean
        ' BaseValueDouble is cleared on every call, before the attribute test.
        BaseValueDouble = ""
        If Elt.GetAttribute("deleteifdouble").ToLower <> "true" Then Return False
        ' Searches Dt from the end, so the element's latest row is the one compared, by its
        ' VALUE_BASE. An element with no row yet is never a duplicate.
        For i As Integer = Dt.Rows.Count - 1 To 0 Step -1
            If Dt.Rows(i)("ELT") Is Elt Then Return Isnull(Dt.Rows(i)("VALUE_BASE"), "").ToString = Value
        Next
        Return False
    End Function
#End Region

#Region "Souris et édition"
    Private Sub ShowCursor(e As MouseEventArgs)
        SoM = SizeOrMove.None
        ' While an insertion is pending, the cursor is left as it is and SoM stays None.
        If WaitInsertObject <> "" Then Exit Sub
        ' Handles and inside of the selected objects first.
        For Each Dr As DataRow In Dt.Rows
            Dim Elt As XmlElement = Dr("ELT")
            If Not Elt.GetAttribute("selected") Like "true*" Then Continue For
            Dim R As New Rectangle(CInt(Dr("X")), CInt(Dr("Y")), CInt(Dr("W")), CInt(Dr("H")))
            For Each H In GetHandles(R, Elt)
                ' Handles are tested in order and a later one overwrites an earlier match, which
                ' matters on small objects whose handles overlap.
                If H.Value.Contains(e.Location) Then SoM = H.Key
            Next
            ' The inside is inflated by 2 px so an object can be grabbed by its border.
            If SoM = SizeOrMove.None AndAlso Rectangle.Inflate(R, 2, 2).Contains(e.Location) Then SoM = SizeOrMove.Move
            If SoM <> SizeOrMove.None Then Exit For
        Next
        ' Edges of the cells and lines of a table.
        If SoM = SizeOrMove.None Then
            For Each Dr As DataRow In Dt.Rows
                ' Only cells and lines that belong to a table count, and only when the mouse is
                ' within the row's vertical span.
                If Not {"cell", "line"}.Contains(CType(Dr("ELT"), XmlElement).Name) OrElse GetDrTable(Dr) Is Nothing Then Continue For
                If e.Y < Dr("Y") Or e.Y > Dr("Y") + Dr("H") Then Continue For
                ' Within 2 px of the left edge means RedimColumn, else within 2 px of the right
                ' edge means RedimColumnRight. ColumnRedimDr keeps the row for the drag.
                If Math.Abs(e.X - Dr("X")) <= 2 Then SoM = SizeOrMove.RedimColumn
                If SoM = SizeOrMove.None And Math.Abs(e.X - (Dr("X") + Dr("W"))) <= 2 Then SoM = SizeOrMove.RedimColumnRight
                If SoM <> SizeOrMove.None Then ColumnRedimDr = Dr : Exit For
            Next
        End If
        ' Bottom edge of a section: the last one is RedimLastSection.
        If SoM = SizeOrMove.None Then
            Dim Sections = Dt.Select("", "Y").Where(Function(d) {"header", "detail", "footer", "pageheader", "pagefooter"}.Contains(CType(d("ELT"), XmlElement).Name)).ToList
            For i As Integer = 0 To Sections.Count - 1
                ' The section bottom includes its height attribute scaled by _Zoom: with Y 100, H
                ' 20, height 30 and zoom 2 it is 180.
                Dim Bottom As Decimal = Sections(i)("Y") + Sections(i)("H") + GetAttribute(CType(Sections(i)("ELT"), XmlElement), "height", True) * _Zoom
                If i = Sections.Count - 1 AndAlso Math.Abs(e.Y - Bottom) <= 3 Then SoM = SizeOrMove.RedimLastSection
                ' The last section reacts 3 px either side of its bottom; the others only in the 3
                ' px just below it (181 to 183 for a bottom at 180).
                If i < Sections.Count - 1 AndAlso e.Y > Bottom And e.Y <= Bottom + 3 Then SoM = SizeOrMove.RedimSection
            Next
        End If
        Select Case SoM
            Case SizeOrMove.LeftTop, SizeOrMove.RightBottom : Cursor = Cursors.SizeNWSE
            Case SizeOrMove.RightTop, SizeOrMove.LeftBottom : Cursor = Cursors.SizeNESW
            Case SizeOrMove.Left, SizeOrMove.Right : Cursor = Cursors.SizeWE
            Case SizeOrMove.Top, SizeOrMove.Bottom : Cursor = Cursors.SizeNS
            Case SizeOrMove.Move : Cursor = Cursors.SizeAll
            Case SizeOrMove.RedimSection, SizeOrMove.RedimLastSection : Cursor = Cursors.HSplit
            Case SizeOrMove.RedimColumn, SizeOrMove.RedimColumnRight : Cursor = Cursors.VSplit
            Case Else : Cursor = Cursors.Default
        End Select
    End Sub

    ''' <summary>
    ''' Turns the rectangle drawn with the mouse (RDDrop) into an element of the section under it.
    ''' </summary>
    Private Sub InsertObject(Kind As String)
        ' The pending insertion ends whether or not an object is created.
        WaitInsertObject = ""
        Dim DrSection As DataRow = GetSectionDrByY(RDDrop.Y, True)
        If DrSection Is Nothing Then
            ' An X of −1 is the value every path resets RDDrop to once the rectangle is no longer
            ' shown.
            RDDrop = New Rectangle(-1, 0, 0, 0)
            Refresh()
            Exit Sub
        End If
        Dim Section As XmlElement = DrSection("ELT")
        ' The mouse rectangle is in pixels; dividing by _Zoom gives report units.
        Dim W As Decimal = RDDrop.Width / _Zoom, H As Decimal = RDDrop.Height / _Zoom
        If Kind = "line" Then
            ' A plain click makes a 30-wide line. Other kinds default to 30 × 20, a cell to 30 ×
            ' 5, and a QR code to a square: 20 × 20, or 40 × 40 when only a width of 40 was
            ' dragged.
            If W = 0 And H = 0 Then W = 30
        Else
            If W < 1 Then W = If(Kind = "qrcode", 20, 30)
            If H < 1 Then H = If(Kind = "qrcode", W, If(Kind = "cell", 5, 20))
        End If
        ' Undo is pushed before any change; a cancelled sub-report pops it again.
        PushUndo()
        DeselectAll()
        ' A QR code is stored as a cell with qrcode="true", and a table as a bordered rectangle
        ' plus cells and lines.
        Dim Elt As XmlElement = Doc.CreateElement(If(Kind = "qrcode", "cell", If(Kind = "table", "rectangle", Kind)))
        Elt.SetAttribute("left", Format(Math.Max(0, (RDDrop.X - _Vrl) / _Zoom), "0.0"))
        ' Positions are measured from the ruler and from below the section title, scaled and
        ' clamped at 0, with one decimal.
        Elt.SetAttribute("top", Format(Math.Max(0, (RDDrop.Y - (DrSection("Y") + _HeightSectionTitle)) / _Zoom), "0.0"))
        Elt.SetAttribute("width", Format(W, "0.0"))
        Elt.SetAttribute("height", Format(H, "0.0"))
        Select Case Kind
            Case "line"
                Elt.SetAttribute("border-left", "solid;1;black")
            Case "rectangle", "table"
                For Each B In {"border-left", "border-top", "border-right", "border-bottom"}
                    Elt.SetAttribute(B, "solid;1;black")
                Next
            Case "subreport"
                Dim Name As String = PolyInputBox("Nom du sous-état", "PolyReport", "", "", False)
                If Name = "" Then
                    ' Elt is not appended yet, so popping the undo leaves the document exactly as
                    ' before.
                    _Undo.Pop()
                    Refresh()
                    Exit Sub
                End If
                Elt.SetAttribute("reportname", Name)
            Case "qrcode"
                Elt.SetAttribute("qrcode", "true")
                Elt.SetAttribute("fixedsize", "true")
        End Select
        Section.AppendChild(Elt)
        If Kind = "table" Then
            ' Three columns: a cell in each, separated by two vertical lines.
            For i As Integer = 0 To 2
                Dim C As XmlElement = Doc.CreateElement("cell")
                ' Three equal columns: with left 10 and W 90, cells start at 10, 40 and 70, each
                ' 30 wide. Zero-width lines go at 40 and 70.
                C.SetAttribute("left", Format(CDec(Elt.GetAttribute("left")) + i * W / 3, "0.0"))
                C.SetAttribute("top", Elt.GetAttribute("top"))
                C.SetAttribute("width", Format(W / 3, "0.0"))
                C.SetAttribute("height", Format(H, "0.0"))
                Section.AppendChild(C)
                If i = 0 Then Continue For
                Dim L As XmlElement = Doc.CreateElement("line")
                L.SetAttribute("left", C.GetAttribute("left"))
                L.SetAttribute("top", Elt.GetAttribute("top"))
                L.SetAttribute("width", "0")
                L.SetAttribute("height", Format(H, "0.0"))
                L.SetAttribute("border-left", "solid;1;black")
                Section.AppendChild(L)
            Next
        End If
        Elt.SetAttribute("selected", "trueone")
        ' The section grows as needed to hold the new object.
        AdjustSectionHeight(Section)
        DoSave = True
        RDDrop = New Rectangle(-1, 0, 0, 0)
        Refresh()
        RaiseEvent ObjectSelection(Elt)
        ' A new cell opens the editor at once.
        If Kind = "cell" Then EditCell()
    End Sub

    ''' <summary>
    ''' After Tab in the editor: the next cell by Y then X becomes the current one and is edited.
    ''' </summary>
    Private Sub SelectedNextCell()
        Dim Cur As XmlElement = CurrentElement()
        ' Cells are taken in reading order, sorted by their row's Y and then X.
        Dim Cells = Dt.Select("", "Y, X").Where(Function(d) CType(d("ELT"), XmlElement).Name = "cell").Select(Function(d) CType(d("ELT"), XmlElement)).ToList
        Dim Idx As Integer = Cells.IndexOf(Cur)
        ' When the current object is not a cell, or is the last cell, nothing happens.
        If Idx < 0 Or Idx >= Cells.Count - 1 Then Exit Sub
        DeselectAll()
        Cells(Idx + 1).SetAttribute("selected", "trueone")
        Refresh()
        RaiseEvent ObjectSelection(Cells(Idx + 1))
        EditCell()
    End Sub

    ''' <summary>
    ''' A cell holding one numeric field and no format takes the field's standard format.
    ''' </summary>
    Private Sub SetDefaultFormat(Elt As XmlElement)
        If Elt Is Nothing OrElse Elt.Name <> "cell" OrElse DtStructure Is Nothing OrElse Elt.GetAttribute("format") <> "" Then Exit Sub
        Dim S As String = Elt.InnerText
        ' Only a single field qualifies: "{PRIX}" does, "{A} {B}" has a second "{", and "Total
        ' {X}" does not start with "{".
        If Not (S.StartsWith("{") And S.EndsWith("}")) OrElse S.IndexOf("{", 1) >= 0 Then Exit Sub
        Dim F As String = S.Substring(1, S.Length - 2)
        If DtStructure.Columns.Contains(F) AndAlso ColumnIsNumeric(DtStructure.Columns(F)) Then Elt.SetAttribute("format", GetStandardFormatDecimal(DtStructure, F))
    End Sub

    ''' <summary>
    ''' Click in a polygrid of the design: its element becomes the current one.
    ''' </summary>
    Public Sub PgClic(P As PolyGrid)
        ' Only in design mode.
        If Not Create Then Exit Sub
        For Each Dr As DataRow In Dt.Rows
            ' The grid is matched by reference against each row's VALUE.
            If Dr("VALUE") Is P Then
                Dim Elt As XmlElement = Dr("ELT")
                ' With Ctrl, other selections stay but the previous primary one becomes plain
                ' "true".
                If My.Computer.Keyboard.CtrlKeyDown Then
                    For Each D As DataRow In Dt.Rows
                        If CType(D("ELT"), XmlElement).GetAttribute("selected") = "trueone" Then CType(D("ELT"), XmlElement).SetAttribute("selected", "true")
                    Next
                Else
                    DeselectAll()
                End If
                Elt.SetAttribute("selected", "trueone")
                RaiseEvent ObjectSelection(Elt)
                Refresh()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keys of the report; True when handled. Design: arrows move, F2/Enter edit, Escape cancels, Ctrl+Z/Y undo/redo,
    ''' then the shortcuts of the menu of the mode.
    ''' </summary>
    Public Function CmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' While the text editor is visible, keys are left to it.
        If RTB.Visible Then Return False
        If Create Then
            Dim Sel As Boolean = CurrentCell() IsNot Nothing
            ' Ctrl is masked out, so Ctrl+arrow moves like an arrow alone.
            Select Case keyData And Not Keys.Control
                ' Arrows are consumed only when a cell is selected; otherwise they go on to the
                ' menu shortcuts.
                Case Keys.Left : If Sel Then MoveCellx(-1) : Return True
                Case Keys.Right : If Sel Then MoveCellx(1) : Return True
                Case Keys.Up : If Sel Then MoveCelly(-1) : Return True
                Case Keys.Down : If Sel Then MoveCelly(1) : Return True
            End Select
            Select Case keyData
                Case Keys.F2, Keys.Enter
                    If Sel Then EditCell() : Return True
                Case Keys.Escape
                    ' Escape cancels a pending insertion, the drawn rectangle and the selection.
                    WaitInsertObject = ""
                    RDDrop = New Rectangle(-1, 0, 0, 0)
                    DeselectAll()
                    Refresh()
                    Return True
                Case Keys.Control Or Keys.Z
                    Undo()
                    Return True
                Case Keys.Control Or Keys.Y
                    Redo()
                    Return True
            End Select
        End If
        ' F8 switches mode in both design and preview.
        If keyData = Keys.F8 Then TS_Create.PerformClick() : Return True
        ' Shortcuts are searched depth-first through submenus, and the first match in menu order
        ' is clicked.
        Dim Item As ToolStripMenuItem = FindShortcut(If(Create, Cmnu, CmnuPreview).Items, keyData)
        If Item Is Nothing Then Return False
        Item.PerformClick()
        Return True
    End Function
    Private Function FindShortcut(Items As ToolStripItemCollection, keyData As Keys) As ToolStripMenuItem
        For Each It In Items.OfType(Of ToolStripMenuItem)
            If It.ShortcutKeys = keyData Then Return It
            Dim Child = FindShortcut(It.DropDownItems, keyData)
            If Child IsNot Nothing Then Return Child
        Next
        Return Nothing
    End Function
#End Region

#Region "Défilement et zoom"
    ''' <summary>
    ''' Scroll bars in pixels: the control moves by the values, ranges follow its size and the visible area.
    ''' </summary>
    Private Sub VsHs_ValueChanged(sender As Object, e As EventArgs) Handles Vs.ValueChanged, Hs.ValueChanged
        ' Without a parent there is no visible area to measure.
        If Parent Is Nothing Then Exit Sub
        Dim VisH As Integer = Math.Max(1, Parent.ClientSize.Height - Hs.Height)
        Dim VisW As Integer = Math.Max(1, Parent.ClientSize.Width - Vs.Width)
        Vs.LargeChange = VisH
        ' The ranges are the control's size minus the visible size, with the visible size as
        ' LargeChange.
        Vs.Maximum = Math.Max(0, Height - VisH)
        Hs.LargeChange = VisW
        Hs.Maximum = Math.Max(0, Width - VisW)
        ' The control scrolls by moving itself inside its parent.
        Top = -Vs.Value
        ' In preview a page narrower than the view is centred: a visible width of 1000 and a page
        ' width of 800 give Left 100.
        If Create Or Width > VisW Then Left = -Hs.Value Else Left = (VisW - Width) \ 2
        Refresh()
    End Sub

    Private Sub TSZoom1_Click(sender As Object, e As EventArgs) Handles TSZoom1.Click
        _ZoomSave = EcrZoom
        AdjustPage()
        Refresh()
        ' The reset zoom is saved in the configuration under polyreport/zoom.
        Appli.App.SetConfigElement("polyreport/zoom", _ZoomSave)
    End Sub
#End Region

#Region "Impression"
    ''' <summary>
    ''' Prints the pages, after the print dialog when asked; ToPdf writes the PDF printer's output to FileName (or
    ''' sends it to an ftp:// address).
    ''' </summary>
    Public Sub Print(FileName As String, ShowDialog As Boolean, ToPdf As Boolean)
        SetPrinterParams(PDoc)
        Dim Target As String = FileName
        If ToPdf Then
            If FileName.ToLower.StartsWith("ftp://") Then Target = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetFileName(New Uri(FileName).LocalPath))
            Dim PdfPrinter As String = GetPrinterPDF()
            ' In VB, Nothing compares equal to "", so when no printer name contains "pdf" the
            ' message below is still reached.
            If PdfPrinter = "" Then PdfPrinter = PrinterSettings.InstalledPrinters.Cast(Of String).FirstOrDefault(Function(p) p.ToLower.Contains("pdf"))
            If PdfPrinter = "" Then
                PolyMessage("Aucune imprimante PDF n'est installée", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            PDoc.PrinterSettings.PrinterName = PdfPrinter
            ' On Unix the output is not printed to a file; MoveCupsPdf collects it instead.
            PDoc.PrinterSettings.PrintToFile = Not IsUnix
            PDoc.PrinterSettings.PrintFileName = Target
            ' The folder is created and any old file deleted, so a stale file is never taken for
            ' the new output.
            If IO.Path.GetDirectoryName(Target) <> "" Then IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Target))
            If IO.File.Exists(Target) Then IO.File.Delete(Target)
        ElseIf ShowDialog Then
            ' The dialog's page range runs from 1 to the highest PAGE in Dt.
            Dim PageCount As Integer = CInt(Dt.Compute("MAX(PAGE)", ""))
            With PDoc.PrinterSettings
                .MinimumPage = 1 : .MaximumPage = PageCount : .FromPage = 1 : .ToPage = PageCount
            End With
            Using D As New PrintDialog With {.Document = PDoc, .AllowSomePages = True}
                If D.ShowDialog <> DialogResult.OK Then Exit Sub
            End Using
        End If
        Dim CupsPdf As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' PDFs already in ~/PDF are listed before printing so the new one can be found by
        ' difference; with no folder the list is empty.
        Dim Before() As String = If(IO.Directory.Exists(CupsPdf), IO.Directory.GetFiles(CupsPdf, "*.pdf"), {})
        PrintPages()
        If ToPdf And IsUnix Then MoveCupsPdf(CupsPdf, Before, Target)
        If ToPdf And FileName.ToLower.StartsWith("ftp://") Then My.Computer.Network.UploadFile(Target, FileName)
        ' The trace records Target, which equals FileName unless the output went through a
        ' temporary file.
        If _DrParam IsNot Nothing Then Trace(Isnull(_DrParam("TRACE"), ""), Target)
    End Sub

    ''' <summary>
    ''' Prints on the printer of the action: its saved print setup when there is one, else the report's printer,
    ''' with the copies, collation, orientation and paper of the report.
    ''' </summary>
    Public Sub Print(DrParam As DataRow, PrintUserParams As String, NbCopy As Short, AssCopy As Boolean)
        ' The arguments are kept in fields before the printer is set up.
        _DrParam = DrParam
        _PrintUserParams = PrintUserParams
        _NBCopy = NbCopy
        _AssCopy = AssCopy
        SetPrinterParams(PDoc)
        Dim IdPrint As String = Id & "-" & ActionNumber.ToString
        ' A print setup saved under Id & "-" & ActionNumber (Id 12 with action 3 gives "12-3")
        ' takes precedence over the row's stored settings.
        If CStr(Isnull(Appli.App.GetConfigElement(SQPZFunctions.PolyReport.PDF.GetStringIdPrint(IdPrint), ""), "")) <> "" Then
            PDoc.PrinterSettings = SQPZFunctions.PolyReport.PrinterSettingsSerializer.GetMyPrinterSettings(IdPrint)
        ElseIf DrParam IsNot Nothing AndAlso TypeOf DrParam("PRINTER_SETTINGS") Is Byte() Then
            ' The stored settings bytes are copied to unmanaged memory, applied to both printer
            ' and page settings, and freed in Finally. A failure keeps the earlier settings.
            Dim B() As Byte = DrParam("PRINTER_SETTINGS")
            Dim HDev As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(B.Length)
            Try
                Runtime.InteropServices.Marshal.Copy(B, 0, HDev, B.Length)
                PDoc.PrinterSettings.SetHdevmode(HDev)
                PDoc.DefaultPageSettings.SetHdevmode(HDev)
            Catch
            Finally
                Runtime.InteropServices.Marshal.FreeHGlobal(HDev)
            End Try
        End If
        ' A copy count of 0 or less keeps the printer's own count.
        If NbCopy > 0 Then PDoc.PrinterSettings.Copies = NbCopy
        PDoc.PrinterSettings.Collate = AssCopy
        Dim Page As XmlElement = Doc.SelectSingleNode("polyreport/params/printersetting/page")
        If Page IsNot Nothing Then
            ' Landscape when the orientation contains "paysage".
            PDoc.DefaultPageSettings.Landscape = Page.GetAttribute("orientation").ToLower.Contains("paysage")
            Dim Ps As PaperSize = PDoc.PrinterSettings.PaperSizes.Cast(Of PaperSize).FirstOrDefault(Function(p) p.PaperName = Page.GetAttribute("paper-size"))
            ' Paper found by name, else a custom size: dividing millimetres by 0.254 gives
            ' hundredths of an inch, so 210 mm becomes 826.
            If Ps Is Nothing AndAlso GetDecimalAtt(Page, "width") > 0 Then Ps = New PaperSize("Taille personnalisée", CInt(GetDecimalAtt(Page, "width") / 0.254D), CInt(GetDecimalAtt(Page, "height") / 0.254D))
            If Ps IsNot Nothing Then PDoc.DefaultPageSettings.PaperSize = Ps
        End If
        PrintPages()
        If DrParam IsNot Nothing Then Trace(Isnull(DrParam("TRACE"), ""), "")
    End Sub

    Private ReadOnly IsUnix As Boolean = Environment.OSVersion.Platform = PlatformID.Unix

    ''' <summary>
    ''' CUPS-PDF writes the job in its own folder (~/PDF) a moment after printing: the new file is moved to Target.
    ''' </summary>
    Friend Shared Sub MoveCupsPdf(Folder As String, Before() As String, Target As String)
        ' Polls every 300 ms for up to 60 seconds, then throws.
        Dim Limit As Date = Now.AddSeconds(60)
        Do While Now < Limit
            Threading.Thread.Sleep(300)
            If Not IO.Directory.Exists(Folder) Then Continue Do
            ' The new file is the first PDF not listed before printing.
            Dim F As String = IO.Directory.GetFiles(Folder, "*.pdf").Except(Before).FirstOrDefault
            If F Is Nothing Then Continue Do
            Dim Size As Long = New IO.FileInfo(F).Length
            Threading.Thread.Sleep(500)
            ' The size must be non-zero and unchanged over 0.5 s, so a file still being written is
            ' not moved.
            If Size = 0 Or Size <> New IO.FileInfo(F).Length Then Continue Do
            IO.File.Move(F, Target)
            Exit Sub
        Loop
        Throw New IO.IOException("Le PDF n'a pas été écrit : " & Target)
    End Sub

    Private Sub PrintPages()
        ' The page shown is restored in Finally, so the preview returns to where it was.
        Dim ShownPage As Integer = CurrentPage
        PDoc.DocumentName = Id
        ' Mono's print dialog leaves a controller that opens a status window, which hangs a print run off the UI thread.
        PDoc.PrintController = New StandardPrintController
        ' A range chosen in the dialog sets the first and last pages; otherwise printing runs from
        ' 1 with no upper limit.
        If PDoc.PrinterSettings.PrintRange = PrintRange.SomePages Then
            CurrentPage = PDoc.PrinterSettings.FromPage
            PrintToPage = PDoc.PrinterSettings.ToPage
        Else
            CurrentPage = 1
            PrintToPage = Integer.MaxValue
        End If
        ' StopDoc is cleared before each run; PDoc_PrintPage cancels when it becomes 2.
        StopDoc = 0
        Try
            PDoc.Print()
        Finally
            CurrentPage = ShownPage
            ' The dialog's page range serves its own print only.
            PDoc.PrinterSettings.PrintRange = PrintRange.AllPages
            Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' One page of Dt in the printer's units (1/100 inch, the ImpZoom units), without the hard margins.
    ''' </summary>
    Private Sub PDoc_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PDoc.PrintPage
        ' _Zoom2 is saved here and restored in Finally, so the screen zoom survives printing.
        Dim SaveZoom2 As Decimal = _Zoom2
        ' Mono places text on the printer's Graphics in points whatever its page unit (shapes in 1/100 inch), so
        ' the text fell outside its cell and was clipped: there the page is drawn in points, zoomed to 1/100 inch.
        _Zoom2 = If(IsUnix, 0.72D, 1)
        If IsUnix Then e.Graphics.PageUnit = GraphicsUnit.Point
        ' On Unix, 100 units (one inch) become 72 points, still one inch.
        e.Graphics.ScaleTransform(_Zoom2, _Zoom2)
        ' Negating the hard margins moves the drawing back to the page edge.
        Hardx = -e.PageSettings.HardMarginX
        Hardy = -e.PageSettings.HardMarginY
        GlobalRotation = GetDecimalAtt(Doc.SelectSingleNode("polyreport/params/printersetting/page"), "rotation")
        Try
            ' The whole page is rotated about its centre by the report's rotation attribute.
            RotationGraphic(e.Graphics, GlobalRotation, e.PageBounds)
            PaintAllObjects(e.Graphics)
            PolyStatusInfos("Impression de la page " & CurrentPage.ToString, Nothing)
        Finally
            _Zoom2 = SaveZoom2
            Hardx = 0
            Hardy = 0
            GlobalRotation = 0
        End Try
        CurrentPage += 1
        Dim LastPage As Integer = If(Dt.Rows.Count = 0, 0, CInt(Dt.Compute("MAX(PAGE)", "")))
        ' Printing goes on while the next page is within both the last PAGE and PrintToPage: with
        ' 5 pages and ToPage 3, CurrentPage reaches 4 after page 3 and printing stops.
        e.HasMorePages = CurrentPage <= Math.Min(LastPage, PrintToPage)
        ' StopDoc 2 stops at once, even with pages left.
        If StopDoc = 2 Then
            e.Cancel = True
            e.HasMorePages = False
        End If
    End Sub
#End Region

#Region "Glisser-déposer"
    Private Sub PolyReportBuild_DragOver(sender As Object, e As DragEventArgs) Handles Me.DragOver
        e.Effect = DragDropEffects.None
        If Not Create Then Exit Sub
        ' Fields are accepted only when the dragged string is the marker and DrsDragDrop holds the
        ' rows; files are accepted in any case.
        Dim Fields As Boolean = e.Data.GetDataPresent("System.String") AndAlso CStr(e.Data.GetData("System.String")) = "Sequoia_DrsDragDrop" AndAlso DrsDragDrop IsNot Nothing
        If Not Fields And Not e.Data.GetDataPresent(DataFormats.FileDrop) Then Exit Sub
        Dim Pt As Point = PointToClient(New Point(e.X, e.Y))
        If GetSectionDrByY(Pt.Y, True) Is Nothing Then
            RDDrop = New Rectangle(-1, 0, 0, 0)
        Else
            e.Effect = DragDropEffects.Copy
            ' A zero-size RDDrop marks the drop point; outside every section the marker is hidden
            ' and the drop is refused.
            RDDrop = New Rectangle(Pt.X, Pt.Y, 0, 0)
        End If
        ' Near the top ruler or the bottom edge, the view scrolls 1 px per DragOver event.
        If Vs.Value > 0 And Pt.Y + Top < _Hrl + 30 Then
            Vs.Value -= 1
        ElseIf Vs.Value < Vs.Maximum And Pt.Y + Top > Vs.Height - 30 Then
            Vs.Value += 1
        End If
        Refresh()
    End Sub

    Private Sub PolyReportBuild_DragLeave(sender As Object, e As EventArgs) Handles Me.DragLeave
        RDDrop = New Rectangle(-1, 0, 0, 0)
        Refresh()
    End Sub

    ''' <summary>
    ''' Dropped fields become "{name}" cells side by side; dropped files become images.
    ''' </summary>
    Private Sub PolyReportBuild_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        RDDrop = New Rectangle(-1, 0, 0, 0)
        Dim Pt As Point = PointToClient(New Point(e.X, e.Y))
        ' Outside design mode DrSection stays Nothing and the drop does nothing.
        Dim DrSection As DataRow = If(Create, GetSectionDrByY(Pt.Y, True), Nothing)
        If DrSection Is Nothing Then
            Refresh()
            Exit Sub
        End If
        Dim Section As XmlElement = DrSection("ELT")
        Dim X As Decimal = Math.Max(0, (Pt.X - _Vrl) / _Zoom)
        Dim Y As String = Format(Math.Max(0, (Pt.Y - (DrSection("Y") + _HeightSectionTitle)) / _Zoom), "0.0")
        Dim First As XmlElement = Nothing
        PushUndo()
        DeselectAll()
        Dim Items As New List(Of XmlElement)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Dropped files take precedence over fields; each becomes a 50 × 50 image whose text
            ' is the file path.
            For Each F As String In CType(e.Data.GetData(DataFormats.FileDrop), String())
                Dim Img As XmlElement = Doc.CreateElement("image")
                Img.InnerText = F
                Img.SetAttribute("width", "50")
                Img.SetAttribute("height", "50")
                Items.Add(Img)
            Next
        ElseIf DrsDragDrop IsNot Nothing Then
            For Each Dr As DataRow In DrsDragDrop
                Dim Name As String = Isnull(Dr("name"), "").ToString
                If Name = "" Then Continue For
                ' Each field cell is sized to its "{name}" text in _Ft, converted from pixels to
                ' millimetres.
                Dim Sz As SizeF = GetSizeString("{" & Name & "}", _Ft)
                Dim C As XmlElement = Doc.CreateElement("cell")
                C.InnerText = "{" & Name & "}"
                C.SetAttribute("width", Format(PixelToMM(CInt(Sz.Width)), "0.0"))
                C.SetAttribute("height", Format(PixelToMM(CInt(Sz.Height)), "0.0"))
                Items.Add(C)
            Next
            ' Cleared so that a later drag is not taken for these fields.
            DrsDragDrop = Nothing
        End If
        ' Items are laid side by side from the drop point: widths 20, 15 and 30 from X 10 give
        ' lefts 10, 30 and 45. The first item is the primary selection.
        For Each It In Items
            It.SetAttribute("left", Format(X, "0.0"))
            It.SetAttribute("top", Y)
            It.SetAttribute("selected", If(First Is Nothing, "trueone", "true"))
            If First Is Nothing Then First = It
            Section.AppendChild(It)
            SetDefaultFormat(It)
            X += CDec(It.GetAttribute("width"))
        Next
        AdjustSectionHeight(Section)
        DoSave = True
        Refresh()
        If First IsNot Nothing Then RaiseEvent ObjectSelection(First)
    End Sub
#End Region

#Region "Sections et groupes"
    Private Function GetGroupOfSection(Elt As XmlElement) As XmlElement
        Dim N As XmlNode = Elt
        ' Returns Elt itself when it is a group, its nearest group ancestor, or Nothing when there
        ' is none (or when Elt is Nothing).
        While N IsNot Nothing AndAlso N.Name <> "group"
            N = N.ParentNode
        End While
        Return N
    End Function

    Private Sub CmnuSG_Opening(sender As Object, e As CancelEventArgs) Handles CmnuSG.Opening
        ' The menu opens only in design mode; its Tag holds the element under the click.
        e.Cancel = Not Create
        Dim T As XmlElement = CmnuSG.Tag
        Dim IsSection As Boolean = T IsNot Nothing AndAlso {"header", "detail", "footer", "pageheader", "pagefooter"}.Contains(T.Name)
        Dim G As XmlElement = GetGroupOfSection(T)
        ' True for a details element, or a child of one, that is not inside any group.
        Dim TopDetails As Boolean = T IsNot Nothing AndAlso G Is Nothing AndAlso (T.Name = "details" Or T.ParentNode.Name = "details")
        TS_Definition.Text = If(T Is Nothing, "", GetLibSectionTitle(T).Trim)
        TS_Definition.Visible = T IsNot Nothing
        ToolStripSeparator4.Visible = T IsNot Nothing
        For Each It As ToolStripItem In New ToolStripItem() {TS_InsSectionBefore, TS_InsSectionAfter, Sep_Ins1, TS_CopySection, Ts_PasteSection, TS_DelSection}
            It.Visible = IsSection
        Next
        Ts_PasteSection.Enabled = SectionCopy <> ""
        For Each It As ToolStripItem In New ToolStripItem() {TS_InsGroupChild, Sep_Group1, TS_InsHeaderGroup, TS_InsFooterGroup, Sep_Group2, TS_DelGroup}
            It.Visible = G IsNot Nothing
        Next
        ' A parent group can be added around a group or around the top-level details.
        TS_InsGroupParent.Visible = G IsNot Nothing Or TopDetails
        ToolStripSeparator8.Visible = TS_InsGroupParent.Visible
    End Sub

    ''' <summary>
    ''' Common end of every structure change: mark as changed, re-lay the page, repaint and select
    ''' the element.
    ''' </summary>
    Private Sub EndStructureChange(Elt As XmlElement)
        DoSave = True
        AdjustPage()
        Refresh()
        RaiseEvent ObjectSelection(Elt)
    End Sub

    Private Function NewSection(Name As String) As XmlElement
        Dim S As XmlElement = Doc.CreateElement(Name)
        S.SetAttribute("height", "10")
        Return S
    End Function

    Private Sub TS_InsSection_Click(sender As Object, e As EventArgs) Handles TS_InsSectionBefore.Click, TS_InsSectionAfter.Click
        Dim T As XmlElement = CmnuSG.Tag
        If T Is Nothing Then Exit Sub
        PushUndo()
        Dim S As XmlElement = NewSection(T.Name)
        ' The new section is of the same kind as the clicked one.
        If sender Is TS_InsSectionBefore Then T.ParentNode.InsertBefore(S, T) Else T.ParentNode.InsertAfter(S, T)
        EndStructureChange(S)
    End Sub

    Private Sub TS_CopySection_Click(sender As Object, e As EventArgs) Handles TS_CopySection.Click
        If CmnuSG.Tag IsNot Nothing Then SectionCopy = CType(CmnuSG.Tag, XmlElement).OuterXml
    End Sub

    Private Sub Ts_PasteSection_Click(sender As Object, e As EventArgs) Handles Ts_PasteSection.Click
        Dim T As XmlElement = CmnuSG.Tag
        If T Is Nothing Or SectionCopy = "" Then Exit Sub
        Dim Src As New XmlDocument
        Src.LoadXml(SectionCopy)
        PushUndo()
        ' The paste takes the clicked section's kind, so a copied header pasted on a footer
        ' becomes a footer. Its id is not copied and all selection marks are cleared.
        Dim S As XmlElement = NewSection(T.Name)
        S.InnerXml = Src.DocumentElement.InnerXml
        For Each A As XmlAttribute In Src.DocumentElement.Attributes
            If A.Name <> "id" Then S.SetAttribute(A.Name, A.Value)
        Next
        For Each N As XmlElement In S.SelectNodes("descendant::*[@selected]")
            N.RemoveAttribute("selected")
        Next
        T.ParentNode.InsertAfter(S, T)
        EndStructureChange(S)
    End Sub

    Private Sub TS_DelSection_Click(sender As Object, e As EventArgs) Handles TS_DelSection.Click
        Dim T As XmlElement = CmnuSG.Tag
        If T Is Nothing Then Exit Sub
        ' The confirmation defaults to No.
        If PolyMessage("Supprimer la section " & GetLibSectionTitle(T).Trim & " ?", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        PushUndo()
        Dim P As XmlElement = T.ParentNode
        P.RemoveChild(T)
        EndStructureChange(P)
    End Sub

    Private Function AskGroupField() As String
        Dim L As New PolyList(Me)
        L.LoadData(GetListOfField(True, False))
        If L.ShowDialog = DialogResult.OK Then Return L.Result
        Return ""
    End Function

    ''' <summary>
    ''' The group, or the top-level details, becomes the content of a new outer group.
    ''' </summary>
    Private Sub TS_InsGroupParent_Click(sender As Object, e As EventArgs) Handles TS_InsGroupParent.Click
        Dim T As XmlElement = CmnuSG.Tag
        If T Is Nothing Then Exit Sub
        ' Wraps the enclosing group if there is one; otherwise the details, whether T is the
        ' details element or one of its sections.
        Dim Inner As XmlElement = If(GetGroupOfSection(T), If(T.Name = "details", T, T.ParentNode))
        Dim Field As String = AskGroupField()
        If Field = "" Then Exit Sub
        PushUndo()
        Dim G As XmlElement = Doc.CreateElement("group")
        G.SetAttribute("fieldname", Field)
        ' The new group takes Inner's place, then Inner moves inside it.
        Inner.ParentNode.ReplaceChild(G, Inner)
        G.AppendChild(Inner)
        EndStructureChange(G)
    End Sub

    ''' <summary>
    ''' The inner group or details of the group moves into a new group at its place.
    ''' </summary>
    Private Sub TS_InsGroupChild_Click(sender As Object, e As EventArgs) Handles TS_InsGroupChild.Click
        Dim G As XmlElement = GetGroupOfSection(CmnuSG.Tag)
        If G Is Nothing Then Exit Sub
        ' An inner group is wrapped in preference to the details.
        Dim Inner As XmlElement = If(G.SelectSingleNode("group"), G.SelectSingleNode("details"))
        If Inner Is Nothing Then Exit Sub
        Dim Field As String = AskGroupField()
        If Field = "" Then Exit Sub
        PushUndo()
        Dim NG As XmlElement = Doc.CreateElement("group")
        NG.SetAttribute("fieldname", Field)
        G.ReplaceChild(NG, Inner)
        NG.AppendChild(Inner)
        EndStructureChange(NG)
    End Sub

    Private Sub TS_InsHeaderGroup_Click(sender As Object, e As EventArgs) Handles TS_InsHeaderGroup.Click
        Dim G As XmlElement = GetGroupOfSection(CmnuSG.Tag)
        If G Is Nothing Then Exit Sub
        PushUndo()
        ' A headers element is created as the group's first child when missing; the new header
        ' goes at its end.
        Dim Hds As XmlElement = If(G.SelectSingleNode("headers"), G.PrependChild(Doc.CreateElement("headers")))
        EndStructureChange(Hds.AppendChild(NewSection("header")))
    End Sub

    Private Sub TS_InsFooterGroup_Click(sender As Object, e As EventArgs) Handles TS_InsFooterGroup.Click
        Dim G As XmlElement = GetGroupOfSection(CmnuSG.Tag)
        If G Is Nothing Then Exit Sub
        PushUndo()
        ' A footers element is created as the group's last child when missing.
        Dim Fts As XmlElement = If(G.SelectSingleNode("footers"), G.AppendChild(Doc.CreateElement("footers")))
        EndStructureChange(Fts.AppendChild(NewSection("footer")))
    End Sub

    ''' <summary>
    ''' The group gives way to its inner group or details; its headers and footers go with it.
    ''' </summary>
    Private Sub TS_DelGroup_Click(sender As Object, e As EventArgs) Handles TS_DelGroup.Click
        Dim G As XmlElement = GetGroupOfSection(CmnuSG.Tag)
        If G Is Nothing Then Exit Sub
        If PolyMessage("Supprimer le groupe " & G.GetAttribute("fieldname") & " ?", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        PushUndo()
        Dim Inner As XmlElement = If(G.SelectSingleNode("group"), G.SelectSingleNode("details"))
        Dim P As XmlElement = G.ParentNode
        ' Without an inner part the group is removed whole; otherwise the inner part takes its
        ' place and the group's headers and footers are dropped.
        If Inner Is Nothing Then P.RemoveChild(G) Else P.ReplaceChild(Inner, G)
        EndStructureChange(If(Inner, P))
    End Sub

    Private Sub TS_InsPageHeader_Click(sender As Object, e As EventArgs) Handles TS_InsPageHeader.Click
        PushUndo()
        Dim Root As XmlElement = Doc.SelectSingleNode("polyreport")
        ' A new page header goes after the last one, else after params. When both are missing,
        ' InsertAfter with Nothing puts it first in the root.
        Dim After As XmlNode = If(Root.SelectNodes("pageheader").Cast(Of XmlNode).LastOrDefault, Root.SelectSingleNode("params"))
        EndStructureChange(Root.InsertAfter(NewSection("pageheader"), After))
    End Sub

    Private Sub TS_InsPageFooter_Click(sender As Object, e As EventArgs) Handles TS_InsPageFooter.Click
        PushUndo()
        ' Page footers are always appended at the end of the root.
        EndStructureChange(Doc.SelectSingleNode("polyreport").AppendChild(NewSection("pagefooter")))
    End Sub
#End Region

End Class
