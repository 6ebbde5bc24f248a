' Editing operations for a report designer in which every report object is an XmlElement held in
' the ELT column of the DataTable Dt. Each row also carries the layout columns X, Y, W and H,
' which the hit-test queries use. Selection lives on the elements themselves: "trueone" marks the
' anchor object and "true" marks the other selected objects. Each mutating command first calls
' PushUndo to snapshot the whole document, then edits attributes on the selected elements, sets
' DoSave and refreshes the control. Undo and Redo swap those snapshots back in with Doc.LoadXml.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports System.Xml
Imports SQPZFunctions
Imports WebFunctions

Partial Public Class PolyReportBuild
    Inherits UserControl

    ''' <summary>
    ''' Maps the element's CSS-like alignment attributes onto the caller's StringFormat, ignoring
    ''' case. A missing or unrecognised value falls back to Near, which is left for text-align and
    ''' top for vertical-align.
    ''' </summary>
    Public Sub SetCellAlignment(Elt As XmlElement, StFormat As StringFormat)

        Select Case Elt.GetAttribute("text-align").ToLower
            Case "center"
                StFormat.Alignment = StringAlignment.Center
            Case "right"
                StFormat.Alignment = StringAlignment.Far
            Case Else
                StFormat.Alignment = StringAlignment.Near
        End Select
        Select Case Elt.GetAttribute("vertical-align").ToLower
            Case "middle"
                StFormat.LineAlignment = StringAlignment.Center
            Case "bottom"
                StFormat.LineAlignment = StringAlignment.Far
            Case Else
                StFormat.LineAlignment = StringAlignment.Near
        End Select
    End Sub

    Friend Sub Align(Prop As String)
        Dim Value As String
        Dim Elt As XmlElement

        ' The snapshot is taken before searching, so a call that finds no anchor still leaves an
        ' undo entry.
        PushUndo()
        Value = ""
        ' Only the anchor ("trueone") supplies the reference coordinate, and the loop stops at the
        ' first anchor found.
        For Each Dr As DataRow In Dt.Rows
            Elt = Dr("ELT")
            If Elt.GetAttribute("selected") = "trueone" Then
                Select Case Prop
                    ' Edges and centres are derived from left/top plus width/height. For example,
                    ' with left=10 and width=40 the anchor gives right=50 and center=30.
                    Case "top", "left"
                        Value = GetAttribute(Elt, Prop, True)
                    Case "right"
                        Value = GetAttribute(Elt, "left", True) + GetAttribute(Elt, "width", True)
                    Case "bottom"
                        Value = GetAttribute(Elt, "top", True) + GetAttribute(Elt, "height", True)
                    Case "center"
                        Value = GetAttribute(Elt, "left", True) + GetAttribute(Elt, "width", True) / 2
                    Case "middle"
                        Value = GetAttribute(Elt, "top", True) + GetAttribute(Elt, "height", True) / 2
                End Select
                Exit For
            End If
        Next
        ' If no anchor exists, Value stays empty and nothing is changed.
        If Value <> "" Then
            For Each Dr As DataRow In Dt.Rows
                Elt = Dr("ELT")
                ' Only "true" rows are moved; the anchor already sits on the reference line.
                ' Right, bottom, center and middle work back to left/top by subtracting the
                ' element's own size. For example, right=50 with width=20 gives left=30.
                If Elt.GetAttribute("selected") = "true" Then
                    Select Case Prop
                        Case "top", "left"
                            Elt.SetAttribute(Prop, Value)
                        Case "right"
                            Elt.SetAttribute("left", Value - GetAttribute(Elt, "width", True))
                        Case "bottom"
                            Elt.SetAttribute("top", Value - GetAttribute(Elt, "height", True))
                        Case "center"
                            Elt.SetAttribute("left", Value - GetAttribute(Elt, "width", True) / 2)
                        Case "middle"
                            Elt.SetAttribute("top", Value - GetAttribute(Elt, "height", True) / 2)
                    End Select
                End If
            Next
            DoSave = True
            Me.Refresh()
            Me.Focus()
        End If
    End Sub

    Friend Sub Uniform(Prop As String)
        Dim Value As String
        Dim Height As String
        Dim Elt As XmlElement

        ' CurrentCell may promote the first "true" element to "trueone", so BaseElt is always a
        ' selected element.
        If CurrentCell() Is Nothing Then Exit Sub
        PushUndo()
        Value = ""
        Height = ""
        Dim BaseElt = CType(CurrentCell()("ELT"), XmlElement)
        Select Case Prop
            Case "width", "height"
                Value = GetAttribute(BaseElt, Prop, True)
            ' "all" copies both width and height from the base element. The height is written only
            ' when the base element has one.
            Case "all"
                Value = GetAttribute(BaseElt, "width", True)
                Height = GetAttribute(BaseElt, "height", True)
        End Select
        If Value <> "" Then
            For Each Dr As DataRow In Dt.Rows
                Elt = Dr("ELT")
                If Elt.GetAttribute("selected") = "true" Then
                    ' For lines and rectangles whose base spans sections, uniform height copies
                    ' the endsection/topendsection pair instead of a pixel height.
                    If {"line", "rectangle"}.Contains(BaseElt.Name) And {"line", "rectangle"}.Contains(Elt.Name) And BaseElt.GetAttribute("endsection") <> "" And Prop = "height" Then
                        Elt.SetAttribute("endsection", BaseElt.GetAttribute("endsection"))
                        Elt.SetAttribute("topendsection", BaseElt.GetAttribute("topendsection"))
                    Else
                        Select Case Prop
                            Case "width", "height"
                                Elt.SetAttribute(Prop, Value)
                            Case "all"
                                Elt.SetAttribute("width", Value)
                                If Height <> "" Then
                                    Elt.SetAttribute("height", Height)
                                End If
                        End Select
                    End If
                End If
            Next
            DoSave = True
            Me.Refresh()
            Me.Focus()
        End If
    End Sub

    Friend Sub Plan(ByVal After As Boolean)
        Dim Value As Integer
        Dim Elt As XmlElement

        If CurrentCell() IsNot Nothing Then
            PushUndo()
            ' Changes the stacking level of every selected object, anchor included, by one step
            ' within the range 1 to 9. A missing or zero plan counts as 1, so Plan(True) on an
            ' object with no plan gives 2, and a plan of 9 stays at 9.
            For Each Dr In Dt.Rows
                Elt = Dr("ELT")
                If Elt.GetAttribute("selected") Like "true*" Then
                    Value = GetAttribute(Elt, "plan", True)
                    If Value = 0 Then Value = 1
                    If After And Value < 9 Then Value += 1
                    If Not After And Value > 1 Then Value -= 1
                    Elt.SetAttribute("plan", Value)
                End If
            Next
            DoSave = True
            Me.Refresh()
            ' Raising the selection event lets listeners reread the anchor's updated properties.
            RaiseEvent ObjectSelection(CType(CurrentCell()("ELT"), XmlElement))
            Me.Focus()
        End If
    End Sub

    Friend Sub Border(ByVal Type As String)
        Dim Elt As XmlElement

        If CurrentCell() IsNot Nothing Then
            PushUndo()
            For Each Dr As DataRow In Dt.Rows
                Elt = Dr("ELT")
                ' All four border sides are cleared first, so any Type other than
                ' all/left/top/right/bottom simply removes the borders. Element kinds outside the
                ' list below lose their borders without getting new ones.
                If GetAttribute(Elt, "selected", False) Like "true*" Then
                    Elt.RemoveAttribute("border-left")
                    Elt.RemoveAttribute("border-top")
                    Elt.RemoveAttribute("border-right")
                    Elt.RemoveAttribute("border-bottom")
                    If {"cell", "rectangle", "subreport", "chart", "polygrid", "image", "drawing"}.Contains(Elt.Name.ToLower) Then
                        If {"all", "left"}.Contains(Type) Then Elt.SetAttribute("border-left", "solid;1;black")
                        If {"all", "top"}.Contains(Type) Then Elt.SetAttribute("border-top", "solid;1;black")
                        If {"all", "right"}.Contains(Type) Then Elt.SetAttribute("border-right", "solid;1;black")
                        If {"all", "bottom"}.Contains(Type) Then Elt.SetAttribute("border-bottom", "solid;1;black")
                    End If
                End If
            Next
            DoSave = True
            Me.Refresh()
            RaiseEvent ObjectSelection(CType(CurrentCell()("ELT"), XmlElement))
            Me.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Stores the full document XML as one undo step and notifies listeners that there are unsaved
    ''' changes. Callers must invoke it before mutating Doc.
    ''' </summary>
    Friend Sub PushUndo()
        DoSave = True
        _Undo.Push(Doc.OuterXml)
        RaiseEvent DoSaveEvent()
    End Sub

    Public Sub ApplyProperty(Prop As String, value As String)
        Dim Elt As XmlElement

        Me.PushUndo()
        Prop = Prop.ToLower
        ' While the inline rich-text editor is visible, the property applies only to the text
        ' selected in RTB for the current cell.
        If RTB.Visible Then
            ApplyPropertyRTF(CType(CurrentCell()("ELT"), XmlElement), Prop, value)
        Else
            For Each Dr As DataRow In Dt.Rows
                Elt = Dr("ELT")
                If Elt.GetAttribute("selected") Like "true*" Then
                    ' Elements whose content is RTF are round-tripped through RTB: the text is
                    ' loaded, all of it is selected, formatted, and written back. The attribute is
                    ' still set afterwards, so the element and its rich text stay in step.
                    If Elt.InnerXml.StartsWith(RTFStart) Then
                        RTB.Rtf = Elt.InnerXml
                        RTB.SelectAll()
                        ApplyPropertyRTF(Elt, Prop, value)
                        Elt.InnerXml = RTB.Rtf
                    End If
                    ' An empty value removes the attribute, letting the element fall back to its
                    ' defaults.
                    If value = "" Then
                        Elt.RemoveAttribute(Prop)
                    Else
                        ' Border attributes hold style;width;colour, so a border colour change
                        ' rewrites only the colour part of each existing side.
                        If Prop = "bordercolor" Then
                            SetForeColor(Elt, "border-left", value.ToString)
                            SetForeColor(Elt, "border-top", value.ToString)
                            SetForeColor(Elt, "border-right", value.ToString)
                            SetForeColor(Elt, "border-bottom", value.ToString)
                        Else
                            Elt.SetAttribute(Prop, value.ToString)
                        End If
                    End If
                End If
            Next
        End If
        DoSave = True
        Me.Refresh()
        RaiseEvent ObjectSelection(CurrentElement)
    End Sub

    Private Sub SetForeColor(Elt As XmlElement, Prop As String, Forecolor As String)
        Dim Str As String

        'Sobstituisce il forecolor mantenendo gli altri parametri 
        Str = Elt.GetAttribute(Prop)
        If Str <> "" Then
            ' Keeps everything up to and including the last semicolon. For example,
            ' "solid;1;black" with "red" becomes "solid;1;red". If there is no semicolon,
            ' LastIndexOf returns -1 and the whole value is replaced by the colour, while an
            ' absent side stays absent.
            Elt.SetAttribute(Prop, Str.Substring(0, Str.LastIndexOf(";") + 1) & Forecolor)
        End If
    End Sub

    Private Sub ApplyPropertyRTF(Elt As XmlElement, Prop As String, Value As String)
        Dim F As Font
        Dim FontFamily As String
        Dim Fontsize As Decimal
        Dim Fontweight As Boolean
        Dim Fontstyle As Boolean
        Dim Fontunderline As Boolean

        ' The current font state comes from the RTB selection while editing inline. Otherwise it
        ' comes from the element's attributes, with the cell defaults filling the gaps and any "*"
        ' stripped from font-size.
        If RTB.Visible Then
            F = RTB.SelectionFont
            ' SelectionFont can be Nothing when the selection mixes fonts, so the editor's base
            ' font is used instead.
            If F Is Nothing Then F = RTB.Font
            FontFamily = F.FontFamily.Name
            Fontsize = F.Size
            Fontweight = F.Bold
            Fontstyle = F.Italic
            Fontunderline = F.Underline
        Else
            FontFamily = If(Elt.GetAttribute("font-family") = "", CellDefaultFont, Elt.GetAttribute("font-family"))
            Fontsize = (If(Elt.GetAttribute("font-size") = "", CellDefaultFontSize, Elt.GetAttribute("font-size")).ToString).Replace("*", "")
            Fontweight = (Elt.GetAttribute("font-weight").ToString.ToLower = "bold")
            Fontstyle = (Elt.GetAttribute("font-style").ToString.ToLower = "italic")
            Fontunderline = (Elt.GetAttribute("text-decoration").ToString.ToLower = "underline")
        End If
        ' Bold, italic and underline act as toggles. The incoming Value is replaced by the
        ' negation of the current state, so what the caller passes is ignored.
        If Prop = "font-weight" Then Value = (Not Fontweight).ToString
        If Prop = "font-style" Then Value = (Not Fontstyle).ToString
        If Prop = "text-decoration" Then Value = (Not Fontunderline).ToString
        Select Case Prop
            Case "font-family"
                RTB.SelectionFont = GetFont(Value, Fontsize, Fontweight, Fontstyle, Fontunderline, "", New SizeF)
            Case "font-size"
                ' An empty size falls back to the size of _Ft.
                RTB.SelectionFont = GetFont(FontFamily, If(Value = "", CType(_Ft.Size, Decimal), CType(Value, Decimal)), Fontweight, Fontstyle, Fontunderline, "", New SizeF)
            Case "font-weight"
                RTB.SelectionFont = GetFont(FontFamily, Fontsize, CBool(Value), Fontstyle, Fontunderline, "", New SizeF)
            Case "font-style"
                RTB.SelectionFont = GetFont(FontFamily, Fontsize, Fontweight, CBool(Value), Fontunderline, "", New SizeF)
            Case "text-decoration"
                RTB.SelectionFont = GetFont(FontFamily, Fontsize, Fontweight, Fontstyle, CBool(Value), "", New SizeF)
            Case "forecolor"
                RTB.SelectionColor = GetColor(Value, Color.Black)
            Case "backcolor"
                RTB.SelectionBackColor = GetColor(Value, Color.White)
            Case "text-align"
                Select Case Value
                    Case "left"
                        RTB.SelectionAlignment = HorizontalAlignment.Left
                    Case "right"
                        RTB.SelectionAlignment = HorizontalAlignment.Right
                    Case "center"
                        RTB.SelectionAlignment = HorizontalAlignment.Center
                End Select
        End Select
        ' The tag marks the RTB content as rich text that has been edited.
        RTB.Tag = "rtf"
    End Sub

    Public Sub Undo()
        Dim LastXml As String

        ' The current document goes onto the redo stack before the older snapshot is loaded, so
        ' Redo can return to it.
        If _Undo.Count <> 0 Then
            DoSave = True
            LastXml = CType(_Undo.Pop(), String)
            _Redo.Push(Doc.OuterXml)
            Doc.LoadXml(LastXml)
            Me.Refresh()
        End If
    End Sub

    Public Sub Redo()
        Dim LastXml As String

        If _Redo.Count <> 0 Then
            DoSave = True
            LastXml = CType(_Redo.Pop(), String)
            _Undo.Push(Doc.OuterXml)
            Doc.LoadXml(LastXml)
            Me.Refresh()
        End If
    End Sub

    Public Sub DoSaveMassModification()
        ' The snapshot taken after a mass modification is pushed only when it exists and differs
        ' from the current document, which avoids an undo step that changes nothing.
        If _XmlAfterMassModification <> "" AndAlso _XmlAfterMassModification <> Doc.OuterXml Then
            _DoSave = True
            _Undo.Push(_XmlAfterMassModification)
            RaiseEvent DoSaveEvent()
        End If
    End Sub

    ''' <summary>
    ''' Returns the anchor row. If there is no "trueone" element, the first "true" element is
    ''' promoted to anchor, which changes the document. Returns Nothing when nothing is selected.
    ''' </summary>
    Public Function CurrentCell() As DataRow

        For Each Dr As DataRow In Dt.Rows
            If Dr("ELT").GetAttribute("selected") = "trueone" Then
                Return Dr
            End If
        Next
        For Each Dr As DataRow In Dt.Rows
            If Dr("ELT").GetAttribute("selected") = "true" Then
                Dr("ELT").SetAttribute("selected", "trueone")
                Return Dr
            End If
        Next
        Return Nothing
    End Function

    Public Function CurrentSelectedCells() As List(Of DataRow)
        Dim Lst As List(Of DataRow)

        Lst = New List(Of DataRow)
        For Each Dr As DataRow In Dt.Rows
            ' The Like pattern matches both "true" and "trueone", so the anchor is included.
            If Dr("ELT").GetAttribute("selected") Like "true*" Then
                Lst.Add(Dr)
            End If
        Next
        Return Lst
    End Function

    Public Function CurrentElement() As XmlElement
        Dim Dr As DataRow

        Dr = CurrentCell()
        If Dr Is Nothing Then
            Return Nothing
        Else
            Return CType(Dr("ELT"), XmlElement)
        End If
    End Function

    Public Function GetSectionDrByY(y As Integer, OnlySection As Boolean) As DataRow
        Dim Drs As DataRow()

        Try
            ' Coordinates above 32000 are treated as outside the report.
            If y > 32000 Then
                Return Nothing
            End If
            ' Rows at or above y, nearest first. The first section-type element met is the section
            ' containing y.
            Drs = Dt.Select("Y<=" & y.ToString, "Y DESC")
            For Each Dr In Drs
                If {"group", "header", "detail", "footer", "pageheader", "pagefooter", "headers", "details", "footers"}.Contains(Dr("ELT").Name) Then
                    If OnlySection Then
                        If Not {"group", "headers", "details", "footers"}.Contains(Dr("ELT").Name) Then
                            Return Dr
                        End If
                        ' Container rows (group, headers, details, footers) only draw a title
                        ' band. When a real section is wanted, the search moves down by the title
                        ' height and starts again.
                        Return GetSectionDrByY(y + _HeightSectionTitle, OnlySection)
                    Else
                        Return Dr
                    End If
                End If
            Next
        Catch
        End Try
        Return Nothing
    End Function

    Public Function GetSectionElementByY(y As Short, OnlySection As Boolean) As XmlElement
        Dim Dr As DataRow

        Dr = GetSectionDrByY(y, OnlySection)
        If Dr Is Nothing Then
            Return Nothing
        Else
            Return CType(Dr("ELT"), XmlElement)
        End If
    End Function

    Public Function GetDrByPosition(x As Short, y As Short) As DataRow
        Dim Drs As DataRow()

        ' Finds rows whose X/Y/W/H rectangle contains the point, edges included. Ordering by X
        ' then Y descending picks the match with the rightmost, then lowest, top-left corner,
        ' usually the innermost object over its section.
        Drs = Dt.Select("X <=" & x.ToString & " And Y <= " & y.ToString & " And X+W >= " & x.ToString & " And Y+H >= " & y.ToString, "X DESC, Y DESC")
        If Drs.Count > 0 Then
            Return Drs(0)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetElementByPosition(x As Short, y As Short) As XmlElement
        Dim Dr As DataRow

        Dr = GetDrByPosition(x, y)
        If Dr Is Nothing Then
            Return Nothing
        Else
            Return CType(Dr("ELT"), XmlElement)
        End If
    End Function

    Public Function GetDrByElement(Elt As XmlElement) As DataRow

        For Each Dr As DataRow In Dt.Rows
            ' Matches by reference, not by content, so only the exact element instance stored in
            ' the table is found.
            If Dr("ELT") Is Elt Then Return Dr
        Next
        Return Nothing
    End Function
End Class
