''' <summary>
''' Shows a modal year calendar: twelve months drawn by hand in three bands of four, each month a
''' six-week grid of days beside a week-number column, with a toolbar to change year, jump to today,
''' or close with Ok, Cancel or Ignore. LoadData must run once before the form is shown, since it
''' creates the columns of DtX, sets the selection and bounds and fills CBYear, whose change handler
''' fills Months. Each paint redraws the grid from Months and rebuilds DtX as a table of on-screen
''' rectangles with the date range each one covers. The mouse handlers hit-test DtX through
''' SetSelectedDates, which clamps the range and calls UpdateLblDate to show the selection and
''' repaint. The caller reads FirstSelectedDate and LastSelectedDate after the dialog returns.
''' </summary>
Public Class PolyCal3
    Inherits BaseForm
    Public FirstSelectedDate As Date
    Public LastSelectedDate As Date
    Public MaxDate As Date
    Public MinDate As Date

    Public MultiSelect As Boolean
    Public NoWeekEnd As Boolean
    ''' <summary>
    ''' Recomputed on every paint from the form size and also used by SetSelectedDates to find the
    ''' top-left year cell.
    ''' </summary>
    Dim ColumnWidth As Integer
    Dim RowHeight As Integer
    ' Set while the two dates are held swapped, after a drag ended before the pressed day.
    Dim Reversed As Boolean

    ''' <summary>
    ''' First index is the month (0 to 11), second the cell (0 to 41): six weeks of days starting on
    ''' the Monday on or before the 1st, so every month fits whatever its length or starting day.
    ''' </summary>
    Dim Months(11, 41) As Date
    ''' <summary>
    ''' One row per clickable cell, in client pixels, with the range d1 to d2 that clicking it
    ''' selects. It is cleared and refilled on each paint, so hit-testing always uses the last drawn
    ''' layout.
    ''' </summary>
    Dim DtX As New DataTable
    Dim L As List(Of Cal3)

    ''' <summary>
    ''' A year of 1900 stands for no date and becomes today, an end before the start collapses to
    ''' the start, and all dates lose their time part. The year list spans ten years either side of
    ''' today, widened to reach the start year: if that is 15 years back, the list runs from today's
    ''' year minus 15 to today's year plus 10.
    ''' </summary>
    Sub LoadData(Title As String, _FirstSelectDate As Date, _LastSelectedDate As Date, _MinDate As Date, _MaxDate As Date, _MultiSelect As Boolean, _NoWeekEnd As Boolean)
        DtX.Columns.Add("left", GetType(Long))
        DtX.Columns.Add("top", GetType(Long))
        DtX.Columns.Add("width", GetType(Long))
        DtX.Columns.Add("height", GetType(Long))
        DtX.Columns.Add("d1", GetType(Date))
        DtX.Columns.Add("d2", GetType(Date))

        NoWeekEnd = _NoWeekEnd
        If _FirstSelectDate.Year = 1900 Then _FirstSelectDate = Today
        If _LastSelectedDate < _FirstSelectDate Then _LastSelectedDate = _FirstSelectDate
        FirstSelectedDate = _FirstSelectDate.Date
        LastSelectedDate = _LastSelectedDate.Date
        MinDate = _MinDate.Date
        MaxDate = _MaxDate.Date
        MultiSelect = _MultiSelect
        Me.Text = Title
        For i As Integer = Math.Min(Date.Today.Year - 10, _FirstSelectDate.Year) To Math.Max(Date.Today.Year + 10, _FirstSelectDate.Year)
            CBYear.Items.Add(i)
        Next
        ' Setting the item raises CBYear_SelectedIndexChanged, which fills Months; the items must
        ' already be in the list.
        CBYear.SelectedItem = _FirstSelectDate.Year
        UpdateLblDate()
    End Sub
    ''' <summary>
    ''' Changing SelectedIndex refills Months for the new year. With Shift held in multi-select mode
    ''' only the shown year moves and the range is kept; otherwise both dates become the start date
    ''' one year on, collapsing any range.
    ''' </summary>
    Private Sub TsPlus_Click(sender As Object, e As EventArgs) Handles TsPlus.Click
        If CBYear.SelectedIndex = CBYear.Items.Count - 1 Then Exit Sub
        CBYear.SelectedIndex += 1
        If My.Computer.Keyboard.ShiftKeyDown And MultiSelect Then Exit Sub
        Dim d As Date = FirstSelectedDate.AddYears(1)
        FirstSelectedDate = d
        LastSelectedDate = d
        UpdateLblDate()
    End Sub

    ''' <summary>
    ''' Mirror of TsPlus_Click, one year back, stopping at the first year in the list.
    ''' </summary>
    Private Sub TSMoins_Click(sender As Object, e As EventArgs) Handles TSMoins.Click
        If CBYear.SelectedIndex = 0 Then Exit Sub
        CBYear.SelectedIndex -= 1
        If My.Computer.Keyboard.ShiftKeyDown And MultiSelect Then Exit Sub
        Dim d As Date = FirstSelectedDate.AddYears(-1)
        FirstSelectedDate = d
        LastSelectedDate = d
        UpdateLblDate()
    End Sub

    ''' <summary>
    ''' Today's year is always in CBYear because LoadData lists ten years either side of it.
    ''' </summary>
    Private Sub TSToday_Click(sender As Object, e As EventArgs) Handles TSToday.Click
        FirstSelectedDate = Today
        LastSelectedDate = Today
        CBYear.SelectedItem = Date.Today.Year
        UpdateLblDate()
    End Sub

    ''' <summary>
    ''' MsgBoxResult.Ok, Cancel and Ignore have the same numeric values as DialogResult.OK, Cancel
    ''' and Ignore, so the caller sees the matching DialogResult.
    ''' </summary>
    Private Sub TSApply_Click(sender As Object, e As EventArgs) Handles TSApply.Click
        Me.DialogResult = MsgBoxResult.Ok
        Close()
    End Sub

    Private Sub TSCancel_Click(sender As Object, e As EventArgs) Handles TSCancel.Click
        Me.DialogResult = MsgBoxResult.Cancel
        Close()
    End Sub
    ''' <summary>
    ''' Gives the caller a third outcome, Ignore, distinct from Ok and Cancel.
    ''' </summary>
    Private Sub TsNullValue_Click(sender As Object, e As EventArgs) Handles TsNullValue.Click
        Me.DialogResult = MsgBoxResult.Ignore
        Close()
    End Sub

    Private Sub CBYear_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBYear.SelectedIndexChanged
        For Month As Integer = 0 To 11
            ' The 1st of the month is built from its numeric parts, whatever the current culture.
            Dim d As Date = New Date(CInt(CBYear.SelectedItem), Month + 1, 1)
            ' Moves back to Monday: Sunday (0) goes back 6 days, any other day goes back DayOfWeek
            ' - 1. A 1st on Wednesday (3) moves back 2 days; a 1st on Monday stays put.
            d = d.AddDays(If(d.DayOfWeek = 0, -6, -d.DayOfWeek + 1))

            For index = 0 To 41
                Months(Month, index) = d.AddDays(index)
            Next
        Next
        ' Repaints so the new grid is drawn and DtX is rebuilt for hit-testing.
        Me.Refresh()
    End Sub


    Private Sub PolyCal3_Keydown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then TSApply_Click(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then TSCancel_Click(Nothing, Nothing)
    End Sub
    '-----------------------------------------
    Private Sub PolyCal3_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        Dim brush As System.Drawing.SolidBrush
        Dim r As Rectangle
        Dim txt As String
        Dim d As Date
        Dim number As Integer
        Try
            ' The width is split into 32 columns, four months of one week column plus seven day
            ' columns; the height under the toolbar is split into 23 rows.
            ColumnWidth = CInt((Me.Width - 6) / 32 - 1)
            RowHeight = CInt((Me.Height - TS.Height - 6) / 23 - 1)
            DtX.Rows.Clear()
            ' Fill for selected days, disposed at the end of the paint.
            brush = New SolidBrush(Color.FromKnownColor(KnownColor.Highlight))
            txt = ""
            Dim top As Integer = TS.Height + 3
            Dim sf As New StringFormat
            ' Week number of the start date; every week cell in the grid with the same number is
            ' drawn in blue.
            Dim FromWeek As Integer = Globalization.CultureInfo.CurrentCulture.Calendar.GetWeekOfYear(FirstSelectedDate, Globalization.CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            Dim fb As New Font("Arial", 10)    'font blue
            Dim fd As New Font("Arial", 12)    'font date header

            ' Header row: the eight labels (week column, then Monday to Sunday) are repeated over
            ' the four month columns.
            For i As Integer = 0 To 7
                Select Case i
                    Case 0
                        txt = "Sem"
                    Case 1
                        txt = "Lun"
                    Case 2
                        txt = "Mar"
                    Case 3
                        txt = "Mer"
                    Case 4
                        txt = "Jeu"
                    Case 5
                        txt = "Ven"
                    Case 6
                        txt = "Sam"
                    Case 7
                        txt = "Dim"
                End Select
                Dim fn As Font = fb     'font normale
                Dim TextColor As Color = Color.Black
                For col As Integer = 0 To 3
                    r = New Rectangle(3 + ColumnWidth * i + ColumnWidth * col * 8, top, ColumnWidth, RowHeight)
                    e.Graphics.FillRectangle(If(txt = "Sem", Brushes.LightBlue, Brushes.LightGray), r)
                    e.Graphics.DrawRectangle(Pens.Black, r)
                    fn = fb
                    TextColor = Color.Black
                    ' Maps DayOfWeek to the label index, Monday 1 to Sunday 7: Sunday is (0 + 6)
                    ' mod 7 + 1 = 7, Monday is (1 + 6) mod 7 + 1 = 1.
                    If (CInt(FirstSelectedDate.DayOfWeek) + 6) Mod 7 + 1 = i Then
                        ' Works out (month - 1) mod 4, the column of the start date's month within
                        ' its band: July gives 7 - 4 - 1 = 2, the third column. That label is
                        ' drawn bold and blue.
                        If FirstSelectedDate.Month - (If(FirstSelectedDate.Month <= 4, 0, If(FirstSelectedDate.Month <= 8, 4, 8))) - 1 = col Then
                            fn = New Font("Arial", 10, FontStyle.Bold)
                            TextColor = Color.Blue
                        End If
                    End If
                    Using br As New SolidBrush(TextColor)
                        e.Graphics.DrawString(txt, fn, br, r, sf)
                    End Using
                    ' Only the bold font made in this pass is disposed; fb is still needed.
                    If fn IsNot fb Then fn.Dispose()
                Next
            Next
            top += RowHeight
            fb.Dispose()
            ' The 10-point font is swapped for a 9-point one used for week numbers and days.
            fb = New Font("Arial", 9, FontStyle.Regular)    ' font small

            For NM = 0 To 2
                For deco_month = 0 To 3
                    ' Cell 7 always falls inside the month, because cell 0 is at most six days
                    ' before the 1st; the next line rewinds it to the 1st.
                    d = Months(deco_month + NM * 4, 7)
                    d = d.AddDays(-d.Day + 1)
                    r = New Rectangle(3 + deco_month * ColumnWidth * 8, top, ColumnWidth * 8, RowHeight)
                    Using sb As New SolidBrush(GetColorSeason(d.Month))
                        e.Graphics.FillRectangle(sb, r)
                    End Using
                    e.Graphics.DrawRectangle(Pens.LightGray, r)
                    e.Graphics.DrawString(d.ToString("MMMM yy"), fd, Brushes.Black, r, sf)
                    ' A month title cell selects the whole month, from the 1st to the day before
                    ' the next 1st.
                    DtX.Rows.Add(r.Left, r.Top, r.Width, r.Height, d, d.AddMonths(1).AddDays(-1))
                Next

                top += RowHeight
                For row As Integer = 0 To 5
                    For nth As Integer = 0 To 3
                        d = Months(nth + NM * 4, row * 7)
                        ' The 1-based month shown in this column, NM * 4 + nth + 1, used to grey
                        ' out days that belong to neighbouring months.
                        Select Case NM
                            Case 0
                                number = nth + 1
                            Case 1
                                number = nth + 5
                            Case 2
                                number = nth + 9
                        End Select
                        r = New Rectangle(3 + nth * ColumnWidth * 8, top, ColumnWidth, RowHeight)
                        e.Graphics.FillRectangle(Brushes.LightBlue, r)
                        e.Graphics.DrawRectangle(Pens.LightGray, r)
                        Dim weeknum = Globalization.CultureInfo.CurrentCulture.Calendar.GetWeekOfYear(d, Globalization.CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
                        e.Graphics.DrawString(weeknum, fb, If(weeknum = FromWeek, Brushes.Blue, Brushes.Black), r, sf)
                        ' A week cell covers Monday to Sunday, which can run into the neighbouring
                        ' month.
                        DtX.Rows.Add(r.Left, r.Top, r.Width, r.Height, d, d.AddDays(6))
                        For day = 0 To 6
                            d = Months(nth + NM * 4, row * 7 + day)
                            r = New Rectangle(3 + (nth * ColumnWidth * 8) + ((day + 1) * ColumnWidth), top, ColumnWidth, RowHeight)
                            ' A day is highlighted only if it is in range and belongs to this
                            ' month, so overflow days stay grey even when selected.
                            e.Graphics.FillRectangle(If(FirstSelectedDate <= d And LastSelectedDate >= d And d.Month = number, CType(brush, Brush), If(d.Month <> number, Brushes.LightGray, Brushes.White)), r)
                            e.Graphics.DrawRectangle(Pens.LightGray, r)
                            ' Days outside MinDate to MaxDate are grey; weekend days inside it are
                            ' steel blue, or grey when NoWeekEnd is set; other days are black.
                            e.Graphics.DrawString(d.ToString("dd"), fb, If(d.DayOfWeek = DayOfWeek.Sunday Or d.DayOfWeek = DayOfWeek.Saturday, If(d >= MinDate And d <= MaxDate, If(NoWeekEnd, Brushes.LightGray, Brushes.SteelBlue), Brushes.LightGray), If(d >= MinDate And d <= MaxDate, Brushes.Black, Brushes.LightGray)), r, sf)
                            If d.Date = Now.Date() Then
                                Using rp As New Pen(Color.Red, 3)
                                    e.Graphics.DrawEllipse(rp, New Rectangle(r.Left + 5, r.Top + 5, r.Width - 10, r.Height - 10))
                                End Using
                            End If
                            ' Overflow days also get a row, so clicking a grey cell selects that
                            ' date in the neighbouring month.
                            DtX.Rows.Add(r.Left, r.Top, r.Width, r.Height, d, d)
                        Next
                    Next
                    top += RowHeight
                Next
            Next
            fb.Dispose()
            fd.Dispose()
            sf.Dispose()
            brush.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    '------------Font couleur pour la décoration-----------------------------

    Private Function GetColorSeason(Month As Integer) As Color
        ' One colour per quarter, used for the month title backgrounds.
        If Month <= 3 Then Return Color.SlateGray
        If Month <= 6 Then Return Color.GreenYellow
        If Month <= 9 Then Return Color.OrangeRed
        Return Color.Orange
    End Function

    '-------Start selectDate-----------------------------------------------
    Private Sub PolyCal3_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
        ' A plain left click sets both ends from the clicked cell; with Shift held, only the end
        ' moves.
        Try
            If e.Button <> MouseButtons.Left Then Exit Sub
            If My.Computer.Keyboard.ShiftKeyDown Then
                SetSelectedDates(e.X, e.Y, "last")
            Else
                SetSelectedDates(e.X, e.Y, "*")
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' While the left button is held, multi-select or Shift extends only the end, so a drag selects
    ''' a range; otherwise the single date follows the cursor.
    ''' </summary>
    Private Sub PolyCal3_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        Try
            If e.Button <> MouseButtons.Left Then Exit Sub
            If My.Computer.Keyboard.ShiftKeyDown Or MultiSelect = True Then
                SetSelectedDates(e.X, e.Y, "last")
            Else
                SetSelectedDates(e.X, e.Y, "*")
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' WhatsDate "*" sets both ends from the cell and "last" only the end. Values are late-bound
    ''' objects from DtX.
    ''' </summary>
    Private Sub SetSelectedDates(x As Integer, y As Integer, WhatsDate As String)
        ' Undoes the previous swap so the pressed date is the start again, letting a drag cross
        ' back over it. Pressing the 10th and dragging to the 5th swaps to 5..10; moving on to the
        ' 12th restores 10 as the start, giving 10..12.
        If Reversed Then
            Dim t0 As Date = FirstSelectedDate
            FirstSelectedDate = LastSelectedDate
            LastSelectedDate = t0
            Reversed = False
        End If
        ' The top-left header cell selects the whole shown year. Day and month are both 1, so the
        ' culture's day/month order does not change the parse.
        If x < ColumnWidth And y < TS.Height + 3 + RowHeight Then
            FirstSelectedDate = CDate("01/01/" & CBYear.SelectedItem.ToString)
            LastSelectedDate = FirstSelectedDate.AddYears(1).AddDays(-1)
        Else
            For Each item As DataRow In DtX.Rows
                ' The bounds are inclusive, so a point on a shared edge matches two cells, and the
                ' row added later to DtX wins.
                If item.Item("left") <= x And item.Item("top") <= y And item.Item("left") + item.Item("width") >= x And item.Item("top") + item.Item("height") >= y Then
                    If WhatsDate = "*" Or WhatsDate = "first" Then FirstSelectedDate = CDate(item.Item("d1"))
                    If WhatsDate = "*" Or WhatsDate = "last" Then LastSelectedDate = CDate(item.Item("d2"))
                End If
            Next
        End If
        ' In multi-select only the start is raised to MinDate and only the end lowered to MaxDate;
        ' in single mode the one date is clamped both ways and copied to the end.
        If MultiSelect Then
            If LastSelectedDate < FirstSelectedDate Then
                Dim t As Date = FirstSelectedDate
                FirstSelectedDate = LastSelectedDate
                LastSelectedDate = t
                Reversed = True
            End If
            If FirstSelectedDate < MinDate Then FirstSelectedDate = MinDate
            If LastSelectedDate > MaxDate Then LastSelectedDate = MaxDate
        Else
            If FirstSelectedDate < MinDate Then FirstSelectedDate = MinDate
            If FirstSelectedDate > MaxDate Then FirstSelectedDate = MaxDate
            LastSelectedDate = FirstSelectedDate
        End If
        ' Saturday and Sunday are pulled back to the preceding Friday, or moved on to the next
        ' Monday when that Friday is below MinDate. This runs after the min/max clamp.
        If NoWeekEnd = True Then
            If FirstSelectedDate.DayOfWeek = DayOfWeek.Sunday Then FirstSelectedDate = FirstSelectedDate.AddDays(If(FirstSelectedDate.AddDays(-2) < MinDate, 1, -2))
            If FirstSelectedDate.DayOfWeek = DayOfWeek.Saturday Then FirstSelectedDate = FirstSelectedDate.AddDays(If(FirstSelectedDate.AddDays(-1) < MinDate, 2, -1))
            If LastSelectedDate.DayOfWeek = DayOfWeek.Sunday Then LastSelectedDate = LastSelectedDate.AddDays(If(LastSelectedDate.AddDays(-2) < MinDate, 1, -2))
            If LastSelectedDate.DayOfWeek = DayOfWeek.Saturday Then LastSelectedDate = LastSelectedDate.AddDays(If(LastSelectedDate.AddDays(-1) < MinDate, 2, -1))
        End If

        UpdateLblDate()
    End Sub
    '-------End selectDate-----------------------------------------------

    Private Sub PolyCal3_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDoubleClick
        ' A double click first raises MouseDown, so the clicked cell is already selected when the
        ' dialog closes with Ok.
        TSApply_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Shows a "Du ... au ..." range, or a single date when both ends match, with names from the
    ''' current culture, and then repaints the grid.
    ''' </summary>
    Private Sub UpdateLblDate()
        If Not FirstSelectedDate = LastSelectedDate Then
            LblDate.Text = "Du " & FirstSelectedDate.ToString("dddd dd MMMM yyyy") & " au " & LastSelectedDate.ToString("dddd dd MMMM yyyy")
        Else
            LblDate.Text = FirstSelectedDate.ToString("dddd dd MMMM yyyy")
        End If
        Me.Refresh()
    End Sub


End Class
