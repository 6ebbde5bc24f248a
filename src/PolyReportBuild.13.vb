' Completes whatever mouse interaction is pending in the report designer when the button is
' released. It can drop a dragged section, insert a waiting object, finish a section resize,
' select elements by click or rubber band, write moved or resized geometry back into the XML, or
' apply a format brush. Selection lives in each element's "selected" attribute: "true" marks a
' selected element and "trueone" marks the single distinguished one. MouseUpSelectTrueOne picks
' that element by searching around the pointer. The handler relies on state set during mouse-down
' and mouse-move (SoM, _Redim, StartPoint, SectionDragDrop, Pinceau), clears it at the end,
' repaints and raises ObjectSelection.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Reflection.PortableExecutable
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports WebViewControlRTF
Imports System.Xml

Partial Public Class PolyReportBuild
    Inherits UserControl

    ''' <summary>
    ''' Nothing happens unless Create is true. A release that follows a double-click action only
    ''' clears that flag and repaints.
    ''' </summary>
    Private Sub PolyReportBuild_MouseUp(sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        If Create Then
            If _DoubleClicAction Then
                _DoubleClicAction = False
                Refresh()
            Else
                Dim EltSR As XmlElement = Nothing
                Dim EltSelected As XmlElement = Nothing
                If SectionDragDrop IsNot Nothing Then
                    PushUndo()
                    ' If no section lies under the drop point, the handler exits at once, so the
                    ' state reset at the end of the handler is skipped for this release.
                    Dim Dr As DataRow = GetSectionDrByY(e.Y, True)
                    If Dr IsNot Nothing Then
                        Dim ELTsection As XmlElement = Dr("ELT")
                        ' The new element is named after the first six characters of the target
                        ' section's name, so that name must be at least six characters long. It
                        ' receives the dragged section's content and attributes.
                        EltSelected = Doc.CreateElement(ELTsection.Name.Substring(0, 6))
                        EltSelected.InnerXml = SectionDragDrop.InnerXml
                        ' Attributes are appended from the last index down, so they land on the
                        ' new element in reverse order.
                        For i As Short = SectionDragDrop.Attributes.Count - 1 To 0 Step -1
                            EltSelected.Attributes.Append(SectionDragDrop.Attributes(i))
                        Next
                        ' Dropping above the midpoint inserts before the target, otherwise after
                        ' it. With Y=100, H=20, height=60 and _Zoom=1, the midpoint is
                        ' 100+(20+60)/2=140, so a drop at Y=130 inserts before.
                        If e.Y < Dr("Y") + (Dr("H") + GetAttribute(ELTsection, "height", True) * _Zoom) / 2 Then
                            ELTsection.ParentNode.InsertBefore(EltSelected, ELTsection)
                        Else
                            ELTsection.ParentNode.InsertAfter(EltSelected, ELTsection)
                        End If
                        ' The original node is removed only after the copy is placed, so the moved
                        ' section appears exactly once in the document.
                        SectionDragDrop.ParentNode.RemoveChild(SectionDragDrop)
                        SectionDragDrop = Nothing
                        YDoubleClick = -1
                        DoSave = True
                    Else
                        Exit Sub
                    End If
                ElseIf WaitInsertObject <> "" Then
                    InsertObject(WaitInsertObject)
                ElseIf SoM = SizeOrMove.RedimSection Or SoM = SizeOrMove.RedimLastSection Then
                    RaiseEvent ObjectSelection(_RedimSectionElt)
                    SoM = SizeOrMove.None
                    _RedimSectionElt = Nothing
                    StartPoint.X = 1
                    DoSaveMassModification()
                Else
                    If e.Button <> MouseButtons.Right Then
                        If Not _Redim Then
                            ' Without Ctrl the selection starts over; with Ctrl the click adds to
                            ' it or toggles it.
                            If Not My.Computer.Keyboard.CtrlKeyDown Then DeselectAll()
                            Dim ELTTreated = GetElementByPosition(e.X, e.Y)
                            ' The four values are read as X1, X2, Y1, Y2 of the rectangle from the
                            ' press point to the release point.
                            Dim RectCoord = GetPointOrder(StartPoint.X, e.X, StartPoint.Y, e.Y)
                            Dim X1 As Integer = RectCoord(0)
                            Dim X2 As Integer = RectCoord(1)
                            Dim Y1 As Integer = RectCoord(2)
                            Dim Y2 As Integer = RectCoord(3)
                            ' A row matches when it covers X1, covers X2 or lies between them, and
                            ' the same holds vertically. Sorting X DESC, Y DESC puts the
                            ' rightmost, then lowest, rows first. Example: X=50, W=30 with X1=60
                            ' matches because 50<=60 and 80>=60.
                            Dim DrArray As DataRow() = Dt.Select("((X <= " + X1.ToString() + " And X+W >= " + X1.ToString() + ") Or (x <= " + X2.ToString() + " And x + w >= " + X2.ToString() + ") Or (x >= " + X1.ToString() + " And x + w <= " + X2.ToString() + "))" & "And ((Y <= " + Y1.ToString() + " And Y+H >= " + Y1.ToString() + ") Or (Y <= " + Y2.ToString() + " And Y+H >= " + Y2.ToString() + ") Or (Y >= " + Y1.ToString() + " And Y+H <= " + Y2.ToString() + "))", "X DESC, Y DESC")
                            If DrArray.Length = 0 Then
                                DeselectAll()
                                ' An empty hit close to the right edge (within _Ps) selects the
                                ' report parameters node instead.
                                If e.X > Width - _Ps Then
                                    RaiseEvent ObjectSelection(Doc.SelectSingleNode("polyreport/params"))
                                Else
                                    DoSaveMassModification()
                                End If
                            Else
                                Dim SelectedEltList As New List(Of String)
                                ' A release within 2 px of the press counts as a click, so only
                                ' the first sorted row is examined. Example: a press at (100,100)
                                ' and a release at (101,99) give 0; a larger drag examines every
                                ' row.
                                Dim stop_order As Short = If(e.X >= StartPoint.X - 2 And e.X <= StartPoint.X + 2 And (e.Y >= StartPoint.Y - 2 And e.Y <= StartPoint.Y + 2), 0, DrArray.Length - 1)
                                For N As Short = 0 To stop_order
                                    EltSR = DrArray(N)("ELT")
                                    Dim test As Boolean
                                    ' A rectangle counts only when the release point is within 3
                                    ' px of one of its edges. Clicking inside an empty rectangle
                                    ' therefore does not pick it. With X=50, an e.X from 47 to 53
                                    ' hits its left edge.
                                    If EltSR.Name = "rectangle" Then
                                        test = False
                                        test = (DrArray(N)("X") - 3 <= e.X And DrArray(N)("X") + 3 >= e.X) Or
                                        (DrArray(N)("Y") - 3 <= e.Y And DrArray(N)("Y") + 3 >= e.Y) Or
                                        (DrArray(N)("X") + DrArray(N)("W") - 3 <= e.X And DrArray(N)("X") + DrArray(N)("W") + 3 >= e.X) Or
                                        (DrArray(N)("Y") + DrArray(N)("H") - 3 <= e.Y And DrArray(N)("Y") + DrArray(N)("H") + 3 >= e.Y)
                                    Else
                                        test = True
                                    End If
                                    ' Element type names are gathered once each, and only for
                                    ' names listed in ocrs.
                                    If ocrs.Contains(EltSR.Name) And test And Not SelectedEltList.Contains(EltSR.Name) Then SelectedEltList.Add(EltSR.Name)
                                Next
                                ' When several types were hit, the EltChoice dialog lists them
                                ' under French labels and the user's choice is mapped back to
                                ' element names. Names without a label pass through unchanged.
                                If SelectedEltList.Count > 1 Then
                                    Dim Frm As New EltChoice
                                    For Each S In SelectedEltList
                                        If S = "cell" Then S = "Cellule"
                                        If S = "line" Then S = "Ligne"
                                        If S = "rectangle" Then S = "Rectangle"
                                        If S = "subreport" Then S = "Sous Etat"
                                        If S = "image" Then S = "Image"
                                        If S = "chart" Then S = "Graphique"
                                        If S = "polygrid" Then S = "Grille de données"
                                        If S = "drawing" Then S = "Zone de dessin"
                                        Frm.LB.Items.Add(S)
                                    Next
                                    Frm.ShowDialog(Me)
                                    ' Only the types chosen in the dialog stay in the list. If
                                    ' none were chosen, nothing in DrArray is selected.
                                    SelectedEltList.Clear()
                                    For Each S As String In Frm.LB.SelectedItems
                                        If S = "Cellule" Then S = "cell"
                                        If S = "Ligne" Then S = "line"
                                        If S = "Rectangle" Then S = "rectangle"
                                        If S = "Sous Etat" Then S = "subreport"
                                        If S = "Image" Then S = "image"
                                        If S = "Graphique" Then S = "chart"
                                        If S = "Grille de données" Then S = "polygrid"
                                        If S = "Zone de dessin" Then S = "drawing"
                                        SelectedEltList.Add(S)
                                    Next
                                    Frm.Dispose()
                                End If
                                Dim TruePreviousState As String = ""
                                Dim ELtTT As XmlElement = Nothing
                                For N As Short = 0 To stop_order
                                    ' Deleted or detached rows are skipped so their element
                                    ' references are not touched.
                                    If Not {DataRowState.Deleted, DataRowState.Detached}.Contains(DrArray(N).RowState) Then
                                        EltSR = DrArray(N)("ELT")
                                        If SelectedEltList.Contains(EltSR.Name) Then
                                            ' A Ctrl-click on an already selected element under
                                            ' the pointer deselects it. Its previous state ("true"
                                            ' or "trueone") is remembered for the step after this
                                            ' loop.
                                            If EltSR.GetAttribute("selected") Like "true*" And ELTTreated Is EltSR And My.Computer.Keyboard.CtrlKeyDown Then
                                                TruePreviousState = EltSR.GetAttribute("selected").ToLower
                                                EltSR.RemoveAttribute("selected")
                                            Else
                                                EltSR.SetAttribute("selected", "true")
                                            End If
                                            EltSelected = EltSR
                                        End If
                                    End If
                                Next
                                ' Every "true…" value is brought back to plain "true". When the
                                ' deselected element was plain "true", the element that held
                                ' "trueone" is kept in ELtTT so it can be restored.
                                For Each DrC As DataRow In Dt.Rows
                                    EltSR = DrC("ELT")
                                    If EltSR.GetAttribute("selected") Like "true*" Then
                                        If TruePreviousState = "true" And EltSR.GetAttribute("selected") = "trueone" Then ELtTT = EltSR
                                        EltSR.SetAttribute("selected", "true")
                                    End If
                                Next
                                ' The element under the pointer becomes "trueone" if it is
                                ' selected. Otherwise the four quadrants are searched in turn:
                                ' up-left nearest first, then down-right, up-right and down-left.
                                If ELTTreated IsNot Nothing Then
                                    If ELTTreated.GetAttribute("selected") = "true" Then ELTTreated.SetAttribute("selected", "trueone")
                                Else
                                    Dim test As Boolean = MouseUpSelectTrueOne("X <= " + e.X.ToString() + " And Y <= " + e.Y.ToString(), "X DESC, Y DESC")
                                    If Not test Then test = MouseUpSelectTrueOne("X > " + e.X.ToString() + " And Y > " + e.Y.ToString(), "X, Y")
                                    If Not test Then test = MouseUpSelectTrueOne("X > " + e.X.ToString() + " And Y < " + e.Y.ToString(), "X, Y DESC")
                                    If Not test Then test = MouseUpSelectTrueOne("X <= " + e.X.ToString() + " And Y > " + e.Y.ToString(), "X DESC, Y")
                                End If
                                ' If the deselected element had been "trueone", the first selected
                                ' row in Dt order takes over that mark; if it had been plain
                                ' "true", the former "trueone" element gets its mark back.
                                If TruePreviousState = "trueone" Then
                                    For Each DrC As DataRow In Dt.Rows
                                        EltSR = DrC("ELT")
                                        If EltSR.GetAttribute("selected") = "true" Then
                                            EltSR.SetAttribute("selected", "trueone")
                                            Exit For
                                        End If
                                    Next
                                ElseIf TruePreviousState = "true" Then
                                    ELtTT.SetAttribute("selected", "trueone")
                                End If
                                DoSaveMassModification()
                            End If
                        Else
                            ' Pixel geometry in the rows is converted back to document units by
                            ' subtracting _Vrl from X and dividing by _Zoom. Values get one
                            ' decimal when Ctrl is held and are whole numbers otherwise. Example:
                            ' X=250, _Vrl=50, _Zoom=2 gives left "100".
                            PushUndo()
                            Dim FormatAdd As String = If(My.Computer.Keyboard.CtrlKeyDown, "0.0", "0")
                            Dim DrSectionY As DataRow = Nothing
                            EltSR = Nothing
                            ' A column resize always keeps one decimal. Columns before the split
                            ' change only width, columns after it change left and width, and the
                            ' dragged column changes both.
                            If SoM = SizeOrMove.RedimColumn Or SoM = SizeOrMove.RedimColumnRight Then
                                FormatAdd = "0.0"
                                If PreviousCR IsNot Nothing Then
                                    For Each cDr As DataRow In PreviousCR
                                        EltSR = cDr("ELT")
                                        EltSR.SetAttribute("width", Format(cDr("W") / _Zoom, FormatAdd))
                                    Next
                                End If
                                If NextCR IsNot Nothing Then
                                    For Each cDr As DataRow In NextCR
                                        EltSR = cDr("ELT")
                                        EltSR.SetAttribute("left", Format((cDr("X") - _Vrl) / _Zoom, FormatAdd))
                                        EltSR.SetAttribute("width", Format(cDr("W") / _Zoom, FormatAdd))
                                    Next
                                End If
                                EltSR = ColumnRedimDr("ELT")
                                EltSR.SetAttribute("left", Format((ColumnRedimDr("X") - _Vrl) / _Zoom, FormatAdd))
                                EltSR.SetAttribute("width", Format(ColumnRedimDr("W") / _Zoom, FormatAdd))
                            Else
                                ' Each selected element is moved into the section found at its own
                                ' Y, and its top is stored relative to that section's Y plus
                                ' _HeightSectionTitle. Example: row Y=300, section Y=200, title 20
                                ' and _Zoom=1 give top "80".
                                DrSectionY = GetSectionDrByY(e.Y, True)
                                For Each Dr As DataRow In Dt.Rows
                                    EltSR = Dr("ELT")
                                    If EltSR.GetAttribute("selected") Like "true*" Then
                                        DrSectionY = GetSectionDrByY(Dr("Y"), True)
                                        If DrSectionY IsNot Nothing Then
                                            EltSR.SetAttribute("left", Format((Dr("X") - _Vrl) / _Zoom, FormatAdd))
                                            EltSR.SetAttribute("width", Format(Dr("W") / _Zoom, FormatAdd))
                                            EltSR.SetAttribute("height", Format(Dr("H") / _Zoom, FormatAdd))
                                            EltSR.SetAttribute("top", Format((Dr("Y") - (DrSectionY("Y") + _HeightSectionTitle)) / _Zoom, FormatAdd))
                                            DrSectionY("ELT").AppendChild(EltSR)
                                        End If
                                        ' A rectangle or line whose bottom falls in a different
                                        ' section is linked to that section by id. A new GUID id
                                        ' is created when the section has none, and the bottom
                                        ' offset goes in topendsection. No link is made when the
                                        ' bottom section is the parent of the top one.
                                        If {"rectangle", "line"}.Contains(EltSR.Name) Then
                                            Dim DrY1 As DataRow = GetSectionDrByY(Dr("Y"), True)
                                            Dim DrY2 As DataRow = GetSectionDrByY(Dr("Y") + Dr("H"), True)
                                            If DrY1 IsNot Nothing AndAlso DrY2 IsNot Nothing AndAlso DrY1 IsNot DrY2 AndAlso DrY2("ELT") IsNot DrY1("ELT").ParentNode Then
                                                If DrY2("ELT").GetAttribute("id") = "" Then DrY2("ELT").SetAttribute("id", Guid.NewGuid.ToString)
                                                EltSR.SetAttribute("endsection", DrY2("ELT").GetAttribute("id"))
                                                EltSR.SetAttribute("topendsection", Format((Dr("Y") + Dr("H") - (DrY2("Y") + _HeightSectionTitle)) / _Zoom, FormatAdd))
                                            End If
                                        End If
                                        EltSelected = EltSR
                                    End If
                                Next
                            End If
                            ' DrSectionY holds the last value assigned in the loop, so only that
                            ' section's height is adjusted.
                            If DrSectionY IsNot Nothing Then AdjustSectionHeight(DrSectionY("ELT"))
                        End If
                    End If
                    ' When nothing was selected, a release near the right or bottom edge reports
                    ' the parameters node; otherwise the section under the pointer is reported.
                    If EltSelected Is Nothing And Not _Redim Then
                        If e.X > Width - _Ps Or e.Y > Height - _Ps + 5 Then
                            EltSelected = Doc.SelectSingleNode("polyreport/params")
                        Else
                            Dim DrSelectOne = GetSectionDrByY(e.Y, False)
                            If DrSelectOne IsNot Nothing Then EltSelected = DrSelectOne("ELT")
                        End If
                    End If
                    ' A section being resized always takes priority as the reported element.
                    If _RedimSectionElt IsNot Nothing Then EltSelected = _RedimSectionElt
                    _Redim = False
                    _RedimLastFooterPage = False
                    _DoubleClicAction = False
                    StartPoint.X = -1
                    ' The format brush copies nine formatting attributes onto every selected cell.
                    ' This happens only when the brush is a cell too and the target's content does
                    ' not start with an RTF header; the brush is then cleared.
                    If Pinceau IsNot Nothing Then
                        PushUndo()
                        For Each dr In Dt.Rows
                            EltSR = dr("ELT")
                            If EltSR.GetAttribute("selected") Like "true*" Then
                                If Pinceau.Name = "cell" And EltSR.Name = "cell" AndAlso Not EltSR.InnerXml.StartsWith("{\rtf1") Then
                                    EltSR.SetAttribute("backcolor", Pinceau.GetAttribute("backcolor"))
                                    EltSR.SetAttribute("forecolor", Pinceau.GetAttribute("forecolor"))
                                    EltSR.SetAttribute("font-family", Pinceau.GetAttribute("font-family"))
                                    EltSR.SetAttribute("font-size", Pinceau.GetAttribute("font-size"))
                                    EltSR.SetAttribute("font-weight", Pinceau.GetAttribute("font-weight"))
                                    EltSR.SetAttribute("font-style", Pinceau.GetAttribute("font-style"))
                                    EltSR.SetAttribute("text-decoration", Pinceau.GetAttribute("text-decoration"))
                                    EltSR.SetAttribute("text-align", Pinceau.GetAttribute("text-align"))
                                    EltSR.SetAttribute("vertical-align", Pinceau.GetAttribute("vertical-align"))
                                End If
                            End If
                        Next
                        Pinceau = Nothing
                    End If

                End If
                ' Drag and mode state is reset before repainting. Repainting once more after
                ' ObjectSelection shows any change made by its handlers.
                RDDrop = New Rectangle(-1, 0, 0, 0)
                SoM = SizeOrMove.None
                _Ecx = -1
                Refresh()
                If EltSelected IsNot Nothing Then RaiseEvent ObjectSelection(EltSelected)
                Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rows are taken in the given filter and sort order, and the first whose element is listed in
    ''' ocrs and is selected exactly as "true" becomes "trueone". Returns False when none qualifies,
    ''' so the caller can try the next quadrant. The name is lowercased before the ocrs check here.
    ''' </summary>
    Private Function MouseUpSelectTrueOne(Filter As String, OrderBy As String) As Boolean
        Dim DrArray As DataRow() = Dt.Select(Filter, OrderBy)
        For N As Short = 0 To DrArray.Length - 1
            If ocrs.Contains(DrArray(N)("ELT").Name.ToLower) AndAlso DrArray(N)("ELT").GetAttribute("selected") = "true" Then
                DrArray(N)("ELT").SetAttribute("selected", "trueone")
                Return True
            End If
        Next
        Return False
    End Function

End Class
