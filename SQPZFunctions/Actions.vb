Imports System.Xml
Imports System.Text
Imports ClosedXML.Excel

Namespace Appli

    ''' <summary>
    ''' The actions run by the library: the report engine (HTML document), Excel fusion and mail merge.
    ''' </summary>
    Public Class Actions
        ''' <summary>
        ''' Data access used by PolyReport to read the report definition and its rows; the shared
        ''' members take their own PolyData instead, and ReportLayout goes through General.Pold.
        ''' </summary>
        Private ReadOnly Pold As PolyData

        Public Sub New(Pold As PolyData)
            Me.Pold = Pold
        End Sub

        ''' <summary>
        ''' Returns "" when the row is Nothing or lacks the column, else the value through
        ''' General.Isnull with "" as fallback, as text, so callers can test against "" without null
        ''' checks.
        ''' </summary>
        Private Shared Function Value(Dr As DataRow, Column As String) As String
            If Dr Is Nothing OrElse Not Dr.Table.Columns.Contains(Column) Then Return ""
            Return General.Isnull(Dr(Column), "").ToString
        End Function

        ''' <summary>
        ''' Runs the report DrReport("ID") (table POLYREPORT, params/sql) with FILTER and the {FIELD} of RDatas.
        ''' Returns "NoData", "ERR: …", "OK …" when mailed, else the HTML document for the preview (its PDF beside it).
        ''' </summary>
        Public Function PolyReport(Smtp As SmtpImapConnect, DrReport As DataRow, RDatas As List(Of DataRow)) As String
            ' Any exception, such as malformed XML or a failing query, comes back as "ERR: " plus
            ' its message instead of being thrown to the caller.
            Try
                Dim Id As String = Value(DrReport, "ID")
                ' The report ID is bound as parameter @p0, not concatenated into the query.
                Dim Reports As DataTable = Pold.GetDataQuery("SELECT XML FROM POLYREPORT WHERE ID = @p0", "", False, False, True, Parameters:={Id})
                Dim Xml As String = If(Reports Is Nothing, "", General.Isnull(Reports.Rows(0)("XML"), "").ToString)
                If Xml = "" Then Return "ERR: l'état " & Id & " n'existe pas."
                Dim Doc As New XmlDocument
                Doc.LoadXml(Xml)
                ' The query lives in polyreport/params/sql; a missing or blank one ends the run
                ' with an error string before any data is read.
                Dim SqlNode As XmlNode = Doc.SelectSingleNode("polyreport/params/sql")
                If SqlNode Is Nothing OrElse SqlNode.InnerText.Trim = "" Then Return "ERR: l'état " & Id & " n'a pas de requête."
                ' Query and FILTER get their {FIELD} from RDatas only, with no current row, since
                ' no result row exists yet.
                Dim Sql As String = Polymorphe.PolymorpheFunctions.ReplaceFields(SqlNode.InnerText, Nothing, RDatas)
                Dim Filter As String = Polymorphe.PolymorpheFunctions.ReplaceFields(Value(DrReport, "FILTER"), Nothing, RDatas)
                ' GetData wraps the query with the filter; an empty result gives "NoData" and
                ' nothing is written.
                Dim Dt As DataTable = GetData(Pold, Sql, Filter)
                If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then Return "NoData"
                ' A missing params element yields Nothing through ?., and an empty title falls
                ' back to the report ID.
                Dim Title As String = CType(Doc.SelectSingleNode("polyreport/params"), XmlElement)?.GetAttribute("title")
                If String.IsNullOrEmpty(Title) Then Title = Id
                ' PDFNAME may use fields of the first result row. GetOutput puts a bare name under
                ' Temp and adds ".pdf" when it has no extension, e.g. "Facture" gives
                ' StartupPath\Temp\Facture.pdf; a name with a folder is kept as given.
                Dim Name As String = Polymorphe.PolymorpheFunctions.ReplaceFields(Value(DrReport, "PDFNAME"), Dt.Rows(0), RDatas)
                Dim PdfName As String = GetOutput(If(Name = "", Id, Name), ".pdf")
                ' The HTML file takes only the last segment of that name, with invalid file-name
                ' characters turned into "-"; e.g. "Clients/Facture 12" gives Temp\Facture
                ' 12.html.
                Name = If(Name = "", Id, IO.Path.GetFileName(Name.Replace("\"c, "/"c)))
                For Each C In IO.Path.GetInvalidFileNameChars
                    Name = Name.Replace(C, "-"c)
                Next
                Dim Dir As String = IO.Path.Combine(Application.StartupPath, "Temp")
                IO.Directory.CreateDirectory(Dir)
                Dim FileName As String = IO.Path.Combine(Dir, IO.Path.GetFileNameWithoutExtension(Name) & ".html")
                ' The constructor lays out every page, so GetHtml, Print and SavePdf only render
                ' boxes that are already placed.
                Dim Report As New ReportLayout(Doc, Dt, Id, RDatas)
                IO.File.WriteAllText(FileName, Report.GetHtml(Title), Encoding.UTF8)
                ' The preview PDF sits beside the HTML with the same base name.
                Dim PdfFile As String = IO.Path.ChangeExtension(FileName, ".pdf")
                Select Case Value(DrReport, "TYPE").ToLower
                    Case "envoi par mail"
                        Dim MailTo As String = Polymorphe.PolymorpheFunctions.ReplaceFields(Value(DrReport, "EMAIL"), Dt.Rows(0), RDatas)
                        ' An EMAIL without "@" stops here, before any PDF is saved or mail sent.
                        If MailTo.IndexOf("@") = -1 Then Return "ERR: pas d'adresse mail pour l'état " & Id
                        Report.SavePdf(PdfFile)
                        ' The body gets the SMTP signature on a new line when one is set; only the
                        ' PDF is attached, with CC and CCI taken from the action row.
                        Web.Mail.SendMail(Smtp, MailTo, Polymorphe.PolymorpheFunctions.ReplaceFields(Value(DrReport, "SUBJECT"), Dt.Rows(0), RDatas),
                                          Polymorphe.PolymorpheFunctions.ReplaceFields(Value(DrReport, "BODY"), Dt.Rows(0), RDatas) & If(Smtp.SmtpSignature <> "", vbCrLf & Smtp.SmtpSignature, ""),
                                          {PdfFile}, Value(DrReport, "CC"), Value(DrReport, "CCI"), False, False, "", False, True)
                        Return "OK: état envoyé à " & MailTo
                    Case "imprimer"
                        ' COPY goes through Val, so non-numeric text gives 0 and Print keeps the
                        ' printer's own copy count. After printing, the case falls through to save
                        ' the preview PDF and return the HTML path.
                        Report.Print(Title, Value(DrReport, "IMP"), CShort(Val(Value(DrReport, "COPY"))))
                    Case "export pdf"
                        ' Export returns the PDFNAME path, not the HTML, and skips the PDF beside
                        ' the HTML.
                        Report.SavePdf(PdfName)
                        Return PdfName
                End Select
                ' Any other TYPE is a preview: PDF beside the HTML, and the HTML path returned.
                Report.SavePdf(PdfFile)
                Return FileName
            Catch ex As Exception
                Return "ERR: " & ex.Message
            End Try
        End Function

        ' The report's query with the action's (or the sub-report's) filter, its ORDER BY kept last.
        Private Shared Function GetData(Pold As PolyData, Sql As String, Filter As String, Optional Parameters As Object() = Nothing) As DataTable
            ' With a non-blank filter, the query becomes a subquery aliased PR_DATA filtered
            ' outside, with its last ORDER BY moved after the WHERE. E.g. "SELECT * FROM T ORDER
            ' BY NOM" with "ID > 3" gives "SELECT * FROM (SELECT * FROM T ) PR_DATA WHERE ID > 3
            ' ORDER BY NOM".
            If Filter.Trim <> "" Then
                Dim iOrder As Integer = Sql.LastIndexOf("ORDER BY", StringComparison.OrdinalIgnoreCase)
                Dim Order As String = If(iOrder > 0, Sql.Substring(iOrder), "")
                If iOrder > 0 Then Sql = Sql.Substring(0, iOrder)
                Sql = "SELECT * FROM (" & Sql & ") PR_DATA WHERE " & Filter & " " & Order
            End If
            ' Parameters carries the sub-report link value bound to @p0; it is Nothing for the
            ' other callers.
            Return Pold.GetDataQuery(Sql, "", False, False, True, Nothing, 30000, False, False, Parameters)
        End Function

        ''' <summary>
        ''' The report laid out in pages (mm) as designed: page header and footer on each page, the groups of
        ''' polyreport (headers, nested group or details per row, footers) over the rows sorted by group.
        ''' </summary>
        Private Class ReportLayout
            ''' <summary>
            ''' One placed element on a page, in mm from the page's top-left. Elt keeps the styling
            ''' attributes read at render time, Text is the evaluated cell text, and Img is a
            ''' picture drawn in place of text.
            ''' </summary>
            Private Class Box
                Public Elt As XmlElement, X, Y, W, H As Single, Text As String, Img As Image
            End Class

            ''' <summary>
            ''' Each page is a list of boxes, and the last one is being filled. Pages.Count is also
            ''' the current page number during layout.
            ''' </summary>
            Private ReadOnly Pages As New List(Of List(Of Box))
            Private ReadOnly Doc As XmlDocument, Dt As DataTable, Id As String, RDatas As List(Of DataRow)
            ''' <summary>
            ''' Page geometry in mm, read once. FooterH is the total height of all page footers,
            ''' kept free at the bottom of every page.
            ''' </summary>
            Private ReadOnly PageW, PageH, MLeft, MTop, MBottom, FooterH As Single
            ''' <summary>
            ''' Y is the layout cursor on the current page, and Dx the horizontal offset added by
            ''' nested sub-reports. LastRow is the last main-table row placed, used for page headers
            ''' and footers when a break falls inside a sub-report or grid.
            ''' </summary>
            Private Y, Dx As Single, LastRow As DataRow
            ''' <summary>
            ''' Invariant culture, so numbers in attributes and CSS use "." whatever the machine's
            ''' culture.
            ''' </summary>
            Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

            Public Sub New(Doc As XmlDocument, Dt As DataTable, Id As String, RDatas As List(Of DataRow))
                Me.Doc = Doc : Me.Id = Id : Me.RDatas = RDatas
                Dim Page As XmlElement = Doc.SelectSingleNode("polyreport/params/printersetting/page"), Marge As XmlElement = Doc.SelectSingleNode("polyreport/params/printersetting/marge")
                ' Without settings, pages default to A4 (210 x 297 mm) with 10 mm margins.
                PageW = Mm(Page, "width", 210) : PageH = Mm(Page, "height", 297) : MLeft = Mm(Marge, "left", 10) : MTop = Mm(Marge, "top", 10) : MBottom = Mm(Marge, "bottom", 10)
                ' Page footers without a height count as 0.
                FooterH = Doc.SelectNodes("polyreport/pagefooter").Cast(Of XmlElement).Sum(Function(s) Mm(s, "height"))
                ' Dt must be the sorted copy whose rows Render walks, because Place tells main
                ' rows from sub-report rows by comparing Dr.Table with Dt. EndPage after Render
                ' adds the footers of the last page.
                Me.Dt = Sorted(Doc, Dt)
                Render(Doc.DocumentElement, Me.Dt.Rows.Cast(Of DataRow).ToList)
                EndPage()
            End Sub

            ''' <summary>
            ''' The sort key lists every group at any depth in document order, outer first, so rows
            ''' sharing a group value become contiguous, which Render's runs need. E.g. groups
            ''' CLIENT then DATE sort="desc" give "CLIENT,DATE DESC". Sorting returns a new table;
            ''' without groups the table is returned as is.
            ''' </summary>
            Private Shared Function Sorted(Doc As XmlDocument, Dt As DataTable) As DataTable
                Dim Sort As String = String.Join(",", Doc.SelectNodes("//group").Cast(Of XmlElement).Select(Function(g) g.GetAttribute("fieldname") & If(g.GetAttribute("sort").ToLower = "desc", " DESC", "")))
                If Sort <> "" Then Dt.DefaultView.Sort = Sort : Dt = Dt.DefaultView.ToTable
                Return Dt
            End Function

            ''' <summary>
            ''' Reads an attribute as an invariant float after dropping a trailing "*", e.g. "12.5*"
            ''' gives 12.5. A missing element, a missing attribute or unparsable text all give the
            ''' default D.
            ''' </summary>
            Private Shared Function Mm(E As XmlElement, A As String, Optional D As Single = 0) As Single
                Dim V As Single
                Return If(E IsNot Nothing AndAlso Single.TryParse(E.GetAttribute(A).TrimEnd("*"c), Globalization.NumberStyles.Float, Inv, V), V, D)
            End Function

            ' A group (or the report itself, without fieldname) over its rows: one run per value of the field.
            Private Sub Render(G As XmlElement, Rows As List(Of DataRow))
                ' Rows are cut into runs of consecutive equal keys: keys A, A, B give runs of 2
                ' and 1. Without a fieldname, TakeWhile takes every row, so there is a single run.
                Dim F As String = G.GetAttribute("fieldname"), i As Integer = 0
                Do While i < Rows.Count
                    Dim Key As String = If(F = "", "", General.Isnull(Rows(i)(F), "").ToString)
                    Dim Run As List(Of DataRow) = Rows.Skip(i).TakeWhile(Function(r) F = "" OrElse General.Isnull(r(F), "").ToString = Key).ToList
                    ' Headers get the run's first row, footers its last; Rows is the whole run so
                    ' aggregates cover the group.
                    Place(G.SelectNodes("headers/header"), Run(0), Run, F)
                    ' Only the first child group is followed; a group without one prints its
                    ' details once per row.
                    If G.SelectSingleNode("group") IsNot Nothing Then
                        Render(G.SelectSingleNode("group"), Run)
                    Else
                        Run.ForEach(Sub(r) Place(G.SelectNodes("details/detail"), r, {r}.ToList, F))
                    End If
                    Place(G.SelectNodes("footers/footer"), Run.Last, Run, F)
                    ' A run always holds at least row i, since that row matches its own key, so
                    ' the loop ends.
                    i += Run.Count
                Loop
            End Sub

            Private Sub Place(Sections As XmlNodeList, Dr As DataRow, Rows As List(Of DataRow), GroupField As String)
                For Each S As XmlElement In Sections
                    ' A new page starts on the first section, or when the section would pass the
                    ' footer area. E.g. A4, bottom margin 10 and footers 15 give a limit of 272
                    ' mm, so a 20 mm section at Y 260 breaks. Sub-report rows give their headers
                    ' the last main row.
                    If Pages.Count = 0 OrElse Y + Mm(S, "height") > PageH - MBottom - FooterH Then NewPage(If(Dr.Table Is Dt, Dr, LastRow))
                    Add(S, Dr, Rows, GroupField)
                Next
                ' Remembered for later page footers and for breaks inside sub-reports and grids.
                If Dr.Table Is Dt Then LastRow = Dr
            End Sub

            ' The section's elements at its top; then its sub-reports and polygrids, each from that top, the section growing with their rows.
            Private Sub Add(S As XmlElement, Dr As DataRow, Rows As List(Of DataRow), GroupField As String)
                ' Bottom starts at the section's designed height and only grows. OrderBy on a
                ' Boolean keeps the original order but puts sub-reports and polygrids after the
                ' plain elements.
                Dim Top As Single = Y, Bottom As Single = Y + Mm(S, "height"), Page As List(Of Box) = Pages.Last
                For Each E As XmlElement In S.ChildNodes.OfType(Of XmlElement).OrderBy(Function(x) {"subreport", "polygrid"}.Contains(x.Name))
                    If {"subreport", "polygrid"}.Contains(E.Name) Then
                        ' Each sub-report or grid starts at the section top, unless an earlier one
                        ' broke the page; then it continues at the cursor on the new page.
                        If Pages.Last Is Page Then Y = Top
                        ' A page break among its rows ends and starts pages with this main row.
                        If Dr?.Table Is Dt Then LastRow = Dr
                        If E.Name = "subreport" Then SubReport(E, Dr) Else Grid(E, Dr)
                        ' On the same page the section ends at the lower of its height and the
                        ' content's end; after a break it ends where the content stopped on the
                        ' new page.
                        Bottom = If(Pages.Last Is Page, Math.Max(Bottom, Y), Y)
                        Continue For
                    End If
                    ' X adds the left margin and any sub-report offset, and Y is relative to the
                    ' section top; only cells get evaluated text.
                    Dim B As New Box With {.Elt = E, .X = MLeft + Dx + Mm(E, "left"), .Y = Top + Mm(E, "top"), .W = Mm(E, "width"), .H = Mm(E, "height"),
                                   .Text = If(E.Name = "cell", Eval(E, Dr, Rows, GroupField), "")}
                    ' Images, charts, drawings and QR-code cells ask General.GetReportImage for a
                    ' picture; when one comes back its text is cleared so only the picture shows,
                    ' else the text stays.
                    If {"image", "chart", "drawing"}.Contains(E.Name) OrElse E.GetAttribute("qrcode") = "true" Then B.Img = General.GetReportImage(Id, E, Dr, B.Text, B.W, B.H) : B.Text = If(B.Img Is Nothing, B.Text, "")
                    ' A drawing has the size of its picture (as the classic engine's), its section growing with it.
                    If E.Name = "drawing" AndAlso B.Img IsNot Nothing Then B.W = B.Img.Width * 25.4F / B.Img.HorizontalResolution : B.H = B.Img.Height * 25.4F / B.Img.VerticalResolution : Bottom = Math.Max(Bottom, B.Y + B.H)
                    Page.Add(B)
                Next
                ' The next section starts at this section's bottom.
                Y = Bottom
            End Sub

            ' A sub-report (as LoadSubReport21): the rows of report reportname whose linkchild is the parent row's linkparent (a parameter), and its filter, laid out here.
            Private Sub SubReport(E As XmlElement, Dr As DataRow)
                ' The filter attribute takes its {FIELD} from the parent row. A reportname with no
                ' stored XML lays out nothing.
                Dim Sr As New XmlDocument, Filter As String = Polymorphe.PolymorpheFunctions.ReplaceFields(E.GetAttribute("filter"), Dr, Nothing), Link As Object() = Nothing
                Dim Xml As String = General.Isnull(General.Pold.GetDataScalar("SELECT XML FROM POLYREPORT WHERE ID = @p0", False, False, 30000, {E.GetAttribute("reportname")}), "").ToString
                If Xml = "" Then Return
                Sr.LoadXml(Xml)
                ' With linkparent, the filter becomes linkchild = @p0, ANDed with the attribute
                ' filter, and the parent's value is bound as text. E.g. linkchild CLIENT_ID,
                ' parent ID 42 and filter "ETAT = 1" give "CLIENT_ID = @p0 AND ETAT = 1" with @p0
                ' = "42".
                If E.GetAttribute("linkparent") <> "" Then Filter = E.GetAttribute("linkchild") & " = @p0" & If(Filter = "", "", " AND " & Filter) : Link = {Dr(E.GetAttribute("linkparent")).ToString}
                Dim Rows As DataTable = GetData(General.Pold, Polymorphe.PolymorpheFunctions.ReplaceFields(Sr.SelectSingleNode("polyreport/params/sql").InnerText, Nothing, RDatas), Filter, Link)
                If Rows Is Nothing OrElse Rows.Rows.Count = 0 Then Return
                ' The element's top and left offset the nested layout. Dx is restored afterwards,
                ' but Y stays where the sub-report ended so Add can grow the section.
                Y += Mm(E, "top") : Dx += Mm(E, "left")
                ' Sorted by the sub-report's own groups; its rows are not in Dt, so page breaks
                ' inside it use LastRow.
                Render(Sr.DocumentElement, Sorted(Sr, Rows).Rows.Cast(Of DataRow).ToList)
                Dx -= Mm(E, "left")
            End Sub

            ' A polygrid (as LoadPg): the rows of its SQL in a bordered table, under its column titles unless polygrid_header_hidden, over the sums of its number columns with polygrid_total.
            Private Sub Grid(E As XmlElement, Dr As DataRow)
                ' The grid query is the element's inner XML with fields of the row and of RDatas,
                ' run without a filter.
                Dim G As DataTable = GetData(General.Pold, Polymorphe.PolymorpheFunctions.ReplaceFields(XmlUtilities.GetValidXml(E.InnerXml), Dr, RDatas), "")
                If G Is Nothing OrElse G.Rows.Count = 0 Then Return
                Dim Cols As List(Of DataColumn) = G.Columns.Cast(Of DataColumn).ToList, Rows As List(Of DataRow) = G.Rows.Cast(Of DataRow).ToList
                Y += Mm(E, "top")
                ' Titles are the bare column names, so Eval leaves them as literal text.
                If E.GetAttribute("polygrid_header_hidden") <> "true" Then GridLine(E, Cols.Select(Function(c) c.ColumnName).ToList, Nothing, Nothing)
                ' Each result row becomes a line of "{column}" placeholders evaluated against that
                ' row.
                Rows.ForEach(Sub(r) GridLine(E, Cols.Select(Function(c) "{" & c.ColumnName & "}").ToList, r, Nothing))
                ' Numeric columns get "=sum({column})" and others stay empty; passing Rows makes
                ' Eval aggregate over the whole grid.
                If E.GetAttribute("polygrid_total") = "true" Then GridLine(E, Cols.Select(Function(c) If(PolyData.DataColumnIsNumeric(c), "=sum({" & c.ColumnName & "})", "")).ToList, Nothing, Rows)
            End Sub

            Private Sub GridLine(E As XmlElement, Texts As List(Of String), Dr As DataRow, Rows As List(Of DataRow))
                ' Lines are a fixed 5 mm; a line that would pass the footer area first opens a
                ' page headed with the last main row.
                If Y + 5 > PageH - MBottom - FooterH Then NewPage(LastRow)
                For i = 0 To Texts.Count - 1
                    Dim C As XmlElement = E.OwnerDocument.CreateElement("cell")
                    C.InnerText = Texts(i)
                    ' On the totals line, each column takes its standard decimal format from
                    ' General.GetStandardFormatDecimal.
                    If Rows IsNot Nothing Then C.SetAttribute("format", General.GetStandardFormatDecimal(Rows(0).Table, Rows(0).Table.Columns(i).ColumnName))
                    For Each S In {"left", "top", "right", "bottom"} : C.SetAttribute("border-" & S, "solid;1;black") : Next
                    ' The grid width is split equally: 120 mm over 4 columns gives 30 mm cells,
                    ' the third starting 60 mm from the grid's left.
                    Pages.Last.Add(New Box With {.Elt = C, .X = MLeft + Dx + Mm(E, "left") + i * Mm(E, "width") / Texts.Count, .Y = Y, .W = Mm(E, "width") / Texts.Count, .H = 5, .Text = Eval(C, Dr, Rows, "")})
                Next
                Y += 5
            End Sub

            Private Sub NewPage(Dr As DataRow)
                ' Dx is cleared while the page headers are placed so a surrounding sub-report does
                ' not shift them, then restored. The previous page gets its footers first, and the
                ' cursor ends below the new headers.
                Dim D As Single = Dx
                Dx = 0
                If Pages.Count > 0 Then EndPage()
                Pages.Add(New List(Of Box))
                Y = MTop
                For Each S As XmlElement In Doc.SelectNodes("polyreport/pageheader")
                    Add(S, Dr, Nothing, "")
                Next
                Dx = D
            End Sub

            Private Sub EndPage()
                ' Footers sit at a fixed place above the bottom margin, stacked downward with the
                ' last main row; Y is moved, but NewPage resets it.
                Y = PageH - MBottom - FooterH
                For Each S As XmlElement In Doc.SelectNodes("polyreport/pagefooter")
                    Add(S, LastRow, Nothing, "")
                Next
            End Sub

            ' A cell: =sum/avg/min/max/count({F}) over the rows of its group, else its {FIELD} or {FIELD;format} of the row, then any =formula by the database (as CompileFunction).
            Private Function Eval(E As XmlElement, Dr As DataRow, Rows As List(Of DataRow), GroupField As String) As String
                ' The aggregate form must begin the text (spaces ignored) and needs Rows;
                ' otherwise the cell falls through to field replacement.
                Dim Text As String = XmlUtilities.GetValidXml(E.InnerXml), Fmt As String = E.GetAttribute("format")
                Dim M = RegularExpressions.Regex.Match(Text.Replace(" ", ""), "^=(sum|avg|min|max|count)\(\{([^}]+)\}\)", RegularExpressions.RegexOptions.IgnoreCase)
                If M.Success AndAlso Rows IsNot Nothing Then
                    Dim Fn As String = M.Groups(1).Value.ToLower
                    ' count counts rows, while the others read the field as Decimal with nulls and
                    ' a missing column as 0. E.g. 10, 20 and null give sum 30, avg 10 and min 0.
                    ' The default format comes from the group's field, not the aggregated one.
                    Dim V = Rows.Select(Function(r) If(Fn <> "count" AndAlso r.Table.Columns.Contains(M.Groups(2).Value), CDec(General.Isnull(r(M.Groups(2).Value), 0)), 0D)).ToList
                    Dim Total As Decimal = If(Fn = "count", V.Count, If(Fn = "min", V.Min, If(Fn = "max", V.Max, If(Fn = "avg", V.Average, V.Sum))))
                    Return Format(Total, If(Fmt = "", General.GetStandardFormatDecimal(Dt, GroupField), Fmt))
                End If
                ' Matches {NAME} or {NAME;format}; a format after ";" overrides the cell's format
                ' attribute.
                Text = RegularExpressions.Regex.Replace(Text, "\{([^{};]+)(;([^{}]*))?\}",
                    Function(f)
                        Dim N As String = f.Groups(1).Value, Ft As String = If(f.Groups(3).Success, f.Groups(3).Value, Fmt)
                        ' {pagenumber} is the page count when the cell is laid out, i.e. its own
                        ' page; {totalpagecount} waits for GetText, as the total is only known
                        ' after layout.
                        If N.ToLower = "pagenumber" Then Return Pages.Count.ToString
                        ' Unknown fields, or cells without a row, keep the placeholder text
                        ' unchanged.
                        If Dr Is Nothing OrElse Not Dr.Table.Columns.Contains(N) Then Return f.Value
                        Dim V As Object = Dr(N)
                        If IsDBNull(V) Then Return ""
                        ' Inside a formula, numbers are written invariant and unformatted so the
                        ' database can parse them; elsewhere they are formatted.
                        If PolyData.DataColumnIsNumeric(Dr.Table.Columns(N)) Then Return If(Text.StartsWith("="), CDec(V).ToString(Inv), Format(CDec(V), If(Ft = "", General.GetStandardFormatDecimal(Dr.Table, N), Ft)))
                        If TypeOf V Is Date Then Return CDate(V).ToString(If(Ft = "", "dd/MM/yyyy", Ft))
                        Return V.ToString
                    End Function)
                If Not Text.StartsWith("=") Then Return Text
                ' The formula after "=" runs as SELECT with 1.0* before it and after each "(" to
                ' force decimal arithmetic: "=({A}/{B})" with 1 and 4 becomes "SELECT
                ' 1.0*(1.0*1/4)", giving 0.25 instead of integer 0. A non-numeric result gives the
                ' error text.
                Dim S As Object = General.Pold.GetDataScalar("SELECT 1.0*" & Text.Substring(1).Replace("(", "(1.0*"), True)
                Return If(IsNumeric(S), Format(CDec(S), Fmt), "Erreur Formule")
            End Function

            Private Shared Function Format(V As Decimal, Fmt As String) As String
                ' "n*" in any case means trailing zeros dropped when the text has a "." point:
                ' 12.500 gives "12.5" and 3.000 gives "3". Any other value is a .NET format
                ' string, such as "N2".
                If Fmt.ToLower <> "n*" Then Return V.ToString(Fmt)
                Return If(V.ToString.Contains("."), V.ToString.TrimEnd("0"c).TrimEnd("."c), V.ToString)
            End Function

            Private Function GetText(B As Box) As String
                ' The total page count is only known once layout ends, so it is filled in at
                ' render time.
                Return B.Text.Replace("{totalpagecount}", Pages.Count.ToString)
            End Function

            Private Shared Function Borders(B As Box) As IEnumerable(Of String())
                ' Each attribute reads "style;width;color"; the side name is put first and ";;;"
                ' added so the split always has at least four parts. Sides without a style are
                ' dropped. E.g. border-top "solid;2;red" gives {"top", "solid", "2", "red", …}.
                Return {"left", "top", "right", "bottom"}.Select(Function(s) (s & ";" & B.Elt.GetAttribute("border-" & s) & ";;;").Split(";"c)).Where(Function(a) a(1) <> "")
            End Function

            Public Function GetHtml(Title As String) As String
                ' Text is HTML-encoded and its line feeds become <br>.
                Dim Enc = Function(s As String) Net.WebUtility.HtmlEncode(s).Replace(vbLf, "<br>")
                Dim Sb As New StringBuilder("<!DOCTYPE html><html><head><meta charset=""utf-8""><title>" & Enc(Title) & "</title>")
                Sb.Append("<style>body{background:#ccc;font-family:Arial;font-size:10pt}.page{position:relative;background:#fff;margin:8px auto;overflow:hidden}.page div{position:absolute;overflow:hidden}</style></head><body>")
                For Each P In Pages
                    ' Each page is a relatively positioned div sized in mm; its boxes are
                    ' absolutely placed in mm, with "." decimals through Inv.
                    Sb.Append(String.Format(Inv, "<div class=""page"" style=""width:{0}mm;height:{1}mm"">", PageW, PageH))
                    For Each B In P
                        ' Font and alignment attributes become CSS, with a trailing "*" dropped
                        ' and font-size in pt; borders become width in px, then style and color,
                        ' defaulting to 1 and black.
                        Dim Css As String = String.Join("", {"font-family", "font-size", "font-weight", "font-style", "text-align"}.Where(Function(a) B.Elt.GetAttribute(a) <> "").Select(Function(a) a & ":" & B.Elt.GetAttribute(a).TrimEnd("*"c) & If(a = "font-size", "pt", "") & ";")) &
                            String.Join("", Borders(B).Select(Function(d) String.Format("border-{0}:{1}px {2} {3};", d(0), If(d(2) = "", "1", d(2)), d(1), If(d(3) = "", "black", d(3)))))
                        Sb.Append(String.Format(Inv, "<div style=""left:{0}mm;top:{1}mm;width:{2}mm;height:{3}mm;{4}"">{5}</div>", B.X, B.Y, B.W, B.H, Css,
                            If(B.Img Is Nothing, Enc(GetText(B)), "<img style=""width:100%;height:100%"" src=""data:image/png;base64," & Convert.ToBase64String(Png(B.Img)) & """>")))
                    Next
                    Sb.Append("</div>")
                Next
                Return Sb.Append("</body></html>").ToString
            End Function

            ' Each box of the page through Text(box, text, font, alignment), Line(x1, y1, x2, y2, width) and Picture(box), in mm.
            Private Sub Draw(Page As Integer, Text As Action(Of Box, String, Font, StringAlignment), Line As Action(Of Single, Single, Single, Single, Single), Picture As Action(Of Box))
                ' Shared by Print and SavePdf, so paper and PDF get the same drawing; coordinates
                ' stay in mm and each callback scales them. A picture is drawn before the box's
                ' text, which is empty for pictures.
                For Each B In Pages(Page)
                    Dim E As XmlElement = B.Elt
                    If B.Img IsNot Nothing Then Picture(B)
                    ' Fonts default to Arial 10; text-align right maps to Far, center to Center,
                    ' anything else to Near.
                    Text(B, GetText(B), New Font(If(E.GetAttribute("font-family") = "", "Arial", E.GetAttribute("font-family")), If(Mm(E, "font-size") > 0, Mm(E, "font-size"), 10),
                         If(E.GetAttribute("font-weight").ToLower = "bold", FontStyle.Bold, FontStyle.Regular) Or If(E.GetAttribute("font-style").ToLower = "italic", FontStyle.Italic, FontStyle.Regular)),
                         If(E.GetAttribute("text-align") = "right", StringAlignment.Far, If(E.GetAttribute("text-align") = "center", StringAlignment.Center, StringAlignment.Near)))
                    For Each D In Borders(B)
                        ' Each bordered side is one segment, e.g. right runs from (X+W, Y) to
                        ' (X+W, Y+H). Its px width becomes mm at 0.2646 mm per px (25.4/96), and a
                        ' missing or zero width counts as 1.
                        Line(If(D(0) = "right", B.X + B.W, B.X), If(D(0) = "bottom", B.Y + B.H, B.Y), If(D(0) = "left", B.X, B.X + B.W), If(D(0) = "top", B.Y, B.Y + B.H), CSng(If(Val(D(2)) > 0, Val(D(2)), 1)) * 0.2646F)
                    Next
                Next
            End Sub

            Public Sub Print(Title As String, Printer As String, Copies As Short)
                Dim Pd As New Printing.PrintDocument With {.DocumentName = Title}
                ' An empty printer name keeps the default printer, and a copy count of 0 or less
                ' keeps its default copies.
                If Printer <> "" Then Pd.PrinterSettings.PrinterName = Printer
                If Copies > 0 Then Pd.PrinterSettings.Copies = Copies
                Dim P As Integer = 0
                ' Points per mm with PageUnit in points: 210 mm gives about 595 pt.
                Dim K As Single = 72 / 25.4F
                ' P counts printed pages: each PrintPage event draws page P and asks for more
                ' until every laid-out page is done.
                AddHandler Pd.PrintPage, Sub(s, e)
                                             e.Graphics.PageUnit = GraphicsUnit.Point
                                             Draw(P, Sub(B, T, F, A) e.Graphics.DrawString(T, F, Brushes.Black, New RectangleF(B.X * K, B.Y * K, B.W * K, B.H * K), New StringFormat(StringFormatFlags.NoClip) With {.Alignment = A}),
                                                  Sub(X1, Y1, X2, Y2, W) e.Graphics.DrawLine(New Pen(Color.Black, W * K), X1 * K, Y1 * K, X2 * K, Y2 * K), Sub(B) e.Graphics.DrawImage(B.Img, B.X * K, B.Y * K, B.W * K, B.H * K))
                                             P += 1
                                             e.HasMorePages = P < Pages.Count
                                         End Sub
                Pd.Print()
            End Sub

            Public Sub SavePdf(FileName As String)
                ' A fallback font resolver is installed only when none exists yet, so repeated
                ' saves keep the first one.
                If PdfSharp.Fonts.GlobalFontSettings.FallbackFontResolver Is Nothing Then PdfSharp.Fonts.GlobalFontSettings.FallbackFontResolver = New PdfSharp.Snippets.Font.FailsafeFontResolver
                Dim K As Double = 72 / 25.4
                Using Pdf As New PdfSharp.Pdf.PdfDocument
                    For p = 0 To Pages.Count - 1
                        Dim Pg As PdfSharp.Pdf.PdfPage = Pdf.AddPage
                        Pg.Width = PdfSharp.Drawing.XUnit.FromMillimeter(PageW) : Pg.Height = PdfSharp.Drawing.XUnit.FromMillimeter(PageH)
                        Using G As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(Pg)
                            ' Drawing fonts are mapped to PDF fonts with the style cast by value,
                            ' and alignment to top-left, top-center or top-right formats.
                            Draw(p, Sub(B, T, F, A) G.DrawString(T, New PdfSharp.Drawing.XFont(F.Name, F.Size, CType(F.Style, PdfSharp.Drawing.XFontStyleEx)), PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(B.X * K, B.Y * K, B.W * K, B.H * K),
                                                    If(A = StringAlignment.Far, PdfSharp.Drawing.XStringFormats.TopRight, If(A = StringAlignment.Center, PdfSharp.Drawing.XStringFormats.TopCenter, PdfSharp.Drawing.XStringFormats.TopLeft))),
                                 Sub(X1, Y1, X2, Y2, W) G.DrawLine(New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, W * K), X1 * K, Y1 * K, X2 * K, Y2 * K),
                                 Sub(B)
                                     ' Each picture is copied into a new Bitmap and re-encoded as
                                     ' PNG so XImage can load it from a stream.
                                     Using Copy As New Bitmap(B.Img)
                                         G.DrawImage(PdfSharp.Drawing.XImage.FromStream(New IO.MemoryStream(Png(Copy))), B.X * K, B.Y * K, B.W * K, B.H * K)
                                     End Using
                                 End Sub)
                        End Using
                    Next
                    ' The target folder is created when the name has one; a bare file name saves
                    ' to the current directory.
                    If IO.Path.GetDirectoryName(FileName) <> "" Then IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FileName))
                    Pdf.Save(FileName)
                End Using
            End Sub

            Private Shared Function Png(Img As Image) As Byte()
                Using Ms As New IO.MemoryStream
                    Img.Save(Ms, Imaging.ImageFormat.Png)
                    Return Ms.ToArray
                End Using
            End Function
        End Class

        Private Shared Function LoadTable(Dt As DataTable, Datas As String) As DataTable
            ' Rows are separated by "¦" and columns by "¶"; a line without "¶" is skipped, so
            ' "A¶B¦C¶" gives rows (A, B) and (C, empty).
            For Each Line In If(Datas, "").Split("¦"c)
                If Not Line.Contains("¶") Then Continue For
                Dim Cols() As String = Line.Split("¶"c)
                Dim Dr As DataRow = Dt.NewRow
                ' Values fill columns by position up to the shorter of the two lists. Empty values
                ' keep the column default, and values that do not convert to the column type are
                ' left unset without error.
                For i = 0 To Math.Min(Cols.Length, Dt.Columns.Count) - 1
                    If Cols(i) <> "" Then
                        Try
                            Dr(i) = Cols(i)
                        Catch
                        End Try
                    End If
                Next
                Dt.Rows.Add(Dr)
            Next
            Return Dt
        End Function

        Private Shared Function GetPath(Pold As PolyData, Path As String) As String
            ' A relative path that is not found from the current directory is taken under the
            ' Chemin_Etat parameter; empty, rooted or existing paths are kept.
            If Path <> "" AndAlso Not IO.File.Exists(Path) AndAlso Not IO.Path.IsPathRooted(Path) Then Path = IO.Path.Combine(Pold.GetParameter("Chemin_Etat", ""), Path)
            Return Path
        End Function

        Private Shared Function GetOutput(Name As String, Template As String) As String
            ' An empty name gives "", which callers treat as "build a default name".
            If Name = "" Then Return ""
            ' A bare name goes under Temp beside the startup path, and a missing extension is
            ' taken from Template: "Devis" with "modele.xlsx" gives StartupPath\Temp\Devis.xlsx.
            ' PolyReport passes ".pdf" as the template for this reason.
            If Not Name.Contains("\") AndAlso Not Name.Contains("/") Then
                Dim Dir As String = IO.Path.Combine(Application.StartupPath, "Temp")
                IO.Directory.CreateDirectory(Dir)
                Name = IO.Path.Combine(Dir, Name)
            End If
            If IO.Path.GetExtension(Name) = "" Then Name &= IO.Path.GetExtension(Template)
            Return Name
        End Function

        Private Shared Sub OpenFile(FileName As String)
            Try
                ' The file opens through the shell in its associated program; a failure is shown
                ' as a warning rather than thrown.
                Process.Start(New ProcessStartInfo(FileName) With {.UseShellExecute = True})
            Catch ex As Exception
                General.ShowMsg("Ouverture de " & FileName & vbCrLf & ex.Message, General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
            End Try
        End Sub

        ''' <summary>
        ''' "Fusion Excel": PARAMETERS = GetXlsFusionParams¥GetXlsFusionLinks strings. The first row of the
        ''' query (SQL, {FIELD} of RDatas) fills the CELLs of the linked FIELDs in sheet SHEET of a copy of
        ''' TEMPLATE saved as OUTPUT, mailed to MAIL_AD when given, opened when OPEN and OpenAllowed.
        ''' </summary>
        Public Shared Sub XlsFusion(Smtp As SmtpImapConnect, Pold As PolyData, Dr As DataRow, RDatas As List(Of DataRow), OpenAllowed As Boolean)
            Try
                ' The two "¥" parts are rebuilt into tables by LoadTable; with fewer than two
                ' parts, or no parameter row, nothing happens, and only the first parameter row is
                ' used.
                Dim Parts() As String = General.Isnull(Dr("PARAMETERS"), "").ToString.Split("¥"c)
                If Parts.Length < 2 Then Exit Sub
                Dim Params As DataTable = LoadTable(TablesDefinition.GetXlsFusionParams, Parts(0))
                Dim Links As DataTable = LoadTable(TablesDefinition.GetXlsFusionLinks, Parts(1))
                If Params.Rows.Count = 0 Then Exit Sub
                Dim P As DataRow = Params.Rows(0)
                ' TEMPLATE gets fields from RDatas and is resolved through GetPath; a missing file
                ' stops with a warning.
                Dim Template As String = GetPath(Pold, Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "TEMPLATE"), Nothing, RDatas))
                If Not IO.File.Exists(Template) Then
                    General.ShowMsg("Le modèle Excel " & Template & " n'existe pas.", General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                    Exit Sub
                End If
                Dim Data As DataRow = Nothing
                Dim Sql As String = Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "SQL"), Nothing, RDatas)
                ' SQL is optional. With it, an empty result stops with a warning and only its
                ' first row feeds the fields; without it, Data stays Nothing and fields come from
                ' RDatas.
                If Sql <> "" Then
                    Dim Dt As DataTable = Pold.GetDataQuery(Sql, "", False, False, True, Nothing, 30000, False, False)
                    If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then
                        General.ShowMsg("Aucune donnée pour la fusion Excel.", General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                        Exit Sub
                    End If
                    Data = Dt.Rows(0)
                End If
                Dim Output As String = GetOutput(Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "OUTPUT"), Data, RDatas), Template)
                ' An empty OUTPUT gives the template's name plus a timestamp, saved under Temp
                ' with the template's extension.
                If Output = "" Then Output = GetOutput(IO.Path.GetFileNameWithoutExtension(Template) & " " & Now.ToString("ddMMyy HHmmss"), Template)
                Using Wb As New XLWorkbook(Template)
                    ' SHEET selects a worksheet by name; without it, the first sheet is used.
                    Dim Ws As IXLWorksheet = If(Value(P, "SHEET") <> "", Wb.Worksheet(Value(P, "SHEET")), Wb.Worksheet(1))
                    For Each L As DataRow In Links.Rows
                        Dim Cell As String = Value(L, "CELL"), Field As String = Value(L, "FIELD")
                        If Cell = "" OrElse Field = "" Then Continue For
                        ' Braces are normalized, so "CLIENT" and "{CLIENT}" both give "{CLIENT}".
                        ' An unchanged placeholder means the field was not found, and the cell
                        ' keeps its template content.
                        Dim V As String = Polymorphe.PolymorpheFunctions.ReplaceFields("{" & Field.Trim("{"c, "}"c) & "}", Data, RDatas)
                        If V = "{" & Field.Trim("{"c, "}"c) & "}" Then Continue For
                        Dim D As Decimal
                        ' Text that parses as Decimal in the current culture is stored as a number
                        ' so the sheet can compute with it; anything else is stored as text.
                        If Decimal.TryParse(V, D) Then Ws.Cell(Cell).Value = D Else Ws.Cell(Cell).Value = V
                    Next
                    Wb.SaveAs(Output)
                End Using
                Dim MailTo As String = Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "MAIL_AD"), Data, RDatas)
                ' Mail needs an address with "@" and a connection; the workbook is attached, and
                ' no signature is appended here.
                If MailTo.Contains("@") AndAlso Smtp IsNot Nothing Then Web.Mail.SendMail(Smtp, MailTo, Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "MAIL_SUBJECT"), Data, RDatas),
                    Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "MAIL_BODY"), Data, RDatas), {Output}, "", "", False, False, "", False, False)
                ' A null OPEN counts as true, so only an explicit "false" in any case keeps the
                ' file closed; OpenAllowed can also block it.
                If OpenAllowed AndAlso General.Isnull(P("OPEN"), "True").ToString.ToLower <> "false" Then OpenFile(Output)
            Catch ex As Exception
                General.ShowMsg("Fusion Excel" & vbCrLf & ex.Message, General.TypeMessage.Err_Message, Nothing, "Séquoia Px-Pz", 0, "", False)
            End Try
        End Sub

        ''' <summary>
        ''' "Publipostage": PARAMETERS = document¥query¥preview¥output name¥don't open. A .docx is merged
        ''' (one page per row of the query), a .xlsx gets the {FIELD} of each row in a copy of its first sheet.
        ''' </summary>
        Public Shared Sub Publipostage(Pold As PolyData, Dr As DataRow, RDatas As List(Of DataRow))
            ' With fewer than three "¥" parts nothing happens. Rows come from the query; with a
            ' blank query, the first RDatas row alone is merged.
            Dim S() As String = General.Isnull(Dr("PARAMETERS"), "").ToString.Split("¥"c)
            If S.Length < 3 Then Exit Sub
            Dim Template As String = GetPath(Pold, Polymorphe.PolymorpheFunctions.ReplaceFields(S(0), Nothing, RDatas))
            Dim Rows As New List(Of DataRow)
            Dim Sql As String = Polymorphe.PolymorpheFunctions.ReplaceFields(S(1), Nothing, RDatas)
            If Sql.Trim <> "" Then
                Dim Dt As DataTable = Pold.GetDataQuery(Sql, "", False, False, True, Nothing, 30000, False, False)
                If Dt IsNot Nothing Then Rows.AddRange(Dt.Rows.Cast(Of DataRow))
            ElseIf RDatas IsNot Nothing AndAlso RDatas.Count > 0 Then
                Rows.Add(RDatas(0))
            End If
            If Rows.Count = 0 Then
                General.ShowMsg("Aucune donnée pour le publipostage.", General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                Exit Sub
            End If
            ' The output name, from the fourth part, takes fields of the first merged row.
            Dim Output As String = GetOutput(Polymorphe.PolymorpheFunctions.ReplaceFields(If(S.Length >= 4, S(3), ""), Rows(0), RDatas), Template)
            Dim Result As String
            ' A .xlsx template in any case goes to XlsMerge; any other goes to the Word merge.
            ' Both return a path or an "ERR:" text.
            If Template.ToLower.EndsWith(".xlsx") Then
                Result = XlsMerge(Template, Output, Rows)
            Else
                Result = Export.WordExport.Fusion(Template, Output, Rows)
            End If
            If Result.StartsWith("ERR:") Then
                General.ShowMsg(Result, General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
            ElseIf Not (S.Length >= 5 AndAlso S(4).ToLower = "true") Then
                OpenFile(Result)
            End If
        End Sub

        Private Shared Function XlsMerge(Template As String, Output As String, Rows As List(Of DataRow)) As String
            Try
                If Not IO.File.Exists(Template) Then Return "ERR: le modèle " & Template & " n'existe pas."
                ' An empty output name becomes the template name plus a timestamp under Temp.
                If Output = "" Then Output = GetOutput(IO.Path.GetFileNameWithoutExtension(Template) & " " & Now.ToString("ddMMyy HHmmss"), Template)
                Using Wb As New XLWorkbook(Template)
                    Dim Model As IXLWorksheet = Wb.Worksheet(1)
                    ' Rows run from last to first: each copy is inserted right after the model,
                    ' pushing earlier copies right, so sheets end in row order, e.g. Sheet1,
                    ' "Sheet1 2", "Sheet1 3". The model is filled last, once every copy has been
                    ' taken from its placeholders.
                    For i = Rows.Count - 1 To 0 Step -1
                        Dim Ws As IXLWorksheet = If(i = 0, Model, Model.CopyTo(Model.Name & " " & (i + 1), Model.Position + 1))
                        ' Only text cells containing "{" are rewritten, with fields of that
                        ' sheet's row.
                        For Each C In Ws.CellsUsed(Function(x) x.DataType = XLDataType.Text AndAlso x.GetString.Contains("{"))
                            C.Value = Polymorphe.PolymorpheFunctions.ReplaceFields(C.GetString, Rows(i), Nothing)
                        Next
                    Next
                    Wb.SaveAs(Output)
                End Using
                Return Output
            Catch ex As Exception
                Return "ERR: " & ex.Message
            End Try
        End Function

    End Class

End Namespace
