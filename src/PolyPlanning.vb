Imports System.Drawing.Drawing2D
Imports SQPZFunctions

''' <summary>
''' Planning of the PLANNING_TACHES rows shown by the Planning form: one column per day (the hours
''' of PLAGE_VISIBLE), one row per RESSOURCE, one bar per task from DEBUT to FIN. TACHE and
''' COMMENTAIRE are written in the bar, COULEUR colours it and ID_TACHE_PRECEDENTE links it to the
''' task with that ID.
''' </summary>
Public Class PolyPlanning
    Inherits UserControl

    Public Pg As PolyGrid
    ''' <summary>
    ''' True while the grid validates a value: no layout, test or drawing until it is False again.
    ''' </summary>
    Public _StopDo As Boolean = False
    ''' <summary>
    ''' Set by Init to the first day shown; only the date part of the start is kept.
    ''' </summary>
    Private _StartDate As Date = Date.Today
    ''' <summary>
    ''' Last day included in the range, Horizon × 7 − 1 days after _StartDate. With Horizon 2 from a
    ''' Monday it is the Sunday of the second week, so 14 days.
    ''' </summary>
    Private _EndDate As Date = Date.Today
    ''' <summary>
    ''' The table given to Init. GetTasks filters its rows again on every use, so rows edited in it
    ''' show up at the next layout.
    ''' </summary>
    Private _Tasks As DataTable
    Private _CurrentTask As DataRow
    ''' <summary>
    ''' One PolyDay per column, in date order. Hs.Value is an index into this list.
    ''' </summary>
    Private ReadOnly _Days As New List(Of PolyDay)
    ''' <summary>
    ''' Distinct RESSOURCE texts, sorted, rebuilt by each LayoutTasks call. A resource's index here
    ''' is its row, and Vs.Value is the first row shown.
    ''' </summary>
    Private ReadOnly _Resources As New List(Of String)
    ''' <summary>
    ''' Each entry is {predecessor, successor}. Rebuilt only by LoadLinks.
    ''' </summary>
    Private ReadOnly _Links As New List(Of DataRow())
    ''' <summary>
    ''' Rows that overlap another task of the same resource. TestSurcharge replaces the whole set,
    ''' so Draw never sees a half-built one.
    ''' </summary>
    Private _Surcharge As New HashSet(Of DataRow)
    ''' <summary>
    ''' Bar rectangles of the last on-screen paint, keyed by task row, used to hit-test clicks. A
    ''' task that crosses several days has one rectangle per day, in day order.
    ''' </summary>
    Private _Rects As New Dictionary(Of DataRow, List(Of RectangleF))
    ''' <summary>
    ''' Sizes in pixels: ResW is the resource column, HeadH the day header, RowH one resource row
    ''' and DayW one day column on screen.
    ''' </summary>
    Private Const ResW As Single = 150
    Private Const HeadH As Single = 40
    Private Const RowH As Single = 36
    Private Const DayW As Single = 160
    ''' <summary>
    ''' LargeChange 1 makes a click in either track move by one day or one resource.
    ''' </summary>
    Friend WithEvents Hs As New HScrollBar With {.Dock = DockStyle.Bottom, .LargeChange = 1}
    Friend WithEvents Vs As New VScrollBar With {.Dock = DockStyle.Right, .LargeChange = 1}
    Friend WithEvents CmnuPl As New ContextMenuStrip
    Friend WithEvents TSPrint As New ToolStripMenuItem With {.Text = "Imprimer le planning"}

    Public Sub New()
        ' Double buffering avoids flicker, because every scroll repaints the whole control.
        DoubleBuffered = True
        BackColor = DefaultBackColorPlanning
        Controls.Add(Hs)
        Controls.Add(Vs)
        CmnuPl.Items.Add(TSPrint)
        ContextMenuStrip = CmnuPl
    End Sub

    ''' <summary>
    ''' Days from Start over Horizon weeks, without Saturdays and Sundays when NoWeekEnd; each day
    ''' spans the hours of VisibleRange ("8;18"). Shown weekend days are non-working.
    ''' </summary>
    Public Sub Init(Start As Date, Horizon As Integer, NoWeekEnd As Boolean, VisibleRange As String, Tasks As DataTable)
        ' The added ";" guarantees a second part. "8;18" gives 8 and 18, while "8" alone gives
        ' {"8", ""}, so the day ends at 24.
        Dim R As String() = (VisibleRange & ";").Split(";"c)
        ' Val reads only a dot as the decimal separator, so "7,5" becomes "7.5" and gives 7.5
        ' hours.
        Dim H1 As Double = Val(R(0).Replace(",", "."))
        Dim H2 As Double = If(R(1).Trim = "", 24, Val(R(1).Replace(",", ".")))
        ' An empty or reversed range such as "18;8" falls back to the whole day, 0 to 24.
        If H2 <= H1 Then H1 = 0 : H2 = 24
        _StartDate = Start.Date
        ' A Horizon of 0 or less still shows one week.
        _EndDate = _StartDate.AddDays(Math.Max(Horizon, 1) * 7 - 1)
        _Tasks = Tasks
        _Days.Clear()
        Dim D As Date = _StartDate
        ' The loop includes _EndDate itself.
        While D <= _EndDate
            Dim WeekEnd As Boolean = D.DayOfWeek = DayOfWeek.Saturday Or D.DayOfWeek = DayOfWeek.Sunday
            If Not (NoWeekEnd And WeekEnd) Then
                Dim Pd As New PolyDay(D.AddHours(H1), D.AddHours(H2))
                ' A shown weekend day gets one non-working interval covering all its visible
                ' hours, shaded by Draw.
                If WeekEnd Then Pd.Nw.Add(New PolyDayDetail("", Pd.StartDate, Pd.StartDate, Pd.EndDate, Nothing))
                _Days.Add(Pd)
            End If
            D = D.AddDays(1)
        End While
        Hs.Minimum = 0
        ' Maximum is the last day index, so every day can become the first column. It is 0 when
        ' there are no days.
        Hs.Maximum = Math.Max(_Days.Count - 1, 0)
        Hs.Value = 0
        ' Overlaps and links are computed before the first paint; both return at once while
        ' _StopDo is set.
        TestSurcharge()
        LoadLinks()
        Invalidate()
    End Sub

    Public ReadOnly Property StartDate As Date
        Get
            Return _StartDate
        End Get
    End Property

    Public ReadOnly Property EndDate As Date
        Get
            Return _EndDate
        End Get
    End Property

    Public Property CurrentTask As DataRow
        Get
            Return _CurrentTask
        End Get
        Set(value As DataRow)
            _CurrentTask = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Scrolls so that the first day on or after D is the first column.
    ''' </summary>
    Public Sub GotoDate(D As Date)
        ' Finds the first day whose date is on or after D. A D after the last day gives −1 and
        ' falls back to the last day; with no days at all the scroll bar is left alone.
        Dim I As Integer = _Days.FindIndex(Function(x) x.StartDate.Date >= D.Date)
        If I < 0 Then I = _Days.Count - 1
        If I >= 0 Then Hs.Value = Math.Min(I, Hs.Maximum)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Highlights Dr and scrolls to its start and its resource when they are out of view.
    ''' </summary>
    Public Sub SelectCurrentTask(Dr As DataRow)
        If _StopDo Then Exit Sub
        _CurrentTask = Dr
        If Dr IsNot Nothing AndAlso Dr.RowState <> DataRowState.Deleted AndAlso Dr.RowState <> DataRowState.Detached AndAlso Dr.Table.Columns.Contains("DEBUT") AndAlso IsDate(Dr("DEBUT")) Then
            Dim I As Integer = _Days.FindIndex(Function(x) x.StartDate.Date >= CDate(Dr("DEBUT")).Date)
            ' Scrolls only when the start day is left of the first column or past the columns that
            ' fully fit (VisibleDays); otherwise the view stays put.
            If I >= 0 And (I < Hs.Value Or I >= Hs.Value + VisibleDays()) Then GotoDate(CDate(Dr("DEBUT")))
            ' Uses _Resources from the last layout, so a resource not yet laid out gives −1 and no
            ' vertical scroll.
            Dim J As Integer = _Resources.IndexOf(Isnull(Dr("RESSOURCE"), "").ToString)
            If J >= 0 And (J < Vs.Value Or J >= Vs.Value + VisibleRows()) Then Vs.Value = Math.Min(J, Vs.Maximum)
        End If
        ' Repaints even when nothing scrolled, so the thicker border of the current task appears.
        Invalidate()
    End Sub

    ''' <summary>
    ''' Marks the tasks of a resource that overlap another of its tasks.
    ''' </summary>
    Public Sub TestSurcharge()
        If _StopDo Then Exit Sub
        Dim S As New HashSet(Of DataRow)
        ' GetTasks has already dropped rows with bad dates or with FIN not after DEBUT, so the
        ' CDate calls below cannot fail. A null resource forms the "" group.
        For Each G In GetTasks().GroupBy(Function(x) Isnull(x("RESSOURCE"), "").ToString)
            Dim L As List(Of DataRow) = G.ToList
            For I As Integer = 0 To L.Count - 1
                For J As Integer = I + 1 To L.Count - 1
                    ' Strict comparisons, so tasks that only touch do not overlap: 8–10 and 10–12
                    ' are fine, while 8–10 and 9–11 are both marked.
                    If CDate(L(I)("DEBUT")) < CDate(L(J)("FIN")) And CDate(L(J)("DEBUT")) < CDate(L(I)("FIN")) Then
                        S.Add(L(I))
                        S.Add(L(J))
                    End If
                Next
            Next
        Next
        ' Each pair is compared once (J > I), so the work grows with the square of the task count
        ' per resource.
        _Surcharge = S
    End Sub

    ''' <summary>
    ''' Reads the links ID_TACHE_PRECEDENTE → ID between the current tasks; links to a deleted
    ''' task are dropped.
    ''' </summary>
    Public Sub LoadLinks()
        If _StopDo Then Exit Sub
        _Links.Clear()
        ' Without both ID columns the list stays empty and Draw shows no arrows.
        If _Tasks Is Nothing OrElse Not (_Tasks.Columns.Contains("ID") And _Tasks.Columns.Contains("ID_TACHE_PRECEDENTE")) Then Exit Sub
        Dim Tasks As List(Of DataRow) = GetTasks()
        For Each Dr As DataRow In Tasks
            ' IDs are compared as text, so a numeric ID and the same digits stored as text match.
            Dim P As String = Isnull(Dr("ID_TACHE_PRECEDENTE"), "").ToString
            If P = "" Then Continue For
            ' The predecessor is the first task with that ID among the drawable tasks. One that
            ' GetTasks filtered out (other planning, bad dates, deleted) gives no link.
            Dim Pred As DataRow = Tasks.FirstOrDefault(Function(x) Isnull(x("ID"), "").ToString = P)
            If Pred IsNot Nothing Then _Links.Add({Pred, Dr})
        Next
    End Sub

    ''' <summary>
    ''' Opens the print dialog of the planning.
    ''' </summary>
    Public Overloads Sub Print()
        ' The print form reads its data from this control through LoadData and is disposed once
        ' its modal dialog closes.
        Dim F As New PrintPlanning
        F.LoadData(Me)
        F.ShowDialog(Me)
        F.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the days from From up to To (excluded) in W x H and returns the width used.
    ''' </summary>
    Public Overloads Function Print(G As Graphics, W As Integer, H As Integer, From As Date, [To] As Date) As Single
        ' From is included and To is excluded, both compared by date only.
        Dim Days As List(Of PolyDay) = _Days.Where(Function(x) x.StartDate.Date >= From.Date And x.StartDate.Date < [To].Date).ToList
        ' Day width shrinks to fit but never exceeds DayW. With W 1110 and 8 days: (1110 − 150) /
        ' 8 = 120.
        Dim Dw As Single = If(Days.Count = 0, 0, Math.Min(DayW, (W - ResW) / Days.Count))
        ' Row height fits all resources in H, between 12 and RowH. With H 400 and 30 resources:
        ' (400 − 40) / 30 = 12. The count comes from the last layout, before Draw lays out again.
        Dim Rh As Single = If(_Resources.Count = 0, RowH, Math.Min(RowH, Math.Max(12, (H - HeadH) / _Resources.Count)))
        ' Printing always starts at the first resource. Passing Nothing for Rects leaves the
        ' on-screen hit-test rectangles untouched.
        Return Draw(G, Days, Dw, Rh, W, H, 0, Nothing)
    End Function

    Private Function GetTasks() As List(Of DataRow)
        Dim L As New List(Of DataRow)
        ' A missing DEBUT, FIN or RESSOURCE column gives an empty list, so nothing is drawn,
        ' overlapped or linked.
        If _Tasks Is Nothing OrElse Not (_Tasks.Columns.Contains("DEBUT") And _Tasks.Columns.Contains("FIN") And _Tasks.Columns.Contains("RESSOURCE")) Then Return L
        Dim F As Planning = TryCast(FindForm(), Planning)
        For Each Dr As DataRow In _Tasks.Rows
            If Dr.RowState = DataRowState.Deleted Or Dr.RowState = DataRowState.Detached Then Continue For
            ' Inside a Planning form, rows whose PLANNING differs from the form's Id belong to
            ' another planning and are skipped.
            If F IsNot Nothing AndAlso _Tasks.Columns.Contains("PLANNING") AndAlso Isnull(Dr("PLANNING"), "").ToString <> F.Id Then Continue For
            ' FIN must be strictly after DEBUT, so zero-length and reversed tasks never appear.
            If IsDate(Dr("DEBUT")) And IsDate(Dr("FIN")) AndAlso CDate(Dr("FIN")) > CDate(Dr("DEBUT")) Then L.Add(Dr)
        Next
        Return L
    End Function

    ''' <summary>
    ''' Cuts each task into the days it crosses (PolyDay.Tk) and lists the resources.
    ''' </summary>
    Private Sub LayoutTasks()
        Dim Tasks As List(Of DataRow) = GetTasks()
        _Resources.Clear()
        ' Resources are sorted by text, so tasks without a resource ("") form the first row.
        _Resources.AddRange(Tasks.Select(Function(x) Isnull(x("RESSOURCE"), "").ToString).Distinct.OrderBy(Function(x) x))
        For Each Pd As PolyDay In _Days
            Pd.Tk.Clear()
            For Each Dr As DataRow In Tasks
                ' Each task is clipped to the visible hours of the day. With range 8–18, a task
                ' from Monday 16:00 to Tuesday 10:00 gives a Monday piece 16–18 and a Tuesday
                ' piece 8–10; its night hours are not drawn.
                Dim S As Date = If(CDate(Dr("DEBUT")) > Pd.StartDate, CDate(Dr("DEBUT")), Pd.StartDate)
                Dim E As Date = If(CDate(Dr("FIN")) < Pd.EndDate, CDate(Dr("FIN")), Pd.EndDate)
                ' E > S drops days the task does not reach, and tasks lying wholly outside the
                ' visible hours.
                If E > S Then Pd.Tk.Add(New PolyDayDetail(Isnull(Dr("RESSOURCE"), "").ToString, Pd.StartDate, S, E, Dr))
            Next
        Next
        Vs.Maximum = Math.Max(_Resources.Count - 1, 0)
    End Sub

    Private Function VisibleDays() As Integer
        ' Counts only whole columns, at least 1. With a width of 900 and a scroll bar of 17: (900
        ' − 17 − 150) / 160 = 4.58, so 4.
        Return Math.Max(1, CInt(Math.Floor((ClientSize.Width - Vs.Width - ResW) / DayW)))
    End Function

    Private Function VisibleRows() As Integer
        ' Same rule for rows: only whole rows below the header, at least 1.
        Return Math.Max(1, CInt(Math.Floor((ClientSize.Height - Hs.Height - HeadH) / RowH)))
    End Function

    ''' <summary>
    ''' Shared by the screen and by printing; the caller picks the days, the sizes and the first
    ''' resource row. Returns the width actually used.
    ''' </summary>
    Private Function Draw(G As Graphics, Days As List(Of PolyDay), Dw As Single, Rh As Single, W As Single, H As Single, FirstRes As Integer, Rects As Dictionary(Of DataRow, List(Of RectangleF))) As Single
        If Rects Is Nothing Then Rects = New Dictionary(Of DataRow, List(Of RectangleF))
        ' The layout is redone at every draw, so edits to the table show without Init. Overlap
        ' colours and arrows change only through TestSurcharge and LoadLinks.
        LayoutTasks()
        ' Used is the right edge of the last day column; fills and lines stop there.
        Dim Used As Single = ResW + Days.Count * Dw
        Dim LinePen As New Pen(DefaultLineColorPlanning)
        Dim Sf As New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        G.FillRectangle(New SolidBrush(DefaultBackColorPlanning), 0, 0, Used, H)
        G.FillRectangle(New SolidBrush(DefaultBackColorTimeLinePlanning), ResW, 0, Used - ResW, HeadH)
        G.FillRectangle(New SolidBrush(DefaultBackColorRessourcePlanning), 0, HeadH, ResW, H - HeadH)
        For I As Integer = 0 To Days.Count - 1
            Dim Pd As PolyDay = Days(I)
            Dim X As Single = ResW + I * Dw
            For Each N As PolyDayDetail In Pd.Nw
                ' Non-working intervals are scaled by their share of the day's duration;
                ' Math.Max(…, 1) avoids a division by zero.
                G.FillRectangle(New SolidBrush(DefaultBackColorNWPlanning), CSng(X + N.StartDuring / Math.Max(Pd.During, 1) * Dw), HeadH, CSng(N.During / Math.Max(Pd.During, 1) * Dw), H - HeadH)
            Next
            G.DrawString(Pd.StartDate.ToString("ddd dd/MM"), DefaultFontTitlePlanning, Brushes.Black, New RectangleF(X + 2, 2, Dw - 4, HeadH / 2), Sf)
            ' One tick per hour, labelled when there is room.
            Dim Hr As Date = Pd.StartDate.Date.AddHours(Math.Ceiling(Pd.StartDate.TimeOfDay.TotalHours))
            While Hr < Pd.EndDate And Pd.During > 0
                ' The minute offset is divided by During, so During is taken here in minutes.
                Dim Xh As Single = X + CSng(DateDiff(DateInterval.Minute, Pd.StartDate, Hr) / Pd.During * Dw)
                G.DrawLine(LinePen, Xh, HeadH - 5, Xh, HeadH)
                ' Hour labels appear only when an hour gets at least 18 px. With Dw 160, a 10-hour
                ' day gives 16 px and no labels; an 8-hour day gives 20 px and labels.
                If Dw / (Pd.During / 60) >= 18 Then G.DrawString(Hr.Hour.ToString, DefaultFontCommentPlanning, Brushes.Black, Xh, HeadH / 2)
                Hr = Hr.AddHours(1)
            End While
            G.DrawLine(LinePen, X, 0, X, H)
        Next
        For R As Integer = FirstRes To _Resources.Count - 1
            Dim Y As Single = HeadH + (R - FirstRes) * Rh
            ' Rows whose top is below H are not drawn.
            If Y > H Then Exit For
            G.DrawString(_Resources(R), DefaultFontTitlePlanning, Brushes.Black, New RectangleF(4, Y + 2, ResW - 8, Rh - 4), Sf)
            G.DrawLine(LinePen, 0, Y + Rh, Used, Y + Rh)
        Next
        For I As Integer = 0 To Days.Count - 1
            Dim Pd As PolyDay = Days(I)
            ' Days without duration are skipped, which avoids dividing by zero below.
            If Pd.During <= 0 Then Continue For
            For Each T As PolyDayDetail In Pd.Tk
                ' Rows above the first shown resource give a negative R and are skipped, as are
                ' rows below H.
                Dim R As Integer = _Resources.IndexOf(T.Resource) - FirstRes
                If R < 0 Or HeadH + R * Rh > H Then Continue For
                ' The bar starts at its share of the day from the column's left edge, is at least
                ' 2 px wide so short tasks stay visible, and is inset 3 px at top and bottom.
                Dim Rc As New RectangleF(ResW + I * Dw + T.StartDuring / Pd.During * Dw, HeadH + R * Rh + 3, Math.Max(T.During / Pd.During * Dw, 2), Rh - 6)
                ' The overlap colour wins over COULEUR; without either, the bar is LightSteelBlue.
                Dim Back As Color = If(_Surcharge.Contains(T.Dr), DefaultBackColorSurchargePlanning, If(T.Dr.Table.Columns.Contains("COULEUR"), GetColor(T.Dr("COULEUR"), Color.LightSteelBlue), Color.LightSteelBlue))
                G.FillRectangle(New SolidBrush(Back), Rc)
                ' The current task is found by reference, so CurrentTask must be the same DataRow
                ' instance as in the table.
                G.DrawRectangle(New Pen(Color.Black, If(T.Dr Is _CurrentTask, 3, 1)), Rc.X, Rc.Y, Rc.Width, Rc.Height)
                If T.Dr.Table.Columns.Contains("TACHE") Then G.DrawString(Isnull(T.Dr("TACHE"), "").ToString, DefaultFontTitlePlanning, Brushes.Black, Rc, Sf)
                ' The comment is drawn only when the bar is taller than the title font plus the
                ' comment font.
                If T.Dr.Table.Columns.Contains("COMMENTAIRE") And Rc.Height > DefaultFontTitlePlanning.Height + DefaultFontCommentPlanning.Height Then
                    G.DrawString(Isnull(T.Dr("COMMENTAIRE"), "").ToString, DefaultFontCommentPlanning, Brushes.Black, New RectangleF(Rc.X, Rc.Y + DefaultFontTitlePlanning.Height, Rc.Width, Rc.Height - DefaultFontTitlePlanning.Height), Sf)
                End If
                ' Pieces are added in day order, so First is the piece on the task's first shown
                ' day and Last the piece on its last.
                If Not Rects.ContainsKey(T.Dr) Then Rects(T.Dr) = New List(Of RectangleF)
                Rects(T.Dr).Add(Rc)
            Next
        Next
        ' A link goes from the end of the preceding task to the start of the next one.
        Dim LinkPen As New Pen(DefaultLinkColorPlanning, 2) With {.CustomEndCap = New AdjustableArrowCap(4, 4)}
        For Each L As DataRow() In _Links
            ' An arrow is drawn only when both tasks have at least one piece drawn in this call.
            If Rects.ContainsKey(L(0)) And Rects.ContainsKey(L(1)) Then
                Dim A As RectangleF = Rects(L(0)).Last
                Dim B As RectangleF = Rects(L(1)).First
                ' From the middle of the right edge of the predecessor's last piece to the middle
                ' of the left edge of the successor's first piece.
                G.DrawLine(LinkPen, A.Right, A.Top + A.Height / 2, B.Left, B.Top + B.Height / 2)
            End If
        Next
        ' The header and resource separators are drawn last so bars never cover them.
        G.DrawLine(LinePen, 0, HeadH, Used, HeadH)
        G.DrawLine(LinePen, ResW, 0, ResW, H)
        Return Used
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        If _StopDo Then Exit Sub
        ' One day more than fully fits, so the partly visible last column is drawn too.
        Dim Days As List(Of PolyDay) = _Days.Skip(Hs.Value).Take(VisibleDays() + 1).ToList
        Dim Rects As New Dictionary(Of DataRow, List(Of RectangleF))
        ' The whole client area is cleared because Draw fills only up to Used.
        e.Graphics.Clear(DefaultBackColorPlanning)
        Draw(e.Graphics, Days, DayW, RowH, ClientSize.Width - Vs.Width, ClientSize.Height - Hs.Height, Vs.Value, Rects)
        ' Clicks hit what was last painted; the dictionary is swapped only after a full paint.
        _Rects = Rects
    End Sub

    Private Sub Scroll_ValueChanged(sender As Object, e As EventArgs) Handles Hs.ValueChanged, Vs.ValueChanged
        Invalidate()
    End Sub

    ''' <summary>
    ''' A click on a bar makes its task current here and in the task grid.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' The first bar containing the point wins, in dictionary order.
        Dim Dr As DataRow = _Rects.Where(Function(x) x.Value.Any(Function(r) r.Contains(e.Location))).Select(Function(x) x.Key).FirstOrDefault
        If Dr Is Nothing Then Exit Sub
        ' Going through the property repaints the new highlight.
        CurrentTask = Dr
        If Pg IsNot Nothing AndAlso Pg.Bs IsNot Nothing Then
            For I As Integer = 0 To Pg.Bs.Count - 1
                ' The row is found by reference in the grid's binding source; a row the binding
                ' source does not show is not selected in the grid.
                If CType(Pg.Bs(I), DataRowView).Row Is Dr Then Pg.SelectedRow(I) : Exit For
            Next
        End If
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Ctrl+P opens the print dialog from anywhere inside the control.
        If keyData = (Keys.Control Or Keys.P) Then Print() : Return True
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub TSPrint_Click(sender As Object, e As EventArgs) Handles TSPrint.Click
        Print()
    End Sub
End Class
