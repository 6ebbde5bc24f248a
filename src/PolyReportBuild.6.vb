' Builds the print layout of a report one element at a time. GetCellRectPrint21 works out an
' element's rectangle from its XML attributes, its bound data row and its measured content. It
' then records the element through LoadInDt21 as a row in Dt, or queues it in DtWait when its text
' overflows the space left. GetPrintBottom21 decides whether a row is flagged PRINT_BOTTOM by
' walking up the element's sections, following endsection ids through GetSectionById21. Once rows
' are in Dt, PrintBottomPage21 moves the flagged rows of each page down against the page footer.
' AddMail prints the report to a file, attaches it and traces the given SQL.
Imports System.Data
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports SQPZFunctions
Imports Pf = SQPZFunctions.General

Partial Public Class PolyReportBuild
    Inherits UserControl

    ''' <summary>
    ''' Returns the element's placed rectangle, or Nothing (an empty RectangleF) when the element is
    ''' hidden, has no data row, has zero width, or is dropped as empty, zero or deferred. DecalX
    ''' shifts the element horizontally, and a non-empty DefaultValue replaces the element's inner
    ''' XML as its content.
    ''' </summary>
    Private Function GetCellRectPrint21(Elt As XmlElement, PR As PolyReport, Optional DecalX As Decimal = 0, Optional DefaultValue As String = Nothing) As RectangleF
        If ElementIsHidden21(Elt, PR, PR.DrPrint) Then Return Nothing
        If PR.DrPrint Is Nothing Then Return Nothing
        '
        'padding
        Dim ebpadding As String = Elt.GetAttribute("padding")
        Dim PadL As Decimal
        Dim PadT As Decimal
        Dim PadR As Decimal
        Dim PadB As Decimal
        ' One number sets all four paddings; a comma list is read as left, top, right, bottom. For
        ' example, "2,4,6,8" at zoom 1.5 gives 3, 6, 9 and 12. A parse failure is swallowed, and
        ' any padding not yet parsed stays zero.
        If ebpadding <> "" Then
            Try
                If ebpadding.Contains(",") = False Then
                    PadL = CDec(ebpadding)
                    PadT = CDec(ebpadding)
                    PadR = CDec(ebpadding)
                    PadB = CDec(ebpadding)
                Else
                    Dim AddPad() As String = ebpadding.Split(",")
                    PadL = CDec(AddPad(0))
                    PadT = CDec(AddPad(1))
                    PadR = CDec(AddPad(2))
                    PadB = CDec(AddPad(3))
                End If
                PadL = PadL * Me._Zoom
                PadT = PadT * Me._Zoom
                PadR = PadR * Me._Zoom
                PadB = PadB * Me._Zoom
            Catch ex As Exception

            End Try
        End If
        '
        Dim r As RectangleF = GetCellRect(Elt, PR)
        Dim Plan As Integer = GlobalFunctions.GetAttribute(Elt, "plan", True)
        Dim BooleanValue As Boolean = False
        Dim IsFormula As Boolean
        ' A missing or zero plan attribute is treated as plan 1.
        If Plan = 0 Then Plan = 1
        r = New RectangleF(r.Left + DecalX, r.Top, r.Width, r.Height)
        '
        If r.Width = 0 And Elt.Name <> "line" Then
            '
            'Exit si largeur 0
            Return Nothing
        End If
        '
        Dim fixedSize As Boolean = Elt.GetAttribute("qrcode") = "true" Or Elt.GetAttribute("fixedsize") = "true" Or Elt.GetAttribute("font-size").Contains("*") Or Elt.Name = "chart"
        '
        '
        'End column and row------------------------------------------------------------------------------------------------------------------------------------
        If {"line", "rectangle", "subreport"}.Contains(Elt.Name) Then

            ' Graphic shapes are placed from their raw attributes against the current vertical
            ' position Me._y, not from GetCellRect. PR.Left and MgLeft are then added to the X
            ' coordinates.
            Dim p1 As New PointF(DecalX + GlobalFunctions.GetAttribute(Elt, "left", True) * Me._Zoom, Me._y + GlobalFunctions.GetAttribute(Elt, "top", True) * Me._Zoom)
            Dim p2 As New PointF(DecalX + (GlobalFunctions.GetAttribute(Elt, "left", True) + GlobalFunctions.GetAttribute(Elt, "width", True)) * Me._Zoom, Me._y + (GlobalFunctions.GetAttribute(Elt, "top", True) + GlobalFunctions.GetAttribute(Elt, "height", True)) * Me._Zoom)
            '
            p1.X += PR.Left * Me._Zoom
            p2.X += PR.Left * Me._Zoom
            '
            r = New RectangleF(Me.MgLeft + p1.X, p1.Y, p2.X - p1.X, If(Elt.GetAttribute("endsection") = "", p2.Y - p1.Y, -1))
            '
            LoadInDt21(Elt, r, Plan - IIf(Elt.Name = "line", 0, 10), IIf(Elt.Name = "line", Nothing, Elt.InnerXml), PR, BooleanValue, 0, 0, 0, 0)
            Return r
        End If
        '
        'Control-------------------------------------------------------------------------------------------------------------------------------------------
        Dim Value As String
        Dim StrColumn As String
        Dim Img As Bitmap = Nothing
        '
        Value = If(DefaultValue = Nothing, XmlUtilities.GetValidXml(Elt.InnerXml), DefaultValue)
        ' Spaces are removed and case is lowered so that "= SUM(" is still recognised as an
        ' aggregate.
        Dim ValueCompare As String = Value.Replace(" ", "").ToLower
        If ValueCompare.StartsWith("=sum") Or ValueCompare.StartsWith("=avg") Or ValueCompare.StartsWith("=min") Or ValueCompare.StartsWith("=max") Or ValueCompare.StartsWith("=count") Then
            fixedSize = True
        ElseIf ValueCompare.StartsWith("=") Then
            fixedSize = True
            IsFormula = True
        End If
        'Controle des champs numerique 
        If Value.StartsWith("{") And Value.EndsWith("}") And Not Value.StartsWith("{\rtf1") Then
            StrColumn = Value.Substring(1, Len(Value) - 2)
        Else
            StrColumn = ""
        End If
        '
        If PR.DrPrint.Table.Columns.Contains(StrColumn) Then
            '
            If PR.DrPrint.Table.Columns(StrColumn).DataType Is GetType(Byte()) And IsDBNull(PR.DrPrint.Item(StrColumn)) = False Then Img = GlobalFunctions.GetImageFromBytes(PR.DrPrint.Item(StrColumn))
            '
            If GlobalPolymorphe.ColumnIsNumeric(PR.DrPrint.Table.Columns(StrColumn)) Then
                '
                'Font resize
                If Elt.GetAttribute("font-size") = "" Then Elt.SetAttribute("font-size", Me._Ft.Size)
                ' The font size is written back into the element with a trailing "*", so later
                ' calls on the same element also see it as fixed. For example, "10" becomes "10*".
                If Elt.GetAttribute("font-size").EndsWith("*") = False Then Elt.SetAttribute("font-size", Elt.GetAttribute("font-size") & "*")
                fixedSize = True
            End If
        End If
        '
        If fixedSize = False Then
            ' A growable element is first given all the remaining available height.
            r.Height = Me.HDispo - Me._y
        End If
        '
        If Elt.Name = "image" Then Img = GetImageFromElement(Elt, PR)
        If Elt.Name = "chart" Then Img = GetChart(PR, Elt, r.Width, r.Height)
        ' The grid is built off-screen at the element's width. Its height then comes from
        ' RefreshPolyGrid plus 2.
        If Elt.Name = "polygrid" Then
            Dim polyGr As PolyGrid
            ' As in the designer, the grid shows no scroll bar, which would lift its total over its last row.
            polyGr = New PolyGrid With {
                    .Width = r.Width,
                    .Height = 1000000000,
                    .PRBCreate = Me
                }
            Dim Ft() As String = Elt.GetAttribute("defaultfont").Split(",")
            ' The attribute needs at least three comma parts, but only the first two (name, size)
            ' are used.
            If Ft.Length >= 3 Then polyGr.DefaultPolygridFont = New Font(Ft(0), CSng(Ft(1)))
            LoadPg(Elt, polyGr, PR)
            '
            If polyGr.CurrentDt Is Nothing Then Return Nothing
            If polyGr.CurrentDt.Rows.Count = 0 Then Return Nothing
            '
            Using G As Graphics = Me.CreateGraphics
                r.Height = GlobalPolymorphe.RefreshPolyGrid(polyGr, G, True, 0, 0, 1, 1) + 2
            End Using
            ' When AnalyseOnCompletePage is set, the rectangle is still returned but no row is
            ' recorded.
            If AnalyseOnCompletePage = False Then
                LoadInDt21(Elt, r, Plan, polyGr, PR, BooleanValue)
            End If
            Return r
            '
        Else
            '
            If Img Is Nothing = True Then
                If fixedSize = False Then
                    ' Text height is made effectively unbounded so that it is measured rather than
                    ' clipped.
                    r.Height = 1000000000 - Me._y
                End If
                '
                If PR.DrPrint.Table.Columns.Contains(Value.Replace("{", "").Replace("}", "")) Then
                    If PR.DrPrint.Table.Columns(Value.Replace("{", "").Replace("}", "")).DataType Is GetType(System.Boolean) Then
                        BooleanValue = True
                    End If
                End If
                ' Column references are replaced by row data before the formula text after "=" is
                ' evaluated. Numeric results are formatted with the "format" attribute, or
                ' automatically for "n*". Any other result becomes an error text.
                Value = ReplaceAccodanceReport21(Elt, Value, PR, PR.DrPrint, True, False, IsFormula)
                If IsFormula Then
                    Value = GlobalFunctions.CompileFunction(Value.Substring(1))
                    If IsNumeric(Value) Then
                        If Elt.GetAttribute("format").ToLower = "n*" Then
                            Value = GetFormattingNumericAuto(Value)
                        Else
                            Value = CType(Value, Decimal).ToString(Elt.GetAttribute("format"))
                        End If
                    Else
                        Value = Trad("Erreur Formule")
                    End If
                End If
                '
                If EmptyAccodances And Elt.GetAttribute("emptyaccodances").ToLower = "true" Then Value = ""
                '
                'VALEUR BASE (Ex: Quantité => 1.0000)
                If ValueIsDouble(Elt, Value.ToString) = True Then
                    BaseValueDouble = Value
                    Value = ""
                End If
                '
                'empty value
                If Value = "" Then
                    ' A fixed empty element still reserves its place unless its parent section
                    ' asks for empty sections to be deleted.
                    If fixedSize And CType(Elt.ParentNode, XmlElement).GetAttribute("deleteemptysection") <> "true" Then
                        LoadInDt21(Elt, r, Plan, "", PR, False, Nothing)
                    End If
                    BaseValueDouble = ""
                    Return Nothing
                End If
                '
                BaseValueDouble = ""
                '
                If GlobalPolymorphe.ColumnIsNumeric(PR.DrPrint.Table.Columns(StrColumn)) Or (IsFormula = True) Then
                    ' For formulas the computed result is tested, otherwise the raw column value.
                    ' A zero in either case drops the element.
                    If PR.ZeroNoVisible Or GlobalFunctions.GetAttribute(Elt, "zeronovisible", False) = "true" Then
                        'Exit si zéro
                        If IsFormula Then
                            If IsNumeric(Value) AndAlso CDec(Value) = 0 Then Return Nothing
                        ElseIf PR.DrPrint.Item(StrColumn) = 0 Then
                            Return Nothing
                        End If
                    End If
                End If
                '
                If Value.StartsWith("{\rtf1") = False Then
                    '
                    'Sick data 255 char -> This is not RTB rtf data
                    If PR.Datas.Columns.Contains("LANGUE") And IsNumeric(Value) = False And Value.StartsWith("=") = False Then
                        Dim TraValue(2) As String
                        TraValue(0) = ""
                        TraValue(1) = "Française"
                        TraValue(2) = "française"
                        If Not TraValue.Contains(CStr(Pf.Isnull(PR.DrPrint("LANGUE"), ""))) And Value.Length <= 255 Then
                            Dim TraTable As String = CStr(GlobalFunctions.Pold.GetDataScalar("SELECT dbo.TRAD('" & Value.Replace("'", "''") & "','" & PR.DrPrint("LANGUE").Replace("'", "''") & "')", False, False, 30000))
                            If Pf.Isnull(TraTable, "") <> "" Then Value = TraTable
                        End If
                    End If
                    '
                    Dim strFormat As New StringFormat(StringFormatFlags.LineLimit)
                    Dim siz As SizeF

                    If fixedSize = True Then
                        siz = New SizeF(r.Width, r.Height)
                    Else
                        ' Growable text is measured at the element's width, and the paddings are
                        ' added afterwards.
                        siz = GlobalPolymorphe.GetSizeString(Value, GetFont(Elt, PR, Value, New SizeF(r.Width, r.Height)), r.Width, strFormat, Nothing)
                    End If
                    '
                    If fixedSize = False Then siz.Height += CSng(PadT + PadB)
                    '
                    If siz.Height > r.Height Then
                        '
                        'Formule
                        If Value.StartsWith("=") Or ((Value.Contains(vbCrLf) = False) And (Value.Contains(vbLf) = False) And (Value.Contains(vbCr) = False)) Then
                            DtWait.Rows.Add(Elt, "", PR, DecalX, Value, r, r, Value, fixedSize)
                            Return Nothing
                        End If

                        'RichTextBox
                        RTB.Font = GetFont(Elt, PR, Value, siz)
                        RTB.Text = Value
                        RTB.SelectAll()
                        Select Case Elt.GetAttribute("text-align").ToLower
                            Case "center"
                                RTB.SelectionAlignment = HorizontalAlignment.Center
                            Case "right"
                                RTB.SelectionAlignment = HorizontalAlignment.Right
                            Case Else
                                RTB.SelectionAlignment = HorizontalAlignment.Left
                        End Select
                        Value = RTB.Rtf
                        '
                    Else
                        r.Height = siz.Height
                    End If
                End If
                '
                'Control de la taille of the rtb
                If Value.StartsWith("{\rtf1") = True Then
                    ' The second "¥"-separated field of the returned string is taken as the
                    ' content height. An empty result drops the element.
                    Dim RtbTaille As String = RTBP.PrintRTF21(Value, Nothing, r, True)
                    If RtbTaille = "" Then Return Nothing
                    If fixedSize = False Then r.Height = CSng(CDbl(RtbTaille.Split("¥")(1)) + PadT + PadB)
                End If
                '
            Else

                If fixedSize = False Then
                    Dim MaxWidth As Decimal = GlobalFunctions.GetAttribute(Elt, "maxwidth", True) * Me._Zoom
                    Dim MaxHeight As Decimal = GlobalFunctions.GetAttribute(Elt, "maxheight", True) * Me._Zoom
                    ' The image is scaled by the larger of the two overflow ratios, keeping its
                    ' aspect. For example, 800x400 with maxwidth 200 and no maxheight gives ratio
                    ' 4, so the image becomes 200x100.
                    If (MaxWidth > 0 And MaxWidth < Img.Width) Or (MaxHeight > 0 And MaxHeight < Img.Height) Then
                        Dim ratio1 As Decimal = If(MaxWidth = 0, 0, Img.Width / MaxWidth)
                        Dim ratio2 As Decimal = If(MaxHeight = 0, 0, Img.Height / MaxHeight)
                        Img = GlobalFunctions.GetScalesImage(Img, Img.Width / If(ratio1 > ratio2, ratio1, ratio2), Img.Height / If(ratio1 > ratio2, ratio1, ratio2), 300)
                    End If
                    '
                    r.Width = Img.Width
                    r.Height = Img.Height
                Else
                    Select Case GlobalFunctions.GetAttribute(Elt, "adaptation_img", False).ToString.ToLower
                        Case "zoom"
                            ' The image is fitted inside the cell and centred. For example,
                            ' 400x200 in a 100x100 cell gives ratio 4, so the image is 100x50 and
                            ' is offset 25 down.
                            Dim RatioL As Decimal = Img.Width / r.Width
                            Dim RatioH As Decimal = Img.Height / r.Height
                            Dim Ratio As Decimal = If(RatioL > RatioH, RatioL, RatioH)
                            Img = GlobalFunctions.GetScalesImage(Img, Img.Width / Ratio, Img.Height / Ratio, 600)

                            r = New RectangleF(r.Left + (r.Width - Img.Width) / 2, r.Top + (r.Height - Img.Height) / 2, Img.Width, Img.Height)
                        Case "normal"
                            ' "normal" cuts the image to the cell size; other values leave the
                            ' image unchanged.
                            Img = GlobalFunctions.GetCutImage(Img, r.Width, r.Height)
                    End Select
                End If

            End If
            '
            LoadInDt21(Elt, r, Plan, If(Img Is Nothing, Value, Img), PR, BooleanValue, PadL, PadT, PadR, PadB)
            Return r
        End If
    End Function
    ''' <summary>
    ''' Appends one layout row to Dt. X and Y hold the placed position, while T keeps the zoomed
    ''' designed top. YH is the bottom edge, which PrintBottomPage21 sorts on.
    ''' </summary>
    Private Sub LoadInDt21(Elt As XmlElement, r As RectangleF, Plan As Short, Value As Object, PR As PolyReport, IsBooleanValue As Boolean, Optional PadL As Single = Nothing, Optional PadT As Single = Nothing, Optional PadR As Single = Nothing, Optional PadB As Single = Nothing)
        Dim NewRow As DataRow = Me.Dt.NewRow
        NewRow("ELT") = Elt
        NewRow("X") = r.Left
        NewRow("T") = GlobalFunctions.GetAttribute(Elt, "top", True) * Me._Zoom
        NewRow("Y") = r.Y
        NewRow("W") = r.Width
        NewRow("H") = r.Height
        '
        'LAST LINE OF OBJECT *************************
        NewRow("YH") = NewRow("Y") + NewRow("H")
        '*********************************************
        '
        NewRow("PLAN") = Plan
        NewRow("PAGE") = CurrentPage
        NewRow("VALUE") = Value
        NewRow("FONT") = GetFont(Elt, PR, Value, New SizeF(r.Width, r.Height))
        NewRow("BACKCOLOR") = GetBackColor(Elt, PR)
        NewRow("FORECOLOR") = GetForeColor(Elt, PR)
        ' VALUE_BASE takes the pending BaseValueDouble when one is set, otherwise the displayed
        ' value.
        NewRow("VALUE_BASE") = If(BaseValueDouble = "", Value, BaseValueDouble)
        NewRow("PRINT_BOTTOM") = GetPrintBottom21(Elt, PR)
        NewRow("DR") = PR.DrPrint
        NewRow("PR") = PR
        NewRow("BOOLEAN_VALUE") = IsBooleanValue
        NewRow("FONTNAME") = CType(NewRow("FONT"), Font).FontFamily.Name
        NewRow("PADL") = PadL
        NewRow("PADT") = PadT
        NewRow("PADR") = PadR
        NewRow("PADB") = PadB
        '
        'Link
        Dim strLink As String = GlobalFunctions.GetAttribute(Elt, "hypertext", False)
        If strLink <> "" Then
            ' The hypertext target is resolved against the current data row in the same way as
            ' displayed values.
            NewRow("LIEN_HYPERTEXTE") = ReplaceAccodanceReport21(Elt, strLink, PR, PR.DrPrint, True, True, False)
        End If
        '
        Me.Dt.Rows.Add(NewRow)
    End Sub

    ''' <summary>
    ''' Walks from the element up to the report root. Page headers, page footers and complete-page
    ''' sections stop the walk with False, and printbottompage="true" returns True. An endsection id
    ''' continues the walk from that section. At the root of a subreport, the walk continues from
    ''' the element that holds it in the parent report.
    ''' </summary>
    Private Function GetPrintBottom21(Elt As XmlElement, Pr As PolyReport) As Boolean
        If Elt Is Nothing Then Return False
        Do Until Elt.Name = "polyreport"
            If {"pagefooter", "pageheader"}.Contains(Elt.Name) Then Return False
            If Elt.GetAttribute("endsection") <> "" Then Return GetPrintBottom21(GetSectionById21(Elt.GetAttribute("endsection"), Pr), Pr)
            If Elt.GetAttribute("printbottompage") = "true" Then Return True
            If Elt.GetAttribute("sectiononcompletepage") <> "" Then Return False
            Elt = Elt.ParentNode
        Loop
        'Si c'est le rapport
        If Pr.EltParentReport IsNot Nothing Then
            Return GetPrintBottom21(Pr.EltParentReport, Pr.ParentReport)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Searches for the id among footer, then detail, then header sections, and returns the first
    ''' match or Nothing.
    ''' </summary>
    Public Function GetSectionById21(Id As String, Pr As PolyReport) As XmlElement
        Dim Section As XmlElement
        Section = Pr.Doc.ChildNodes(0).SelectSingleNode("descendant::footer[@id='" & Id & "']")
        If Section Is Nothing Then
            Section = Pr.Doc.ChildNodes(0).SelectSingleNode("descendant::detail[@id='" & Id & "']")
            If Section Is Nothing Then

                Section = Pr.Doc.ChildNodes(0).SelectSingleNode("descendant::header[@id='" & Id & "']")
                If Section Is Nothing Then
                    Return Nothing
                Else
                    Return Section
                End If
            Else
                Return Section
            End If
        Else
            Return Section
        End If
    End Function

    ''' <summary>
    ''' Pushes bottom-printed rows down so that the lowest one on each page ends at the page
    ''' footer's top. For example, Height 1100, MgBottom 50, footer 50 and lowest YH 700 give a
    ''' shift of 300.
    ''' </summary>
    Private Sub PrintBottomPage21()
        Dim CP As Integer = Nothing
        Dim HBH As Decimal
        Dim CurrentRow As DataRow()
        Dim GrElt As XmlElement
        '
        'Ajusting line palcement for bottom section ******************************************************************************
        CurrentRow = Dt.Select("PRINT_BOTTOM  = 1", "PAGE, YH DESC")
        '
        For Each DrRow As DataRow In CurrentRow
            '
            If CP <> DrRow("PAGE") Then
                CP = DrRow("PAGE")
                HBH = (Me.Height - MgBottom - HeightPgFooter) - DrRow("YH")
            End If
            '
            GrElt = DrRow("ELT")
            Select Case GrElt.Name
                Case "line", "rectangle"
                    ' A shape tied to an endsection stretches down by the shift instead of moving,
                    ' so it still reaches the section's end.
                    If GrElt.GetAttribute("endsection") = "" Then
                        DrRow("Y") += HBH
                    Else
                        DrRow("H") += HBH
                    End If
                Case Else
                    DrRow("Y") += HBH
            End Select
            '
        Next
        '****************************************************************************************************************************
    End Sub

    Public Sub AddMail(SQLTrace As String)
        If Me._DrParam IsNot Nothing Then
            ' The PDF name comes from the PDFNAME parameter, with "export.pdf" used when it is
            ' null. The report is printed to that file before it is attached to the mail and
            ' traced.
            Dim FileName As String = GetFilename(Pf.Isnull(Me._DrParam("PDFNAME"), "export.pdf"))
            Me.Print(FileName, False, True)
            GlobalFunctions.AddMail(New String() {FileName})
            Me.Trace(SQLTrace, FileName)
        End If
    End Sub

End Class
