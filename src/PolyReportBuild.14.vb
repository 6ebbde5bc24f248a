' Handles double-click, mouse-wheel and nudge input for a report layout control whose elements are
' XML nodes held in the DataTable Dt, each row carrying its node in the "ELT" column. A
' double-click either drives a mouse-up across a whole section body or acts on the element under
' the pointer, by fitting a section's height, raising OpenSubReport or editing a cell. The wheel
' zooms with Ctrl held and otherwise scrolls Vs, turning CurrentPage outside Create mode. Edits
' call PushUndo before changing attributes, then set DoSave and Refresh.
Imports System.Data
Imports System.Data.Common
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Xml
Imports System.ComponentModel


Partial Public Class PolyReportBuild
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' With YDoubleClick zero or more, selection is cleared and StartPoint is set just under the
    ''' section's title at _Vrl, then MouseUp gets an end point at the control's right edge and the
    ''' section bottom (Y plus title height plus "height" times _Zoom). With Y 40, title 20, height
    ''' 30 and zoom 2, the end Y is 120.
    ''' </summary>
    Private Sub PolyReportBuild_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        Dim Elt As XmlElement
        If YDoubleClick >= 0 Then
            Dim sectionDr = Me.GetSectionDrByY(YDoubleClick, False)
            Me.SectionDragDrop = Nothing
            If sectionDr IsNot Nothing Then
                DeselectAll()
                Me.StartPoint.X = _Vrl
                Me.StartPoint.Y = sectionDr("Y") + Me._HeightSectionTitle + 1
                PolyReportBuild_MouseUp(Nothing, New MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, Me.Width,
                                                                    sectionDr("Y") + Me._HeightSectionTitle + (GetAttribute(CType(sectionDr("ELT"), XmlElement), "height", True)) * _Zoom, 1))
            End If
        Else
            ' While a section is being resized, the section at StartPoint.Y wins even if a cell is
            ' current; otherwise the current cell wins and the section is only the fallback.
            If SoM = SizeOrMove.RedimSection Or SoM = SizeOrMove.RedimLastSection Then
                Elt = GetSectionElementByY(Me.StartPoint.Y, True)
            Else
                If CurrentCell() Is Nothing Then
                    Elt = GetSectionElementByY(Me.StartPoint.Y, True)
                Else
                    Elt = CType(CurrentCell()("ELT"), XmlElement)
                End If
            End If
            If Elt Is Nothing Then Exit Sub

            Select Case Elt.Name.ToLower
                Case "header", "footer", "detail", "pageheader", "pagefooter"
                    Dim Height As Decimal = GetMaxHeightInSection(Elt)
                    PushUndo()
                    Elt.SetAttribute("height", Height)
                    Me.DoSave = True
                    Me.Refresh()
                Case "subreport"
                    RaiseEvent OpenSubReport(GetAttribute(Elt, "reportname", False), Me.Create, Elt)
                Case "cell"
                    EditCell()

            End Select
        End If
        ' Reached on both branches, but not when no element was found, because that case exits
        ' early.
        _DoubleClicAction = True
    End Sub




    Friend Sub PolyReportBuild_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        Try
            ' Ctrl+wheel zooms: in Create mode a current "polygrid" gets its own "zoom" attribute,
            ' otherwise the page zoom _ZoomSave changes; outside Create mode _Zoom2 changes.
            If My.Computer.Keyboard.CtrlKeyDown() = True Then
                If Me.Create Then
                    If CurrentElement() IsNot Nothing AndAlso CurrentElement.Name = "polygrid" Then
                        ' A missing zoom reads as 1; each notch multiplies or divides by 1.2, so 1
                        ' becomes 1.2, then 1.44, clamped to 0.25..5.
                        Dim z As Decimal = If(CurrentElement.GetAttribute("zoom") = "", 1, CurrentElement.GetAttribute("zoom"))
                        If e.Delta > 0 Then
                            z *= 1.2
                        Else
                            z /= 1.2
                        End If
                        If z < 0.25 Then z = 0.25D
                        If z > 5 Then z = 5
                        PushUndo()
                        CurrentElement.SetAttribute("zoom", Math.Round(z, 5))
                        Me.DoSave = True
                        Me.Refresh()
                        RaiseEvent ObjectSelection(CurrentElement())
                    Else
                        If e.Delta > 0 Then
                            _ZoomSave *= 1.2
                        Else
                            _ZoomSave /= 1.2
                        End If
                        ' Page zoom stays within 1..20 and is written to the "polyreport/zoom"
                        ' config key after AdjustPage relays out the page.
                        If _ZoomSave < 1 Then _ZoomSave = 1
                        If _ZoomSave > 20 Then _ZoomSave = 20
                        AdjustPage()
                        Me.Refresh()
                        SQPZFunctions.Appli.App.SetConfigElement("polyreport/zoom", _ZoomSave)
                    End If

                Else
                    If e.Delta > 0 Then
                        _Zoom2 *= 1.2
                    Else
                        _Zoom2 /= 1.2
                    End If
                    If _Zoom2 < 0.2 Then _Zoom2 = 0.2D
                    If _Zoom2 > 2.5 Then _Zoom2 = 2.5D

                    ' Zooming out also divides the scroll position by 1.2, the same factor applied
                    ' to _Zoom2.
                    If e.Delta < 0 And Vs.Value / 1.2 >= 0 Then Vs.Value /= 1.2
                    Me.VsHs_ValueChanged(Vs, Nothing)
                    Me.VsHs_ValueChanged(Vs, Nothing)
                    SQPZFunctions.Appli.App.SetConfigElement("polyreport/zoom2", _Zoom2)
                End If


            Else
                ' A plain wheel scrolls by LargeChange. Landing exactly on Maximum or 0 sets
                ' StopDoc to 5, and the decrement below drops it to 4; page turns need StopDoc at
                ' 0 or less, so four more notches stay put and the fifth turns the page.
                If e.Delta < 0 Then
                    If Vs.Value <= Vs.Maximum - Vs.LargeChange Then
                        Vs.Value += Vs.LargeChange
                        If Vs.Value = Vs.Maximum Then
                            Me.StopDoc = 5
                        End If
                    Else
                        ' The PAGE value of Dt's last row serves as the last page. Turning forward
                        ' clears StartMenu and returns to the top.
                        If Me.CurrentPage < Dt.Rows(Dt.Rows.Count - 1)("PAGE") And Create = False And Me.StopDoc <= 0 Then
                            CurrentPage += 1
                            Me.StartMenu = Nothing
                            Vs.Value = 0
                        Else
                            Vs.Value = Vs.Maximum
                        End If
                    End If
                Else
                    If Vs.Value - Vs.LargeChange < 0 Then
                        ' Turning back lands at Maximum, so the previous page is shown from its
                        ' bottom.
                        If Me.CurrentPage > 1 And Create = False And Me.StopDoc <= 0 Then
                            CurrentPage -= 1
                            Me.StartMenu = Nothing
                            Vs.Value = Vs.Maximum
                        Else
                            Vs.Value = 0
                        End If
                    Else
                        Vs.Value -= Vs.LargeChange
                        If Vs.Value = 0 Then
                            Me.StopDoc = 5
                        End If
                    End If
                End If
                Me.StopDoc -= 1
            End If


        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Each element whose "selected" starts with "true" moves by Decal, or a tenth of it with Ctrl,
    ''' stored with one decimal under Ctrl and rounded otherwise: left 12, Decal -1, Ctrl gives
    ''' 11.9. If GetOneSelected is true, a move past 0 or past the control width less _Hrl and _Ps,
    ''' compared at _Zoom, is skipped.
    ''' </summary>
    Private Sub MoveCellx(Decal As Short)
        PushUndo()
        Dim Elt As XmlElement
        Dim SelectedOne As Boolean = GetOneSelected()
        Dim Left As Decimal, Width As Decimal
        For Each Dr As DataRow In Dt.Rows
            Elt = CType(Dr("ELT"), XmlElement)
            If GetAttribute(Elt, "selected", False) Like "true*" Then

                Left = GetAttribute(Elt, "left", True)
                Width = GetAttribute(Elt, "width", True)

                Left += Decal / If(My.Computer.Keyboard.CtrlKeyDown, 10, 1)
                If (Left + Width) * _Zoom > Me.Width - _Hrl - _Ps And SelectedOne Then Continue For
                If Left < 0 And SelectedOne Then Continue For
                Elt.SetAttribute("left", Format(Left, If(My.Computer.Keyboard.CtrlKeyDown, "0.0", "0")))
                RaiseEventMoveMsg(Elt)


            End If

        Next
        DoSave = True
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Same as MoveCellx but vertical, and only the lower bound of 0 is checked.
    ''' </summary>
    Private Sub MoveCelly(Decal As Short)
        PushUndo()
        Dim Elt As XmlElement
        Dim SelectedOne As Boolean = GetOneSelected()
        Dim Top As Decimal

        For Each Dr As DataRow In Dt.Rows
            Elt = CType(Dr("ELT"), XmlElement)
            If GetAttribute(Elt, "selected", False) Like "true*" Then
                Top = GetAttribute(Elt, "top", True)

                Top += Decal / If(My.Computer.Keyboard.CtrlKeyDown, 10, 1)


                If Top < 0 And SelectedOne Then Continue For
                Elt.SetAttribute("top", Format(Top, If(My.Computer.Keyboard.CtrlKeyDown, "0.0", "0")))
                RaiseEventMoveMsg(Elt)

            End If

        Next
        DoSave = True
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Only the element marked "trueone" re-raises ObjectSelection, so a multi-element move
    ''' announces one element, not each moved one.
    ''' </summary>
    Private Sub RaiseEventMoveMsg(Elt As XmlElement)
        If Elt.GetAttribute("selected") = "trueone" Then
            RaiseEvent ObjectSelection(Elt)
        End If
    End Sub

End Class
