' Paints a PolyGrid control onto a Graphics surface, either on screen or for printing.
' RefreshPolyGrid works down the grid with a running top offset: first the optional filter and
' column-title rows, then the data rows from the vertical scroll position. Along the way it draws
' group header bands and hands each row to DrawRow, which shifts the surface to the horizontal
' scroll position and paints the visible cells and the row header. In grid mode rows come from the
' binding source. Otherwise every layout line shows the single current DataRow, and cells are
' picked by their RowIndex. The two routines share the module-level RefreshToPrint, TestDrawRow
' and RDatas, plus the grid's scrollbars and current-row state.
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Media
Imports System.Reflection
Imports Microsoft.Win32
Imports SQLPZGeneral
Imports SQLPZGestion
Imports SQPZFunctions

Partial Public Module GlobalPolymorphe


    ''' <summary>
    ''' Returns the vertical extent actually painted, which is the sum of the heights of the drawn
    ''' rows. A hidden grid returns 0, and so does a grid with no columns, unless it is a combo box,
    ''' in which case its own height is returned. Any exception inside the drawing block is
    ''' swallowed, so the value returned is whatever Lasttop had reached when the failure happened.
    ''' </summary>
    Public Function RefreshPolyGrid(ByVal P As PolyGrid, ByVal g As Graphics, ByVal ToPrint As Boolean,
                                    Optional ByVal Transformx As Single = 0S, Optional ByVal Transformy As Single = 0S,
                                    Optional ByVal ScaleTransformX As Single = 1S, Optional ByVal ScaleTransformY As Single = 1S) As Decimal
        '#############################################################################
        'DessinPolyGrid                                                 
        'Effectue le redessin d'un polygrid                                             
        'Renvoie la longueur maximum du redessin                                        
        '#############################################################################
        Dim Lasttop As Single
        Dim Dr As DataRow
        Dim Cell As PolyCellStructure
        Dim H As Single
        Dim i As Integer
        Dim L As Integer
        Dim ValDr As String
        Dim FontGroup As Font
        Dim tTop As Single
        Dim G1 As Single
        Dim Bs As BindingSource

        ' Reset before anything else so a print caller sees -1 unless the page overflows further
        ' down.
        P.IndexOfLastPrintDatarow = -1
        If Not P.Visible Then Return 0D

        Dim Start As Date = Date.Now

        Lasttop = 0
        Try
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            ' Printing always uses a white background, whatever colour the grid is set to show on
            ' screen.
            g.FillRectangle(New SolidBrush(If(ToPrint, Color.White, Isnull(P.PDefaultBackColorPolymoprhe, GlobalFunctions.DefaultBackColorPolymorphe))), New Rectangle(Transformx, Transformy, P.Width, P.Height))

            If P.Parent IsNot Nothing AndAlso P.Parent.GetType Is GetType(PolyCombo) Then g.Clear(GlobalFunctions.BackColorComboPolyList)
            If P.IsComboBox Then DrawCombo(P, g, New RectangleF(0, 0, PolyWidth(P), P.Height), My.Resources.List, False, GlobalPolymorphe.DrawRowType.DrawCell, "")
            If P.Columns.Count = 0 Then
                If P.IsComboBox Then Return P.Height
                Return 0
            End If
            RecalcFreezeColumns(P)
            If P.CurrentDr IsNot Nothing And Not P.Create And Not P.IsGrid Then PolyGridInitPaint(P)
            ' Kept at module level so that GetRowHeight, DrawRow and the cells they draw can tell
            ' a print pass from a screen pass. It is cleared again at the end whether or not
            ' drawing failed.
            RefreshToPrint = ToPrint
            If ToPrint Then InitRowHeight(P)

            If P.ViewFilter Then
                H = GetRowHeight(P, Nothing, DrawRowType.DrawFilter, -1)
                ' The filter row is drawn with row index -2 and the title row with -1, so cell
                ' drawing can tell these rows apart from data rows.
                DrawRow(P, Nothing, g, Lasttop, H, DrawRowType.DrawFilter, -2, Transformx, Transformy, ScaleTransformX, ScaleTransformY)
                Lasttop += H
            End If

            If P.ViewColumnHeader Then
                H = GetRowHeight(P, Nothing, DrawRowType.DrawColumnTitle, -1)
                DrawRow(P, Nothing, g, Lasttop, H, DrawRowType.DrawColumnTitle, -1, Transformx, Transformy, ScaleTransformX, ScaleTransformY)
                Lasttop += H
            End If

            L = 0
            For Each Cell In P.Columns
                L = L + Cell.Width
            Next
            ' L is the full drawing width. For example, columns of 80 and 120 with a row header
            ' gives 80+120+header width+1.
            L = L + If(P.ViewRowHeader, DefaultRowHeaderWidth, 0) + 1 'We add a pixel because the last line of cadre have not the same colr properly
            Dim LeftTitleColumn As Int16 = 2
            Dim DrOld As DataRow = Nothing
            Dim DoChange As Boolean = False
            Dim Fin As Integer
            Bs = P.Bs
            Fin = Bs.Count
            P.LastGroupAll = ""
            ' Grid mode walks binding-source items from the first scrolled row to the end. Form
            ' mode walks layout lines from the scrolled line up to the RowIndex of the last
            ' column.
            For i = P.Vs.Value To If(P.IsGrid, Fin - 1, P.Columns(P.Columns.Count - 1).RowIndex)
                If Not P.IsGrid Then
                    Dr = P.CurrentDr
                Else
                    Try
                        ' An item that cannot be read as a DataRowView is treated as an empty row
                        ' and is not allowed to stop the paint.
                        Dr = If(Fin > 0, CType(Bs(If(P.IsGrid, i, 0)), DataRowView).Row, Nothing)
                    Catch
                        Dr = Nothing
                    End Try
                End If

                If P.Groups IsNot Nothing Then
                    LeftTitleColumn = 2 : DoChange = False
                    ' Records how much group-header height is drawn above this row, starting at
                    ' zero and growing by each band's height.
                    Dr("____GROUP__DECAL") = 0
                    FontGroup = New Font(GlobalFunctions.DefaultFontGroup.Name, GlobalFunctions.DefaultFontGroup.Size * P.Zoom)

                    For Each ValDr In P.Groups
                        ' A group header is drawn when its value differs from the previous row's,
                        ' compared as strings with null as "", or when an outer level was drawn for
                        ' this row; the first row draws every level.
                        If DrOld Is Nothing Then DoChange = True Else DoChange = DoChange OrElse Not Equals(Isnull(DrOld(ValDr), "").ToString, Isnull(Dr(ValDr), "").ToString)
                        If DoChange Then
                            Dim Str As String = Dr(ValDr).ToString
                            G1 = g.MeasureString(Str, FontGroup, L).Height
                            tTop = G1
                            Dim RcDessGroup As New Rectangle(0, Lasttop, L, tTop)
                            g.FillRectangle(New SolidBrush(GlobalFunctions.GroupBackColor), RcDessGroup)
                            Dim RcCarre As New RectangleF(RcDessGroup.X + 2, RcDessGroup.Top + RcDessGroup.Height / 2 - DefaultWidthArboView * P.Zoom / 2S + 2, DefaultWidthArboView * P.Zoom - 4S, DefaultWidthArboView * P.Zoom - 4S)
                            g.FillRectangle(New SolidBrush(If(Isnull(Dr("____GROUP__DEVELOP"), False), Color.IndianRed, Color.YellowGreen)), RcCarre)
                            g.DrawRectangle(New Pen(GlobalFunctions.DefaultColorArboView), RcCarre.Left, RcCarre.Top, RcCarre.Width, RcCarre.Height)
                            g.DrawLine(New Pen(Color.Black, 2S), RcCarre.Left + 2S * P.Zoom, RcCarre.Top + RcCarre.Height / 2S, RcCarre.Left + RcCarre.Width - 2S * P.Zoom, RcCarre.Top + RcCarre.Height / 2S)
                            If CBool(Isnull(Dr("____GROUP__DEVELOP"), False)) Then g.DrawLine(New Pen(Color.Black, 2S), RcCarre.Left + RcCarre.Width / 2S, RcCarre.Top + 2S * P.Zoom, RcCarre.Left + RcCarre.Width / 2S, RcCarre.Top + RcCarre.Height - 2S * P.Zoom)
                            g.DrawString(Dr(ValDr).ToString, FontGroup, New SolidBrush(GlobalFunctions.GroupForeColor), New PointF(RcDessGroup.Left + LeftTitleColumn + RcCarre.Width, RcDessGroup.Top + 2S))
                            Lasttop += G1
                            ' Each nested level is indented 10 pixels more. The band height is
                            ' added to both the running top and the row's recorded offset.
                            LeftTitleColumn += 10S : Dr("____GROUP__DECAL") += G1
                        End If
                    Next
                    ' DrOld is only tracked when groups are set, so the comparison always uses the
                    ' previous row painted in this pass.
                    DrOld = Dr
                End If

                ' Deleted rows are painted as empty rows, because their fields can no longer be
                ' read.
                If Dr?.RowState = DataRowState.Deleted Then Dr = Nothing

                ' Seeds LastGroupAll from the first readable row, so no separator line is drawn
                ' above that first row.
                If Dr IsNot Nothing AndAlso P.CurrentDt IsNot Nothing AndAlso (Equals(P.LastGroupAll, "") And P.CurrentDt.Columns.Contains("__Group__All")) Then P.LastGroupAll = Isnull(Dr("__Group__All"), "")

                H = GetRowHeight(P, Dr, DrawRowType.DrawCell, CShort(If(P.IsGrid, -1, i)))
                ' When printing a grid, a row that would cross the bottom edge is not drawn. The
                ' index of the last row that fit is stored for the caller. For example, with a
                ' height of 500, Lasttop at 480 and H at 25, the total of 505 stops the loop.
                If RefreshToPrint And Lasttop + H > P.Height And P.IsGrid Then
                    P.IndexOfLastPrintDatarow = i - 1
                    Exit For
                End If
                ' Lasttop advances only if TestDrawRow is True after DrawRow. A row for which
                ' nothing sets it takes no vertical space.
                TestDrawRow = False
                Try
                    DrawRow(P, Dr, g, Lasttop, H, DrawRowType.DrawCell, i, Transformx, Transformy, ScaleTransformX, ScaleTransformY)
                Catch ex As Exception
                End Try
                ' When the __Group__All value changes from the previous row, a thick green line
                ' marks the boundary just above the row just drawn. It runs across the full width
                ' of the columns.
                If Dr IsNot Nothing AndAlso P.CurrentDt?.Columns.Contains("__Group__All") = True AndAlso P.LastGroupAll <> Isnull(Dr("__Group__All"), "") Then
                    P.LastGroupAll = Isnull(Dr("__Group__All"), "")
                    g.DrawLine(New Pen(Color.ForestGreen, 3S), 0S + Transformx + If(P.ViewRowHeader, DefaultRowHeaderWidth, 0), Lasttop - 1S + Transformy, P.Columns(P.Columns.Count - 1).Left + P.Columns(P.Columns.Count - 1).Width + If(P.ViewRowHeader, DefaultRowHeaderWidth, 0) + Transformx, Lasttop - 1S + Transformy)
                End If
                If TestDrawRow Then Lasttop += H
                P.LastVisibleRow = i
                ' On screen, the row that crosses the bottom edge is still drawn, partly clipped,
                ' before the loop stops.
                If Lasttop > P.Height And P.IsGrid Then Exit For
            Next
            ' i equals Fin only when the loop ran through the last binding-source item. Only then
            ' is the empty new-row line drawn underneath. It shows the current row's data when the
            ' current cell sits on that new row.
            If P.IsGrid And Not P.NotInsertedRow And i = Fin And P.DrUnder Is Nothing Then
                Dr = If(P.CurrentCell IsNot Nothing AndAlso P.CurrentCell.Row = Fin, P.CurrentDr, Nothing)
                If P.Pol?.ParentPolymorphe Is Nothing OrElse Not IsSolde(P.Pol.ParentPolymorphe, P.Pol.ParentPolymorphe) OrElse P.NotCascadeLock Then
                    DrawRow(P, Dr, g, Lasttop, DefaultRowHeight * P.Zoom, DrawRowType.DrawCell, i, Transformx, Transformy, ScaleTransformX, ScaleTransformY)
                    Lasttop += DefaultRowHeight * P.Zoom
                End If
            End If
            If P.IsPolydyn Then
                ' The grandparent's _StopEvt flag is raised only while the parent container is
                ' resized to fit the painted height.
                CType(P.Pol.Parent.Parent, Polymorphe)._StopEvt = True
                P.Pol.Parent.Height = Lasttop
                CType(P.Pol.Parent.Parent, Polymorphe)._StopEvt = False
            End If
            If Not P.IsGrid Then
                ' In form mode the vertical scrollbar is shown when the content overflows and
                ' hidden again when it fits at scroll position 0. Each switch repaints once. The
                ' recursion ends because VSVisible has already changed.
                If Lasttop > P.Height Then
                    If Not P.VSVisible Then
                        P.Vs.Maximum = P.Columns(P.Columns.Count - 1).RowIndex
                        P.Vs.SmallChange = 1 : P.Vs.LargeChange = 1 : P.VSVisible = True
                        PolyGridInitPaint(P)
                        RefreshPolyGrid(P, g, False)
                    End If
                Else
                    If P.VSVisible And P.Vs.Value = 0 Then
                        P.VSVisible = False : PolyGridInitPaint(P)
                        RefreshPolyGrid(P, g, False)
                    End If
                End If
            End If
            ' The totals row is pinned to the bottom of the control, above the horizontal
            ' scrollbar when that is visible, and uses row index -9.
            If P.ViewTotal Then DrawRow(P, Nothing, g, P.Height - DefaultRowHeight - If(P.HSVisible, P.Hs.Height, 0), DefaultRowHeight, DrawRowType.DrawTotal, -9,
                                         Transformx, Transformy, ScaleTransformX, ScaleTransformY)
            If RefreshToPrint Then
                ' For printing, the grid is closed with a border line under the last row, and the
                ' rest of the area is blanked in white.
                g.DrawLine(New Pen(CType(Isnull(P.PDefaultBorderLineColorCell, GlobalFunctions.DefaultBorderLineColorCell), Color)), Transformx, Lasttop + Transformy + 1S, L, Lasttop + Transformy + 1S)
                g.FillRectangle(New SolidBrush(Color.White), New Rectangle(Transformx, Lasttop + Transformy + 1S, P.Width, P.Height - Lasttop))
            End If
        Catch ex As Exception
        End Try
        RefreshToPrint = False
        Return Lasttop
    End Function

    ''' <summary>
    ''' Paints a single row: the filter row, the title row, a data row or the totals row. In grid
    ''' mode every visible column is painted. In form mode only the cells whose RowIndex matches are
    ''' painted. Dr may be Nothing, which gives an empty or non-data row.
    ''' </summary>
    Public Sub DrawRow(ByVal P As PolyGrid, ByVal Dr As DataRow, ByVal g As Graphics, ByVal Top As Single, ByVal Height As Single, ByVal DrawRowState As GlobalPolymorphe.DrawRowType, ByVal RowIndex As Integer,
                   ByVal TransformX As Single, ByVal TransformY As Single, ByVal ScaleTransformX As Single, ByVal ScaleTransformY As Single)
        'This function are reserved for polygrid -- Controls -- commande --
        '--Draw content of a row
        '--Parameters
        '  Dr : DataRow to draw or nothing if DrawColumnHeader
        '  g : Grphics where row will be draw
        '  Top : Coordinates y of row
        '  Height : Height of row
        '  DrawRowState : DrawColumn if draw columns titles or drawrow if draw row of datas     
        '  RowIndex : Row index 
        If P.Hs.Value >= P.Columns.Count Then Exit Sub
        ' RDatas is replaced on every call, so it only ever holds the row being drawn right now.
        RDatas = New List(Of DataRow) From {Dr}
        With P.Columns
            ' Shifts the drawing so that the first visible column, the one at Hs.Value, starts
            ' just right of the row header, plus the caller's offset.
            g.TranslateTransform(If(P.ViewRowHeader, DefaultRowHeaderWidth, 0) - (If(P.Columns.Count = 0, 0, P.Columns(P.Hs.Value).Left)) + TransformX, 0 + TransformY)
            Dim Width As Int16
            Dim TextTitle As String = ""
            Dim Stf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            For Each Cell In P.Columns
                If DrawRowState = DrawRowType.DrawColumnTitle And Cell.Pivot IsNot Nothing Then
                    ' Pivot column names carry a group title between the first two characters and
                    ' the last "@@". For example "@@Sales@@Q1" gives "Sales". Neighbouring pivot
                    ' columns that share a title are merged into one banner over the top half of
                    ' the title row.
                    If Not Equals(TextTitle, Cell.FieldNameWithoutAccodance.Substring(2, Cell.FieldNameWithoutAccodance.LastIndexOf("@@") - 2)) Then
                        If Not Equals(TextTitle, "") Then
                            ' When the title changes, the banner for the previous run is drawn so
                            ' that it ends at the left edge of the current cell.
                            g.FillRectangle(New SolidBrush(Isnull(P.PDefaultBackColorTitleColumn, GlobalFunctions.DefaultBackColorTitleColumn)), New Rectangle(Cell.Left - Width, Top, Width, Height / 2))
                            g.DrawRectangle(Pens.White, New Rectangle(Cell.Left - Width, Top, Width, Height / 2))
                            g.DrawString(TextTitle, New Font(GlobalFunctions.DefaultFontTitleColumn, GlobalFunctions.DefaultFontSizeHeader), New SolidBrush(Color.Blue), New RectangleF(Cell.Left - Width, Top, Width, Height / 2), Stf)
                        End If
                        Width = 0 : TextTitle = Cell.FieldNameWithoutAccodance.Substring(2, Cell.FieldNameWithoutAccodance.LastIndexOf("@@") - 2)
                    End If
                    Width += Cell.Width
                End If
                ' These skip tests come after the pivot accumulation, so banner widths also count
                ' pivot columns that are scrolled out of view.
                If Not P.IsGrid And Cell.RowIndex <> RowIndex Then Continue For
                If P.IsGrid And .IndexOf(Cell) < P.Hs.Value Then Continue For
                ' Stops at the first column that starts beyond the visible width, measured from
                ' the first visible column.
                If Cell.Left - .Item(P.Hs.Value).Left > P.Width Then Exit For
                ' A failing cell is skipped so that the rest of the row still paints.
                Try : DrawCell(P, g, Cell, Dr, Top, Height, DrawRowState, RowIndex) : Catch : End Try
                ' In grid mode Cell.Top stays 0, because the cell's vertical place comes from the
                ' row being drawn. In form mode it records the layout line's top. Height is filled
                ' in only when it has not been set.
                Cell.Top = If(P.IsGrid, 0, Top)
                If Cell.Height = 0 Then Cell.Height = If(P.IsGrid, 0, Height)
            Next
            If Not Equals(TextTitle, "") Then
                ' The last pivot run is closed at the right edge of the last column.
                Dim Left As String = .Item(.Count - 1).Left + .Item(.Count - 1).Width
                g.FillRectangle(New SolidBrush(Isnull(P.PDefaultBackColorTitleColumn, GlobalFunctions.DefaultBackColorTitleColumn)), New Rectangle(Left - Width, Top, Width, Height / 2))
                g.DrawRectangle(Pens.White, New Rectangle(Left - Width, Top, Width, Height / 2))
                g.DrawString(TextTitle, New Font(GlobalFunctions.DefaultFontTitleColumn, GlobalFunctions.DefaultFontSizeHeader), New SolidBrush(Color.Blue), New RectangleF(Left - Width, Top, Width, Height / 2), Stf)
            End If
            ' Drops the column translation, and the caller's offsets with it, before the row
            ' header is drawn. This keeps the header fixed at x = 0 whatever the horizontal
            ' scroll, while keeping the caller's scale.
            g.ResetTransform() : g.ScaleTransform(ScaleTransformX, ScaleTransformY)
            If P.ViewRowHeader Then
                Dim Rc As Rectangle
                Rc = New Rectangle(0, Top, DefaultRowHeaderWidth, Height)
                g.FillRectangle(New SolidBrush(GlobalFunctions.HeaderColor1), Rc)
                g.DrawRectangle(New Pen(GlobalFunctions.HeaderColor2), Rc)
                ' The new-row line, whose index equals the binding-source count, gets a "*"
                ' marker.
                If RowIndex = P.Bs.Count Then
                    g.DrawString("*", P.FontTitle, New SolidBrush(GlobalFunctions.HeaderSelector), Rc, New StringFormat(StringFormatFlags.DirectionRightToLeft))
                ElseIf DrawRowState <> DrawRowType.DrawColumnTitle And DrawRowState <> 0 AndAlso P.CurrentCell IsNot Nothing AndAlso Dr Is P.CurrentDr Then
                    Dim ptf(2) As PointF
                    ptf(0) = New PointF(Rc.Left + 5, Rc.Top + 5)
                    ptf(1) = New PointF(Rc.Left + Rc.Width - 5, Rc.Top + Rc.Height / 2)
                    ptf(2) = New PointF(Rc.Left + 5, Rc.Top + Rc.Height - 5)
                    g.FillPolygon(New SolidBrush(GlobalFunctions.HeaderSelector), ptf)
                End If
            End If

        End With
    End Sub

End Module
