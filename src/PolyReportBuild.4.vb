' Helpers for the report layout pass: they measure rich text, move already placed objects to a new
' page, lay out sub-reports and query-driven drawings, open and close data groups, and insert page
' breaks. They share the layout table Dt, whose rows carry PAGE, Y, H, YH, ELT and VALUE, along
' with the vertical cursor _y, CurrentPage and _Zoom. A row whose H is -1 has a height that is
' still open; LoadSubReport21 or FinishDrawRectangleAndLine21 fills it in once the cursor has
' moved past the content. OpenGroup runs when a data row is reached, and CloseGroup runs
' afterwards with the index of the next row.
Imports System.Drawing
Imports System.Xml
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports SQPZFunctions

Partial Public Class PolyReportBuild
    Inherits UserControl

    ''' <summary>
    ''' Returns True when Value renders as a single line at Width. If the RichTextBox holds more
    ''' than one line, the rendered height of the full text is compared with the height after
    ''' everything but the first character is deleted; equal heights mean the text still occupies
    ''' one line. Any failure while measuring yields False.
    ''' </summary>
    Private Function TestOneLine(Value As String, Width As Decimal) As Boolean
        If Not Value.StartsWith("{\rtf1") Then
            RTB.Text = Value
        Else
            RTB.Rtf = Value
        End If
        If RTB.Lines.Count = 1 Then
            Return True
        Else
            Try
                ' The height is read from the second "¥"-separated field of PrintRTF's result, and
                ' the very tall rectangle keeps the text from being clipped.
                Dim NbPixel As Decimal = CType(RTBP.PrintRTF(RTB.Rtf, Nothing, New RectangleF(0, 0, Width, 1000000000), True).Split("¥")(1), Decimal)
                RTB.SelectionStart = 1
                RTB.SelectionLength = RTB.TextLength
                RTB.SelectedText = ""
                Dim Ret As String = RTBP.PrintRTF(RTB.Rtf, Nothing, New RectangleF(0, 0, Width, 1000000000), True)
                Dim NbPixel2 As Decimal = 0
                ' An empty result leaves 0, so the comparison can only succeed if the full text
                ' also measured 0.
                If Ret <> "" Then NbPixel2 = CType(Ret.Split("¥")(1), Decimal)
                Return NbPixel2 = NbPixel
            Catch
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Décale les objets de la page apparaissant apres StartY.  
    ''' </summary>
    ''' <param name="Starty">position a partir de laquel on doit deplacer les objets. Attention Starty doit etre relatif a la position Y de l element devant etre deplace.
    ''' pour connaitre la position Y de l'element, il faut regarder dans la table dt</param>
    ''' <param name="HMin">Hauteur minimale relative du déplacement. Si celui-ci n'est pas rempli c'est le déplacement max qui est pris en compte "</param>
    Private Function MoveObjectInNewPage(Starty As Decimal, HMin As Decimal) As Decimal
        ' YMax starts at the cursor plus the minimum height, so the result is never below _y +
        ' HMin even when no row moves.
        Dim YMax As Decimal = _y + HMin
        ' Only rows on the previous page at or below Starty are candidates; rows in the page
        ' footer stay where they are.
        For Each Dr As DataRow In Dt.Select("PAGE = " & (CurrentPage - 1).ToString & " And Y >= " & Starty.ToString)
            If CType(Dr("ELT"), XmlElement).ParentNode.Name <> "pagefooter" Then
                Dr("PAGE") = CurrentPage
                ' Shifts each row so that Starty lands on the cursor, e.g. Starty 700, _y 50 and
                ' row Y 720 give a new Y of 70.
                Dr("Y") -= Starty - _y
                Dr("YH") = Dr("Y") + Dr("H")
                If Dr("YH") > YMax Then YMax = CType(Dr("YH"), Decimal)
            End If
        Next
        Return YMax
    End Function

    ''' <summary>
    ''' Closes open-ended shapes: each row with H = -1 whose element names this element's id in
    ''' "endsection" gets a height reaching the current cursor.
    ''' </summary>
    Private Sub FinishDrawRectangleAndLine21(Elt As XmlElement)
        Dim Id As String = Elt.GetAttribute("id")
        If Id = "" Then Exit Sub
        For Each Dr As DataRow In Dt.Select("H = -1")
            If Dr("ELT").GetAttribute("endsection") = Id Then
                ' Example: _y 500, topendsection 10, zoom 1 and Y 200 give H = 500 + 10 - 200 - 1
                ' = 309.
                Dr("H") = _y + GetAttribute(CType(Dr("ELT"), XmlElement), "topendsection", True) * _Zoom - Dr("Y") - 1
                Dr("YH") = Dr("Y") + Dr("H")
            End If
        Next
    End Sub

    Private Function LoadSubReport21(Elt As XmlElement, PrParent As PolyReport, PrintBottom As Boolean) As Decimal
        Dim NoData As Boolean
        If ElementIsHidden21(Elt, PrParent, PrParent.DrPrint) Then Return 0
        Dim Drh As DataRow = Nothing
        ' The cell placement adds its row last in Dt, so that row is taken as the sub-report's
        ' frame; without fixedsize its height stays -1 until layout ends.
        If GetCellRectPrint21(Elt, PrParent, 0, Nothing) <> Nothing Then
            Drh = Dt.Rows(Dt.Rows.Count - 1)
            If GetAttribute(Elt, "fixedsize", False) = "true" Then
                Drh("H") = GetAttribute(Elt, "height", True) * _Zoom
            Else
                Drh("H") = -1
            End If
            Drh("YH") = Drh("Y") + Drh("H")
        End If
        Dim Filter = ""
        Try
            ' Links the child rows to the current parent row, with single quotes doubled so the
            ' value stays a valid filter literal.
            If Elt.GetAttribute("linkparent") <> "" Then Filter = Elt.GetAttribute("linkchild") & " = '" & PrParent.DrPrint(Elt.GetAttribute("linkparent")).ToString.Replace("'", "''") & "'"
            If Elt.GetAttribute("filter") <> "" Then Filter += If(Filter = "", "", " AND ") + ReplaceAccodanceReport21(Elt, Elt.GetAttribute("filter"), PrParent, PrParent.DrPrint, False, True, True)
        Catch
            ' A failing filter expansion drops the sub-report and reports zero height.
            Return 0
        End Try
        Dim SrPrint As PolyReport = GetSr(GetAttribute(Elt, "reportname", False), Elt)
        SrPrint.ParentReport = PrParent
        SrPrint.EltParentReport = Elt
        SrPrint.PrintBottom = PrintBottom
        SrPrint.LoadData(Filter, Create, 0)
        If Not Elt.GetAttribute("backcolor") = "" Then SrPrint.BackColor = Elt.GetAttribute("backcolor")
        If SrPrint.Datas Is Nothing Then
            NoData = True
        ElseIf SrPrint.Datas.Rows.Count = 0 Then
            NoData = True
        End If
        ' A sub-report with no data removes the frame row it added and takes no space.
        If NoData Then
            Dt.Rows.RemoveAt(Dt.Rows.Count - 1)
            Return 0
        End If
        ' The "top" offset moves the cursor before PY is taken, so the returned height leaves that
        ' offset out.
        _y += GetAttribute(Elt, "top", True) * _Zoom
        Dim PY = _y
        LoadDataWithPR21(SrPrint)
        If Not Drh Is Nothing Then
            ' An open-ended frame gets the height the sub-report actually used.
            If Drh("H") = -1 Then
                Drh("H") = _y - Drh("Y")
                Drh("YH") = Drh("Y") + Drh("H")
            End If
        End If
        Return _y - PY
    End Function

    ''' <summary>
    ''' The element's inner XML is the drawing's query, and each result row gives one shape with X,
    ''' Y, X1, Y1, W and H. Returns Nothing when there is no query or no data, and an empty
    ''' rectangle on any other error.
    ''' </summary>
    Private Function LoadDrawing(Elt As XmlElement, Pr As PolyReport) As RectangleF
        Dim DtDrawing As DataTable
        Dim Sql As String
        Try
            Sql = Elt.InnerXml
            Sql = ReplaceAccodanceReport21(Elt, Sql, Pr, Pr.DrPrint, True, False, True)
            If Sql = "" Then Return Nothing
            DtDrawing = Pold.GetDataQuery(Sql, "", True, False, True, Nothing, 30000, False, False)
            If DtDrawing Is Nothing Then Return Nothing
            Dim c As RectangleF = GetCellRect(Elt, Pr)
            Dim ADAPT As String = GetAttribute(Elt, "adaptation_img", False)
            Dim Zm As Decimal = 1
            Dim MX, MY As Decimal
            Try
                ' Null coordinates become 0, and MX/MY collect the farthest right and bottom point
                ' reached by any shape.
                For Each Drp As DataRow In DtDrawing.Rows
                    Drp("X") = Isnull(Drp("X"), 0)
                    Drp("Y") = Isnull(Drp("Y"), 0)
                    Drp("X1") = Isnull(Drp("X1"), 0)
                    Drp("Y1") = Isnull(Drp("Y1"), 0)
                    Drp("W") = Isnull(Drp("W"), 0)
                    Drp("H") = Isnull(Drp("H"), 0)
                    MX = Math.Max(MX, Drp("X"))
                    MX = Math.Max(MX, Drp("X") + Drp("W"))
                    MX = Math.Max(MX, Drp("X1"))
                    MY = Math.Max(MY, Drp("Y"))
                    MY = Math.Max(MY, Drp("Y") + Drp("H"))
                    MY = Math.Max(MY, Drp("Y1"))
                Next
                MX *= _Zoom
                MY *= _Zoom
            Catch ex As Exception
                PolyMessage("Vous avez une erreur dans la configuration de votre dessin" & vbCrLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return Nothing
            End Try
            ' "1/n" scales by 1/n, e.g. "1/4" gives 0.25, and a value that cannot be parsed leaves
            ' the scale at 1. "zoom" scales so that the larger extent fits the cell width, e.g. an
            ' extent of 400 in a cell 200 wide gives 0.5.
            If ADAPT Like "1/*" Then
                Try
                    Zm = 1 / CType(ADAPT.Substring(2), Decimal)
                Catch

                End Try
            ElseIf ADAPT = "zoom" Then
                MX = Math.Max(MX, MY)
                Zm = CType(1 / (CType(MX, Single) / c.Width), Decimal)
            End If
            Zm *= _Zoom
            For Each Drp As DataRow In DtDrawing.Rows
                Drp("X") *= Zm
                Drp("Y") *= Zm
                Drp("W") *= Zm
                Drp("H") *= Zm
                Drp("X1") *= Zm
                Drp("Y1") *= Zm
            Next
            ' Unless the size is fixed or adapted, the cell is resized to the drawing's extent
            ' plus a 2-unit margin.
            If Elt.GetAttribute("fixedsize") <> "true" And
                Not {"zoom", "redimensionner"}.Contains(ADAPT) Then c = New RectangleF(c.Left, c.Top, CType(MX + 2, Single), CType(MY + 2, Single))
            LoadInDt21(Elt, c, CType(GetAttribute(Elt, "plan", True), Short), DtDrawing, Pr, False, 0, 0, 0, 0)
            Return c
        Catch ex As Exception
            Return New RectangleF(0, 0, 0, 0)
        End Try
    End Function

    ''' <summary>
    ''' Stops at the first group whose field is missing from the data and reports it, since grouping
    ''' compares that column on every row.
    ''' </summary>
    Private Function GroupesIsExists(Pr As PolyReport) As Boolean
        For Each PrG As PolyReportGroup In Pr.Groups
            If Not Pr.Datas.Columns.Contains(PrG.FieldName) Then
                PolyMessage("Le champ " & PrG.FieldName & ", n'existe pas dans votre requête, vous devez le rajouter car il est utilisé en tant que groupe", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub OpenGroup(Pr As PolyReport)
        For i As Short = 0 To Pr.Groups.Count - 1
            Dim PrG As PolyReportGroup = Pr.Groups(i)
            ' Values compare case-insensitively, with null read as an empty string; an unchanged
            ' group is left open.
            If PrG.CurrentValue.ToLower = Isnull(Pr.DrPrint(PrG.FieldName), "").ToString.ToLower Then Continue For
            PageBreakInElt(PrG.Elt, PageBreakType.Before)
            PrG.CurrentValue = Isnull(Pr.DrPrint(PrG.FieldName), "").ToString
            ' Inner groups get a fresh GUID, which can never equal a data value, so they reopen
            ' for the new outer value.
            For j As Short = i + 1 To Pr.Groups.Count - 1
                Pr.Groups(j).CurrentValue = Guid.NewGuid.ToString
            Next
            SetPrintY(PrG.Elt)
            Dim HeadersElt As XmlElement = CType(PrG.Elt.SelectSingleNode("headers"), XmlElement)
            SetPrintY(HeadersElt)
            If HeadersElt IsNot Nothing And Not ElementIsHidden21(HeadersElt, Pr, Pr.DrPrint) Then
                For Each EltS As XmlElement In HeadersElt
                    ' Repeating sections already registered are not printed again here.
                    If (SectionIsRepeatOnEachPage(EltS, Pr) And RepeatSections.Contains(EltS)) Then Continue For
                    LoadSection21(EltS, Pr, 0)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Ip is the index of the row about to be printed and must be at least 1. Groups close from
    ''' innermost to outermost, either when their value changes or at the end of the data.
    ''' </summary>
    Private Sub CloseGroup(Pr As PolyReport, Ip As Integer)
        For i = Pr.Groups.Count - 1 To 0 Step -1
            Dim PrG As PolyReportGroup = Pr.Groups(i)
            If Not (GetGroupValueChanged(Pr, i) Or Ip = Pr.Datas.Rows.Count) Then Continue For
            ' Footers are evaluated against the last row of the closing group, then the current
            ' row is restored when one remains.
            Pr.DrPrint = Pr.Datas.Rows(Ip - 1)
            Dim FooterElt As XmlElement = CType(PrG.Elt.SelectSingleNode("footers"), XmlElement)
            SetPrintY(FooterElt)
            If FooterElt IsNot Nothing And Not ElementIsHidden21(FooterElt, Pr, Pr.DrPrint) Then
                For Each EltS As XmlElement In FooterElt
                    LoadSection21(EltS, Pr, 0)
                Next
            End If
            If Ip <= Pr.Datas.Rows.Count - 1 Then
                Pr.DrPrint = Pr.Datas.Rows(Ip)
            End If
            ' ReinitPageCount is on only for the duration of this group's trailing page break.
            ReinitPageCount = PrG.ReinitTotalPageCount
            ' Resetting the value forces OpenGroup to reopen this group on the next row.
            PrG.CurrentValue = Guid.NewGuid.ToString
            If Ip < Pr.Datas.Rows.Count Then PageBreakInElt(PrG.Elt, PageBreakType.After)
            ReinitPageCount = False
        Next
    End Sub

    Private Sub RepeatGroupOnEachPage()
        Dim GList As New List(Of PolyReportGroup)
        ' Walks the current page's rows by Y; each "repeatgroup" row toggles its group in the
        ' list, so groups seen an even number of times cancel out.
        For Each Dr As DataRow In Dt.Select("PAGE = " & CurrentPage.ToString, "Y")
            If Dr("ELT").Name = "repeatgroup" Then
                If GList.Contains(CType(Dr("VALUE"), PolyReportGroup)) Then
                    GList.Remove(CType(Dr("VALUE"), PolyReportGroup))
                Else
                    GList.Add(CType(Dr("VALUE"), PolyReportGroup))
                End If
            End If
        Next
    End Sub

    Private Sub PageBreakInQuery(Dr As DataRow, T As PageBreakType, Elt As XmlElement)
        Dim Value As String = ""
        ' "__linefeed" takes priority over "SAUT_PAGE"; a value that cannot be cast, such as a
        ' null, leaves an empty string.
        If Dr.Table.Columns.Contains("__linefeed") Then
            Try
                Value = CType(Dr("__linefeed"), String)
            Catch
            End Try
        ElseIf Dr.Table.Columns.Contains("SAUT_PAGE") Then
            Try
                Value = CType(Dr("SAUT_PAGE"), String)
            Catch

            End Try
        End If
        ' A plain "true" is treated as a break after the row.
        If Value.ToLower = "true" Then Value = "after"
        InsertPageBreak(T, Value, Elt)
    End Sub

    Private Sub PageBreakInElt(Elt As XmlElement, T As PageBreakType)
        ' Page headers and footers never break, and no break is inserted while a new page is being
        ' built.
        If {"pageheader", "pagefooter"}.Contains(Elt.Name) Or BuildNewPage = True Then Exit Sub
        InsertPageBreak(T, Elt.GetAttribute("linefeed"), Elt)
    End Sub

    Private Sub InsertPageBreak(T As PageBreakType, Value As String, Elt As XmlElement)
        If Value <> "" Then
            ' The value is matched case-insensitively against the list for the requested side,
            ' before or after.
            If (T = PageBreakType.Before And LineFeedValuesBefore.Contains(Value.ToLower)) Or (T = PageBreakType.After And LineFeedValuesAfter.Contains(Value.ToLower)) Then
                NewPage21("")
                ' For elements other than groups, the new page also re-emits the repeating group
                ' headers.
                If Elt.Name <> "group" Then
                    NewPageRepeatGroup(New List(Of XmlElement))
                End If
            End If
        End If
    End Sub

    Private Function ElementIsHidden21(Elt As XmlElement, Pr As PolyReport, Dr As DataRow) As Boolean
        Dim R As String = GetAttribute(Elt, "hidden", False)
        ' An empty attribute means visible. Fixed English or French words decide directly, and
        ' anything else is treated as an expression over the current row and evaluated as a
        ' condition.
        If R = "" Then Return False
        If {"true", "1", "oui", "vrai"}.Contains(R.ToLower) Then Return True
        If {"false", "0", "non", "faux"}.Contains(R.ToLower) Then Return False
        R = ReplaceAccodanceReport21(Elt, R, Pr, Dr, False, True, True)
        Return GetSQLCondition(R)
    End Function

End Class
