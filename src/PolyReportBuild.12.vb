' Handles mouse presses and drags on the report design surface, where each report element is an
' XmlElement in the "ELT" column of a row in Dt with on-screen X, Y, W and H. MouseDown picks what
' the drag will do and records the starting state: StartPoint, the STARTX/STARTY/STARTW/STARTH
' columns, the section element being resized with its grab offset, or the PreviousCR/NextCR lists
' for a column resize. The drag kind comes from SoM. MouseMove then recomputes geometry from those
' saved values on every event, so a press must come before the moves it drives. Selection is kept
' in the "selected" attribute, where "true" and "trueone" both count as selected through Like
' "true*".
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Xml
Imports ColorPicker
Imports Microsoft.Data.SqlClient
Imports Microsoft.Win32
Imports SQPZFunctions

Partial Public Class PolyReportBuild
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs one branch per press and returns, tested in this order: right button, Alt in the left
    ''' margin, section resize, column resize, then a plain select/move or insert press. Outside
    ''' Create mode the press only repaints.
    ''' </summary>
    Private Sub PolyReportBuild_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        StartMenu = New Point(e.X, e.Y)
        If Not Create Then
            Refresh()
            Exit Sub
        End If
        If RTB.Visible Then RTF_Validate()

        ShowCursor(e)
        Dim dr As DataRow = GetDrByPosition(e.X, e.Y)
        ' A right press only records StartPoint and chooses a context menu. It sets no drag state
        ' and always exits below.
        If e.Button = MouseButtons.Right Then
            StartPoint = New Point(e.X, e.Y)
            If dr IsNot Nothing Then
                Dim E0 As XmlElement = dr("ELT")
                ' When the clicked element is already part of the selection, every selected
                ' element is reset to "true" and this one is marked "trueone". This singles it out
                ' while the Like "true*" tests still treat all of them as selected.
                If E0.GetAttribute("selected") = "true" Then
                    For Each drt As DataRow In Dt.Rows
                        If CType(drt("ELT"), XmlElement).GetAttribute("selected") Like "true*" Then
                            CType(drt("ELT"), XmlElement).SetAttribute("selected", "true")
                        End If
                    Next
                    E0.SetAttribute("selected", "trueone")
                    Refresh()
                End If
            End If

            ' A click within _Hrl of the top, after adding back the absolute value of Top, gets
            ' CmnuSG with no Tag.
            If e.Y - Math.Abs(Top) <= _Hrl Then
                ContextMenuStrip = CmnuSG
                CmnuSG.Tag = Nothing

            Else
                Dim dsection As DataRow = GetSectionDrByY(e.Y, False)
                If dsection Is Nothing Then
                    ContextMenuStrip = Cmnu
                ElseIf dsection("Y") >= e.Y - _HeightSectionTitle And dsection("Y") <= e.Y Or e.X < _Vrl Then
                    ' Structural section names get CmnuSG and other element names get Cmnu. Either
                    ' way the section element is placed in CmnuSG.Tag.
                    If {"group", "headers", "details", "footers", "header", "detail", "footer", "pageheader", "pagefooter"}.Contains(CType(dsection("ELT"), XmlElement).Name) Then
                        ContextMenuStrip = CmnuSG
                    Else
                        ContextMenuStrip = Cmnu
                    End If
                    CmnuSG.Tag = dsection("ELT")
                Else
                    ContextMenuStrip = Cmnu
                End If
            End If
            Exit Sub
        End If

        ' Alt-click near the left edge starts a section drag. The selection is cleared and the
        ' section under the cursor is held in SectionDragDrop, which MouseMove follows through
        ' YSectionDragDrop.
        If e.X < _Hrl And My.Computer.Keyboard.AltKeyDown = True Then
            DeselectAll()
            Dim dsection = GetSectionDrByY(e.Y, True)
            If dsection IsNot Nothing Then SectionDragDrop = dsection.Item("ELT")
            ' YDoubleClick keeps the click Y only when X lies in [0, _Vrl); otherwise it is -1.
            YDoubleClick = If(e.X >= 0 And e.X < _Vrl, e.Y, -1)
            Exit Sub
        End If

        SectionDragDrop = Nothing
        If SoM = SizeOrMove.RedimSection Or SoM = SizeOrMove.RedimLastSection Then
            ' RedimSection resizes the section before the click Y. RedimLastSection resizes the
            ' section at that Y.
            _RedimSectionElt = If(SoM = SizeOrMove.RedimSection, GetPreviousSection(e.Y), GetSectionElementByY(e.Y, True))
            dr = GetDrByElement(_RedimSectionElt)
            If dr IsNot Nothing Then
                ' The offset between the click and the section's current bottom edge (row Y + H +
                ' height attribute × zoom). MouseMove subtracts it so the edge does not jump to
                ' the cursor. For example, Y=200, H=20, height 50 and zoom 1 put the edge at 270,
                ' and a click at 273 stores 3.
                _RedimSectionDeport = e.Y - (dr("Y") + dr("H") + GetAttribute(_RedimSectionElt, "height", True) * _Zoom)
                _XmlAfterMassModification = Doc.OuterXml
                _Redim = False
            End If
            Exit Sub
        End If
        If SoM = SizeOrMove.RedimColumn Or SoM = SizeOrMove.RedimColumnRight Then
            DeselectAll()
            StartPoint = New Point(e.X, e.Y)
            ColumnRedimDr("STARTX") = ColumnRedimDr("X")
            ColumnRedimDr("STARTW") = ColumnRedimDr("W")
            ' The table is the dragged element itself when that element is a rectangle. Otherwise
            ' GetDrTable supplies it.
            ColumnRedimTable = If(ColumnRedimDr("ELT").Name = "rectangle", ColumnRedimDr, GetDrTable(ColumnRedimDr))
            If ColumnRedimTable IsNot Nothing Then
                PreviousCR = New List(Of DataRow)
                NextCR = New List(Of DataRow)
                ' Walks leftward from the click, nearest first, and collects cells of the same
                ' table that lie inside its vertical span. The walk stops at the first rectangle
                ' or line, which bounds the column run. MouseMove changes only their widths.
                For Each dr1 As DataRow In Dt.Select("X <= " & e.X.ToString, "X DESC")
                    If GetDrTable(dr1) Is ColumnRedimTable And dr1 IsNot ColumnRedimDr AndAlso dr1 IsNot ColumnRedimDr Then
                        If {"rectangle", "line"}.Contains(dr1("ELT").Name) Then
                            Exit For
                        End If
                        If dr1("Y") >= ColumnRedimTable("Y") And dr1("Y") <= ColumnRedimTable("Y") + ColumnRedimTable("H") Then
                            dr1("STARTW") = dr1("W")
                            PreviousCR.Add(dr1)
                        End If
                    End If
                Next
                ' Same walk rightward. NextCR cells also save their start X because MouseMove
                ' shifts them while shrinking them, which keeps their right edges fixed.
                For Each dr1 As DataRow In Dt.Select("X >= " & e.X.ToString, "X")
                    If GetDrTable(dr1) Is ColumnRedimTable And dr1 IsNot ColumnRedimDr Then
                        If {"rectangle", "line"}.Contains(dr1("ELT").Name) Then
                            Exit For
                        End If
                        If dr1("Y") >= ColumnRedimTable("Y") And dr1("Y") <= ColumnRedimTable("Y") + ColumnRedimTable("H") Then
                            dr1("STARTX") = dr1("X")
                            dr1("STARTW") = dr1("W")
                            NextCR.Add(dr1)
                        End If
                    End If
                Next
                ' For a rectangle, lines with exactly its X and W follow the drag. They go to
                ' PreviousCR (width only) for a right-edge drag, or to NextCR (shifted) otherwise.
                ' The scan stops at the first match that is not a line.
                If ColumnRedimDr("ELT").Name = "rectangle" Then
                    For Each dr1 As DataRow In Dt.Select("X = " & ColumnRedimDr("X").ToString & " And W = " & ColumnRedimDr("W").ToString, "X")
                        If GetDrTable(dr1) Is ColumnRedimTable And dr1 IsNot ColumnRedimDr Then
                            If dr1("ELT").Name <> "line" Then
                                Exit For
                            End If
                            If dr1("Y") >= ColumnRedimTable("Y") And dr1("Y") <= ColumnRedimTable("Y") + ColumnRedimTable("H") Then
                                dr1("STARTX") = dr1("X")
                                dr1("STARTW") = dr1("W")
                                If SoM = SizeOrMove.RedimColumnRight Then
                                    PreviousCR.Add(dr1)
                                Else
                                    NextCR.Add(dr1)
                                End If

                            End If
                        End If
                    Next
                End If
            End If
        Else
            ' A plain left press saves the start geometry of the selection. When an insert tool is
            ' pending, it also begins a zero-size drop rectangle at the cursor.
            StartPoint = New Point(e.X, e.Y)
            SetStartxy()
            If WaitInsertObject <> "" Then
                RDDrop = New Rectangle(e.X, e.Y, 0, 0)
            Else
                YDoubleClick = If(StartPoint.X >= 0 And StartPoint.X < _Vrl, e.Y, -1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies current X/Y/W/H of every selected row into the START columns. MouseMove computes each
    ''' step from these values and the total mouse offset, so drag steps never accumulate rounding.
    ''' </summary>
    Private Sub SetStartxy()
        For Each dr As DataRow In Dt.Rows
            If CType(dr("ELT").GetAttribute("selected"), String) Like "true*" Then
                dr("STARTX") = dr("X")
                dr("STARTY") = dr("Y")
                dr("STARTW") = dr("W")
                dr("STARTH") = dr("H")
            End If
        Next
    End Sub
    Private Sub PolyReportBuild_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moves are ignored outside Create mode and while the rich text box is shown.
        If Not Create OrElse RTB.Visible Then Exit Sub
        If WaitInsertObject <> "" And e.Button = MouseButtons.None Then
            Cursor.Current = Cursors.Cross
            Exit Sub
        End If
        If SectionDragDrop IsNot Nothing Then
            ' YSectionDragDrop follows the cursor only over a section; otherwise it is -1.
            If GetSectionDrByY(e.Y, True) IsNot Nothing Then YSectionDragDrop = e.Y Else YSectionDragDrop = -1
            Refresh()
        End If
        ' The drop rectangle grows only while both X and Y differ from the start. Negative extents
        ' clamp to 0, so only down-right drags give an area. A line keeps its longer axis and a
        ' qrcode is forced square. For example, a line dragged 80 right and 30 down becomes 80×0.
        If WaitInsertObject <> "" And e.X <> StartPoint.X And e.Y <> StartPoint.Y And e.Button = MouseButtons.Left Then

            RDDrop.X = StartPoint.X
            RDDrop.Y = StartPoint.Y
            RDDrop.Width = e.X - StartPoint.X
            RDDrop.Height = e.Y - StartPoint.Y

            If RDDrop.Width < 0 Then RDDrop.Width = 0
            If RDDrop.Height < 0 Then RDDrop.Height = 0

            If WaitInsertObject = "line" Then
                If RDDrop.Width > RDDrop.Height Then RDDrop.Height = 0 Else RDDrop.Width = 0
            End If
            If WaitInsertObject = "qrcode" Then RDDrop.Width = RDDrop.Height
            Refresh()
            Exit Sub

        ElseIf e.Button = MouseButtons.Left And (SoM = SizeOrMove.RedimSection Or SoM = SizeOrMove.RedimLastSection) Then
            If _RedimSectionElt IsNot Nothing Then
                Dim dr As DataRow = Nothing
                For Each dr In Dt.Rows
                    If dr("ELT") Is _RedimSectionElt Then Exit For
                Next
                ' Height in report units is the distance from the bottom of the section title to
                ' the cursor, divided by zoom, minus the scaled grab offset. For example, Y=200,
                ' title 20, e.Y=300, zoom 2 and offset 4 give 80/2 − 2 = 38. It is then raised to
                ' GetMaxHeightInSection if it would cut off content.
                Dim Height As Decimal = (e.Y - (dr("Y") + _HeightSectionTitle)) / _Zoom
                Height = Height - _RedimSectionDeport / _Zoom
                If Height < GetMaxHeightInSection(_RedimSectionElt) Then
                    Height = GetMaxHeightInSection(_RedimSectionElt)
                End If

                ' Holding Ctrl keeps one decimal; otherwise the height is rounded to a whole
                ' number.
                _RedimSectionElt.SetAttribute("height", Format(Height, If(My.Computer.Keyboard.CtrlKeyDown, "0.0", "0")))

                ' Within 30 pixels of the top band or the bottom, the scrollbar steps by one and
                ' the handler returns before Refresh.
                If Vs.Value > 0 And e.Y + Top < _Hrl + 30 Then
                    Vs.Value -= 1
                    Exit Sub
                ElseIf Vs.Value < Vs.Maximum And e.Y + Top > Vs.Height - 30 Then
                    Vs.Value += 1
                    Exit Sub
                End If
                Refresh()
                Exit Sub
            End If
            Exit Sub
        End If
        ' Start minus current position, so xx and yy are positive when moving left or up.
        Dim xx As Integer = StartPoint.X - e.X
        Dim yy As Integer = StartPoint.Y - e.Y
        ' Previous cells widen as the drag goes right. Next cells move right and shrink by the
        ' same amount. For example, a 10-pixel right drag gives xx = −10: previous W +10, next X
        ' +10 and W −10.
        If e.Button = MouseButtons.Left And (SoM = SizeOrMove.RedimColumn Or SoM = SizeOrMove.RedimColumnRight) Then
            If PreviousCR IsNot Nothing Then
                For Each dr As DataRow In PreviousCR
                    dr("W") = dr("STARTW") - xx
                Next
            End If

            If NextCR IsNot Nothing Then

                For Each dr As DataRow In NextCR
                    dr("X") = dr("STARTX") - xx
                    dr("W") = dr("STARTW") + xx
                Next
            End If
            ' A right-edge drag changes only the width. A left-edge drag moves X, and a rectangle
            ' also adjusts its width so its right edge stays put.
            If SoM = SizeOrMove.RedimColumnRight Then
                ColumnRedimDr("W") = ColumnRedimDr("STARTW") - xx
            Else
                ColumnRedimDr("X") = ColumnRedimDr("STARTX") - xx
                If ColumnRedimDr("ELT").Name = "rectangle" Then
                    ColumnRedimDr("W") = ColumnRedimDr("STARTW") + xx
                End If
            End If
            _Redim = True
            Refresh()
            Exit Sub

        End If

        ' Nothing moves until the cursor has travelled more than _Zoom pixels on either axis from
        ' the press.
        If e.Button = MouseButtons.Left And (Math.Abs(e.X - StartPoint.X) > _Zoom Or Math.Abs(e.Y - StartPoint.Y) > _Zoom) Then

            If Vs.Value > 0 And e.Y + Top < _Hrl + 30 Then
                Vs.Value -= 1
            End If
            If Vs.Value < Vs.Maximum And e.Y + Top > Vs.Height - 30 Then
                Vs.Value += 1
            End If
            Dim x As Integer
            Dim y As Integer
            Dim W As Integer
            Dim H As Integer
            Dim ELT As XmlElement
            Dim mini As Short = 0
            Dim MD0 As Short = 0
            Dim MDW As Short = 0
            Dim MiniUp As Short = 0

            ' mini is the bottom (Y + H) of the first row by Y that is not group/headers/details
            ' and has a positive height. Tops are not allowed above it.
            For Each dr0 As DataRow In Dt.Select("", "Y")
                ELT = CType(dr0("ELT"), XmlElement)
                If Not {"group", "headers", "details"}.Contains(ELT.Name) AndAlso GetAttribute(ELT, "height", True) > 0 Then
                    mini = dr0("Y") + dr0("H")
                    Exit For
                End If
            Next

            For Each dr In Dt.Select("", "Y")
                ELT = dr("ELT")
                If ELT.GetAttribute("selected") Like "true*" Then
                    x = General.Isnull(dr("STARTX"), 0)
                    y = General.Isnull(dr("STARTY"), 0)
                    W = General.Isnull(dr("STARTW"), 0)
                    H = General.Isnull(dr("STARTH"), 0)
                    Dim Memshift As Boolean = My.Computer.Keyboard.ShiftKeyDown
                    ' SoM 1 to 3 move the left edge and keep the right edge. If the new X would
                    ' cross _Vrl, X is pinned and the current width is kept. With Shift, H follows
                    ' the start aspect ratio.
                    If SoM >= 1 And SoM <= 3 Then
                        If W + xx >= 0 Then
                            Dim test As Integer = x - xx
                            If test < _Vrl Then
                                x = _Vrl
                                W = dr("W")
                            Else
                                x -= xx
                                W += xx
                            End If
                            If Memshift AndAlso General.Isnull(dr("STARTW"), 0) <> 0 Then H = W * (dr("STARTH") / dr("STARTW"))
                        End If
                    End If
                    ' SoM 6 to 8 move the right edge only. A width that would pass Width − _Ps
                    ' keeps the current W.
                    If SoM >= 6 And SoM <= 8 Then
                        If W - xx >= 0 Then
                            If x + W - xx > Width - _Ps Then
                                W = dr("W")
                            Else
                                W -= xx
                            End If
                            If Memshift AndAlso General.Isnull(dr("STARTW"), 0) <> 0 Then H = W * (dr("STARTH") / dr("STARTW"))

                        End If
                    End If
                    ' The top edge works the same way, bounded by mini instead of _Vrl.
                    If (SoM = SizeOrMove.Top Or SoM = SizeOrMove.LeftTop Or SoM = SizeOrMove.RightTop) Then
                        If H + yy >= 0 Then
                            If y - yy < mini Then
                                y = mini
                                H = dr("H")
                            Else
                                y -= yy
                                H += yy
                            End If
                            If Memshift AndAlso General.Isnull(dr("STARTH"), 0) <> 0 Then W = H * (dr("STARTW") / dr("STARTH"))
                        End If
                    End If

                    ' Bottom handles change H only while Shift is up.
                    If Not Memshift And (SoM = SizeOrMove.Bottom Or SoM = SizeOrMove.LeftBottom Or SoM = SizeOrMove.RightBottom) Then
                        If H - yy >= 0 Then
                            H -= yy

                        End If
                    End If
                    If SoM = SizeOrMove.Move Then
                        x -= xx
                        y -= yy
                    End If
                    ' Records the largest overshoot past the left ruler, above mini and past the
                    ' right margin across all selected rows.
                    If x < _Vrl Then
                        If _Vrl - x > MD0 Then MD0 = _Vrl - x
                    End If
                    If y < mini Then
                        If mini - y > MDW Then MDW = mini - y
                    End If
                    If x + W > Width - _Ps Then
                        If x + W - (Width - _Ps) > MiniUp Then MiniUp = x + W - (Width - _Ps)
                    End If
                    dr("X") = x
                    dr("Y") = y
                    dr("W") = W
                    dr("H") = H
                    _Redim = True

                End If

            Next
            ' On a move, the whole selection is shifted back by the largest overshoots so it keeps
            ' its shape. For example, if one item lands 5 pixels left of _Vrl, every selected cell
            ' moves 5 right.
            If SoM = SizeOrMove.Move And (MD0 > 0 Or MDW > 0 Or MiniUp > 0) Then
                For Each dr1 As DataRow In CurrentSelectedCells()
                    dr1("X") += MD0
                    dr1("Y") += MDW
                    If MiniUp > 0 Then
                        dr1("X") -= MiniUp
                    End If
                Next
            End If
            _Ecx = e.X
            _Ecy = e.Y
            Refresh()
        ElseIf e.Button = MouseButtons.None Then
            ShowCursor(e)
        End If
    End Sub
End Class
