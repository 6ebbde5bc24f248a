Imports System.Xml
Imports Sequoia_PX_NET

''' <summary>
''' Every test gets a new instance of this class, so the constructor seeds a fresh TestDatabase and
''' Dispose puts the process-wide settings back after each test. The "Database" collection makes
''' xUnit run these tests one at a time alongside the other classes in that collection, which
''' matters because they all share GlobalFunctions state and the thread culture.
''' </summary>
<Collection("Database")>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' The instance owns this database, and Dispose disposes it last, after the globals that point
    ''' at its connection have been cleared.
    ''' </summary>
    Private ReadOnly Db As New TestDatabase

    ''' <summary>
    ''' ReportXml is the base report that almost every test edits with String.Replace. Those edits
    ''' look for exact substrings such as height=""60"", &lt;footer height=""8""&gt;,
    ''' &lt;/cell&gt;&lt;/detail&gt; and &gt;{pagenumber}&lt;. If any of these texts changes here,
    ''' the matching Replace silently does nothing and the expected strings stop matching. The rows
    ''' are grouped on CLIENT. A has 10, 15 and 20, which sum to 45, and B has 7 and 3, which sum to
    ''' 10. A detail height of 60 against a 297-high page spreads the rows over two pages, and tests
    ''' that want a single page cut it to 6.
    ''' </summary>
    Private Const ReportXml As String = "<polyreport><params isnewdim=""true""><sql>SELECT CLIENT, MONTANT FROM VENTE</sql><printersetting><page width=""210"" height=""297"" /><marge left=""10"" right=""10"" top=""10"" bottom=""10"" /></printersetting></params>" &
        "<pageheader height=""10""><cell left=""0"" top=""0"" width=""50"" height=""5"">Ventes</cell></pageheader>" &
        "<group fieldname=""CLIENT""><headers><header height=""8""><cell left=""0"" top=""0"" width=""50"" height=""5"">{CLIENT}</cell></header></headers>" &
        "<details><detail height=""60""><cell left=""10"" top=""0"" width=""30"" height=""5"">{MONTANT}</cell></detail></details>" &
        "<footers><footer height=""8""><cell left=""10"" top=""0"" width=""30"" height=""5"">=sum({MONTANT})</cell></footer></footers></group>" &
        "<pagefooter height=""10""><cell left=""0"" top=""0"" width=""50"" height=""5"">{pagenumber}</cell></pagefooter></polyreport>"

    Public Sub New()
        ' Each query passes False and 0 to ExecuteQuery, as every setup call in this class does.
        ' The five VENTE rows are the source of every amount and sum in the expected strings
        ' below.
        Db.Pd.ExecuteQuery("CREATE TABLE VENTE (CLIENT VARCHAR(20), MONTANT DECIMAL(10,2))", False, 0)
        Db.Pd.ExecuteQuery("INSERT INTO VENTE VALUES ('A', 10), ('A', 15), ('A', 20), ('B', 7), ('B', 3)", False, 0)
        ' Doubling the single quotes keeps the XML a valid SQL string literal. PreviewOf and the
        ' UPDATE statements below apply the same rule to the XML they write.
        Db.Pd.ExecuteQuery("INSERT INTO POLYREPORT (ID, XML) VALUES ('R1', '" & ReportXml.Replace("'", "''") & "')", False, 0)
        ' Pold must be set before any report is built, because the builds below receive no
        ' connection of their own. Dispose sets it back to Nothing.
        GlobalFunctions.Pold = Db.Pd
        ' The program's culture (Samarkand): the user's, with "." as decimal separator.
        Culture = Threading.Thread.CurrentThread.CurrentCulture
        ' The culture in force before this test is kept in Culture so that Dispose can restore it.
        ' fr-FR keeps its own group separator but gets "." as the decimal separator, which is why
        ' the expected strings show values like "10.00" and why the regex in
        ' FormulaAndSubReportFilterTakeValuesOfAThousandOrMore uses \D where the group separator
        ' falls.
        Dim Ci As New Globalization.CultureInfo("fr-FR")
        Ci.NumberFormat.NumberDecimalSeparator = "."
        Threading.Thread.CurrentThread.CurrentCulture = Ci
        ' The main window's status labels and Polymorphes.
        GlobalFunctions.StInfos = New Windows.Forms.ToolStripStatusLabel
        GlobalFunctions.StOperations = New Windows.Forms.ToolStripStatusLabel
        GlobalFunctions.StProgress = New Windows.Forms.ToolStripProgressBar
        ' Pols is not cleared in Dispose, so the first test to reach this line creates it and
        ' every later test reuses that same instance, including
        ' ClosingAPreviewWithItsButtonRaisesNothing.
        If Pols Is Nothing Then GlobalFunctions.Pols = New Polymorphes
    End Sub

    ''' <summary>
    ''' The field is ReadOnly but is still assigned in the constructor, which VB allows.
    ''' </summary>
    Private ReadOnly Culture As Globalization.CultureInfo

    ''' <summary>
    ''' The culture is restored and Pold cleared before the database goes away, so that nothing
    ''' global is left pointing at a disposed connection.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = Culture
        GlobalFunctions.Pold = Nothing
        Db.Dispose()
    End Sub

    ' The wait window shown while a report loads its data answers its messages.
    <Fact>
    Public Sub WaitWindowAnswersWhileShown()
        GlobalFunctions.ShowPolyWait("Chargement")
        Try
            Dim Answered As Boolean
            ' The wait window is opened by ShowPolyWait, so the test polls OpenForms until a
            ' PolyWait form appears and only then touches it.
            QueryEditorTests.WaitFor(Function() Windows.Forms.Application.OpenForms.OfType(Of PolyWait).Any)
            ' BeginInvoke queues the lambda on the thread that owns the wait window. Answered
            ' therefore becomes True only if that thread is pumping messages while the window is
            ' shown.
            Windows.Forms.Application.OpenForms.OfType(Of PolyWait).First.BeginInvoke(Sub() Answered = True)
            QueryEditorTests.WaitFor(Function() Answered)
            Assert.True(Answered)
        Finally
            ' Clearing the flag in Finally ends the window's loop even when the assertion fails.
            ' The 500 ms sleep gives the loop's 200 ms more than enough time to close the window
            ' before the next test opens forms of its own.
            GlobalFunctions.ShowPolyWaitMsg = False
            ' Its loop ends within 200 ms and closes it.
            Threading.Thread.Sleep(500)
        End Try
    End Sub

    ''' <summary>
    ''' Values flattens the layout rows in Dt into "page:section:value" strings. The section is the
    ''' name of the parent node of the row's element, so a cell inside a &lt;detail&gt; is reported
    ''' as "detail", and a subreport's rows carry the section names of the subreport's own XML.
    ''' </summary>
    Private Function Values(B As PolyReportBuild) As List(Of String)
        Return B.Dt.Rows.Cast(Of DataRow).Select(Function(r) r("PAGE").ToString & ":" & CType(r("ELT"), XmlElement).ParentNode.Name & ":" & r("VALUE").ToString).ToList
    End Function

    <Fact>
    Public Sub PreviewLaysOutGroupsTotalsAndPages()
        ' The "1=1" filter and False as the last argument build a preview, not a design. Tracing
        ' the expected string: A's three details and its footer (45) fill page 1 with B's header
        ' and first detail (7.00). Page 2 then holds B's 3.00 and its footer 10, and each page
        ' gets its own header and a {pagenumber} footer of 1 or 2. Detail amounts keep the two
        ' decimals of DECIMAL(10,2), while the sums show none.
        Dim B As New PolyReportBuild(Nothing, "R1", Nothing, "1=1", False)
        Dim V = Values(B)
        Assert.Equal("1:pageheader:Ventes|1:header:A|1:detail:10.00|1:detail:15.00|1:detail:20.00|1:footer:45|1:header:B|1:detail:7.00|1:pagefooter:1|" &
                     "2:pageheader:Ventes|2:detail:3.00|2:footer:10|2:pagefooter:2", String.Join("|", V))
    End Sub
    ''' <summary>
    ''' Last holds the report built by the most recent PreviewOf call, so that tests can read its Dt
    ''' or call its methods after the preview.
    ''' </summary>
    Private Last As PolyReportBuild

    Private Function PreviewOf(Xml As String) As String
        ' R1 is overwritten in place, so each PreviewOf call replaces the layout left by the
        ' previous call in the same test.
        Db.Pd.ExecuteQuery("UPDATE POLYREPORT SET XML = '" & Xml.Replace("'", "''") & "' WHERE ID = 'R1'", False, 0)
        Last = New PolyReportBuild(Nothing, "R1", Nothing, "1=1", False)
        Return String.Join("|", Values(Last))
    End Function

    <Fact>
    Public Sub BeforeAfterLineFeedWrittenByTheDesignerBreaksBothSides()
        ' With linefeed="beforeafter" on the footer, each group footer gets a page to itself. That
        ' gives 4 pages in all: A's rows, then the 45 footer, then B's rows, then the 10 footer.
        ' Each page repeats the page header and footer. The detail height is cut to 6 so that no
        ' break comes from running out of space.
        Assert.Equal("1:pageheader:Ventes|1:header:A|1:detail:10.00|1:detail:15.00|1:detail:20.00|1:pagefooter:1|2:pageheader:Ventes|2:footer:45|2:pagefooter:2|" &
                     "3:pageheader:Ventes|3:header:B|3:detail:7.00|3:detail:3.00|3:pagefooter:3|4:pageheader:Ventes|4:footer:10|4:pagefooter:4",
                     PreviewOf(ReportXml.Replace("<footer height=""8"">", "<footer height=""8"" linefeed=""beforeafter"">").Replace("height=""60""", "height=""6""")))
    End Sub

    <Fact>
    Public Sub RepeatedValueOfADeleteIfDoubleCellIsLeftOut()
        ' A deleteifdouble cell showing {CLIENT} is added to the detail. For A's rows A, A, A only
        ' the first produces a "detail:A" row, and B's rows likewise produce one "detail:B". The
        ' repeated values are missing from Dt altogether rather than present as empty strings.
        Assert.Equal("1:pageheader:Ventes|1:header:A|1:detail:A|1:detail:10.00|1:detail:15.00|1:detail:20.00|1:footer:45|1:header:B|1:detail:B|1:detail:7.00|1:detail:3.00|1:footer:10|1:pagefooter:1",
                     PreviewOf(ReportXml.Replace("<detail height=""60"">", "<detail height=""6""><cell left=""0"" top=""0"" width=""10"" height=""5"" deleteifdouble=""true"">{CLIENT}</cell>")))
    End Sub

    <Fact>
    Public Sub PageCountRestartsWithEachGroupThatAsksIt()
        ' reinitpagenumber together with linefeed="after" puts each group on its own page and
        ' restarts the counter there. {pagenumber}/{totalpagecount} therefore reads "1/1" on both
        ' pages: the total counts the pages of that group, not the 2 pages of the report.
        Assert.Equal("1:pageheader:Ventes|1:header:A|1:detail:10.00|1:detail:15.00|1:detail:20.00|1:footer:45|1:pagefooter:1/1|" &
                     "2:pageheader:Ventes|2:header:B|2:detail:7.00|2:detail:3.00|2:footer:10|2:pagefooter:1/1", PreviewOf(ReportXml.Replace("<group fieldname=""CLIENT"">", "<group fieldname=""CLIENT"" reinitpagenumber=""true"" linefeed=""after"">").Replace(">{pagenumber}<", ">{pagenumber}/{totalpagecount}<")))
    End Sub

    <Fact>
    Public Sub SubReportListsTheRowsLinkedToItsParent()
        ' R2 has no link of its own in its SQL. The linkparent and linkchild attributes on the
        ' subreport element are what tie CL to the main row's CLIENT.
        Db.Pd.ExecuteQuery("INSERT INTO POLYREPORT (ID, XML) VALUES ('R2', '<polyreport><params isnewdim=""true""><sql>SELECT CLIENT AS CL, MONTANT AS M FROM VENTE</sql></params><details><detail height=""5""><cell left=""0"" top=""0"" width=""20"" height=""5"">{M}</cell></detail></details></polyreport>')", False, 0)
        ' The subreport element is the first child of the group header, so its own row (with an
        ' empty value, hence "header:") and R2's linked detail rows come before the {CLIENT} cell.
        ' Only A's three amounts appear under A, and only B's two under B.
        Assert.Equal("1:pageheader:Ventes|1:header:|1:detail:10.00|1:detail:15.00|1:detail:20.00|1:header:A|1:detail:10.00|1:detail:15.00|1:detail:20.00|1:footer:45|" &
                     "1:header:|1:detail:7.00|1:detail:3.00|1:header:B|1:detail:7.00|1:detail:3.00|1:footer:10|1:pagefooter:1", PreviewOf(ReportXml.Replace("<header height=""8"">", "<header height=""8""><subreport left=""60"" top=""0"" width=""40"" height=""5"" reportname=""R2"" linkparent=""CLIENT"" linkchild=""CL"" />").Replace("height=""60""", "height=""6""")))
    End Sub

    <Fact>
    Public Sub FormulaAndSubReportFilterTakeValuesOfAThousandOrMore()
        ' The extra row C = 1250.75 is the value of a thousand or more that the test is named
        ' after.
        Db.Pd.ExecuteQuery("INSERT INTO VENTE VALUES ('C', 1250.75)", False, 0)
        Db.Pd.ExecuteQuery("INSERT INTO POLYREPORT (ID, XML) VALUES ('R2', '<polyreport><params isnewdim=""true""><sql>SELECT CLIENT AS CL, MONTANT AS M FROM VENTE</sql></params><details><detail height=""5""><cell left=""0"" top=""0"" width=""20"" height=""5"">{CL}</cell></detail></details></polyreport>')", False, 0)
        ' The QTE column is 2, so the formula gives 2 × 1250.75 = 2501.50, and the format #,##0.00
        ' under fr-FR writes it as "2", then a group separator, then "501.50". The next rows are
        ' the subreport's own empty row and R2's detail "C". That detail is present only if the
        ' filter M = {MONTANT} matched 1250.75.
        Assert.Matches("detail:2\D501\.50\|1:detail:\|1:detail:C\|", PreviewOf(ReportXml.Replace("CLIENT, MONTANT", "CLIENT, MONTANT, 2 AS QTE").Replace("height=""60""", "height=""6""").Replace("</cell></detail>", "</cell><cell left=""40"" top=""0"" width=""30"" height=""5"" format=""#,##0.00"">={QTE}*{MONTANT}</cell><subreport left=""70"" top=""0"" width=""30"" height=""5"" reportname=""R2"" filter=""M = {MONTANT}"" /></detail>")))
        ' A formula worth zero in a cell marked zeronovisible is left out of the page.
        Assert.Equal(PreviewOf(ReportXml), PreviewOf(ReportXml.Replace("{MONTANT}</cell></detail>", "{MONTANT}</cell><cell left=""40"" top=""0"" width=""30"" height=""5"" zeronovisible=""true"">={MONTANT}-{MONTANT}</cell></detail>")))
        ' A filter value with a quote is taken as text by an SQL expression.
        Dim Pr As New PolyReport("R1", Nothing, Nothing, 10) With {.FilterParams = New List(Of String) From {"{NOM}ÐO'Brien"}}
        ' Last is the report from the zeronovisible PreviewOf just above. The expected value is
        ' the bare text rather than the SELECT, so the {__par__1} placeholder is filled from the
        ' first FilterParams entry and the query's result is returned with its single quote
        ' intact.
        Assert.Equal("O'Brien", Last.ReplaceAccodanceReport21(Nothing, "SELECT '{__par__1}'", Pr, Nothing, True, False))
    End Sub

    <Fact>
    Public Sub RtfCellTextIsDrawnOnThePage()
        ' The return value is ignored. The call is made only to write the RTF header into R1,
        ' which DesignBuild(False) then loads and paints.
        PreviewOf(ReportXml.Replace(">Ventes<", ">{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\fs40 WWWWWWWW\par}<"))
        Dim B As New DesignBuild(False)
        Dim Img As Drawing.Bitmap = B.Draw()
        ' X, Y, W and H of the layout row give the header cell's rectangle in the painted bitmap's
        ' pixels.
        Dim Cell As DataRow = B.Dt.Rows.Cast(Of DataRow).First(Function(r) CType(r("ELT"), XmlElement).ParentNode.Name = "pageheader")
        Dim Dark As Integer = 0
        For X = CInt(Cell("X")) To CInt(Cell("X") + Cell("W")) - 1
            For Y = CInt(Cell("Y")) To CInt(Cell("Y") + Cell("H")) - 1
                ' The bounds checks keep GetPixel inside the bitmap when the cell reaches past the
                ' painted area. AndAlso stops GetPixel from being called when either check fails.
                If X < Img.Width And Y < Img.Height AndAlso Img.GetPixel(X, Y).GetBrightness < 0.5 Then Dark += 1
            Next
        Next
        ' More than 300 dark pixels inside the cell are counted as the large RTF text having been
        ' drawn. The count is passed as the failure message so that a failing run shows it.
        Assert.True(Dark > 300, Dark.ToString)
    End Sub

    <Fact>
    Public Sub GroupOrderComesBeforeTheQueryOrder()
        ' The query sorts by MONTANT descending, yet the group's sort="desc" still puts B before
        ' A. Inside each group the query's order is kept, which gives 20, 15, 10 for A.
        Dim Expected As String = "1:pageheader:Ventes|1:header:B|1:detail:7.00|1:detail:3.00|1:footer:10|1:header:A|1:detail:20.00|1:detail:15.00|1:detail:10.00|1:footer:45|1:pagefooter:1"
        Assert.Equal(Expected, PreviewOf(ReportXml.Replace("FROM VENTE", "FROM VENTE ORDER BY MONTANT DESC").Replace("height=""60""", "height=""6""").Replace("<group fieldname=""CLIENT"">", "<group fieldname=""CLIENT"" sort=""desc"">")))
        ' A column of the query's ORDER BY named with its table is ordered on by its name.
        Assert.Equal(Expected, PreviewOf(ReportXml.Replace("FROM VENTE", "FROM VENTE V ORDER BY V.MONTANT DESC").Replace("height=""60""", "height=""6""").Replace("<group fieldname=""CLIENT"">", "<group fieldname=""CLIENT"" sort=""desc"">")))
    End Sub

    <Fact>
    Public Sub ReportChartIsDrawnFromTheReportRows()
        ' The chart element's text is built from the chart property table and the series table,
        ' each turned into a string by GetStringWithDatatable and joined by the separators shown.
        ' The chart draws Bar bars of MONTANT for each CLIENT.
        Dim Cell As DataTable = PolyReportTableDefinition.GetPolyReportPropertyCell
        Cell.Rows.Add(Cell.NewRow)
        Cell.Rows(0)("TYPE_GRAPHIQUE") = "Bar"
        Dim Series As DataTable = SQPZFunctions.Appli.TablesDefinition.GetGraphSeries
        Series.Rows.Add(Series.NewRow)
        Series.Rows(0)("COLONNE") = "CLIENT"
        Series.Rows(0)("VALEUR") = "MONTANT"
        Dim Chart As String = "<chart left=""0"" top=""0"" width=""80"" height=""50"">" & GetStringWithDatatable(Cell, "¦", "¶") & "¥" & GetStringWithDatatable(Series, "¦", "¶") & "</chart>"
        ' The page header is raised to 60 so that the 50-high chart fits in it.
        PreviewOf(ReportXml.Replace("<pageheader height=""10"">", "<pageheader height=""60"">" & Chart))
        ' The chart's layout row holds a Bitmap in VALUE, not text.
        Dim Img As Drawing.Bitmap = Last.Dt.Rows.Cast(Of DataRow).First(Function(r) CType(r("ELT"), XmlElement).Name = "chart")("VALUE")
        ' The sample takes every 7th pixel in row-major order, and Width*Height\7 samples keep i*7
        ' inside the image. More than two distinct colors means something besides the background
        ' and a single fill was drawn.
        Assert.True(Enumerable.Range(0, Img.Width * Img.Height \ 7).Select(Function(i) Img.GetPixel(i * 7 Mod Img.Width, i * 7 \ Img.Width).ToArgb).Distinct.Count > 2)
    End Sub

    <Fact>
    Public Sub DrawingQueryTakesTheFieldsOfItsRow()
        ' DESSIN holds one row for each VENTE amount, including 1250.75 once C is added below, so
        ' a drawing query filtered on W = {MONTANT} finds exactly one row per detail.
        Db.Pd.ExecuteQuery("CREATE TABLE DESSIN (X INT, Y INT, W DECIMAL(10,2), H INT, X1 INT, Y1 INT)", False, 0)
        Db.Pd.ExecuteQuery("INSERT INTO DESSIN VALUES (0, 0, 3, 1, 0, 0), (0, 0, 7, 1, 0, 0), (0, 0, 10, 1, 0, 0), (0, 0, 15, 1, 0, 0), (0, 0, 20, 1, 0, 0), (0, 0, 1250.75, 1, 0, 0)", False, 0)
        Db.Pd.ExecuteQuery("INSERT INTO VENTE VALUES ('C', 1250.75)", False, 0)
        ' The field is tried both raw and with the format ;0.00. Both forms must put the amount
        ' into the SQL in a way that still matches 1250.75.
        For Each Field In {"{MONTANT}", "{MONTANT;0.00}"}
            PreviewOf(ReportXml.Replace("<details><detail height=""60"">", "<details><detail height=""60""><drawing left=""50"" top=""0"" width=""10"" height=""5"" fixedsize=""true"">SELECT X, Y, W, H, X1, Y1 FROM DESSIN WHERE W = " & Field & "</drawing>"))
            ' Each drawing row's VALUE is the DataTable returned by its query, and its first row's
            ' W is the amount that the filter matched.
            Dim W = Last.Dt.Rows.Cast(Of DataRow).Where(Function(r) CType(r("ELT"), XmlElement).Name = "drawing").Select(Function(r) CDec(CType(r("VALUE"), DataTable).Rows(0)("W"))).ToList
            ' Each W is scaled so that the first becomes 10. Here W(0) is already 10 (A's first
            ' row), so the list must be the detail amounts in report order: 10, 15, 20, 7, 3,
            ' 1250.75.
            Assert.Equal({10D, 15D, 20D, 7D, 3D, 1250.75D}, W.Select(Function(x) Math.Round(x * 10 / W(0), 2)))
        Next
    End Sub

    <Fact>
    Public Sub SectionMenuInsertsASectionAfterTheChosenOne()
        ' The default Create=True loads R1 in design mode with an empty filter.
        Dim B As New DesignBuild
        ' The Tag of the section context menu carries the section that the inserted section goes
        ' after, much as a right-click on that section would set it.
        B.CmnuSG.Tag = B.Doc.SelectSingleNode("//detail")
        B.TS_InsSectionAfter.PerformClick()
        ' Painting rebuilds Dt, so the second assertion checks the layout as well as the XML.
        B.Draw()
        Assert.Equal(2, B.Doc.SelectNodes("//details/detail").Count)
        ' Dt.Select("ELT IS NOT NULL") skips layout rows with no element before ELT is cast.
        Assert.Equal(2, B.Dt.Select("ELT IS NOT NULL").Count(Function(r) CType(r("ELT"), XmlElement).Name = "detail"))
    End Sub

    ''' <summary>
    ''' DesignBuild exposes the protected OnPaint and mouse handlers of PolyReportBuild so that
    ''' tests can paint and drag without showing the control on screen. Create=True gives design
    ''' mode with an empty filter, and False gives a preview filtered with "1=1".
    ''' </summary>
    Private Class DesignBuild
        Inherits PolyReportBuild
        Public Sub New(Optional Create As Boolean = True)
            MyBase.New(Nothing, "R1", Nothing, If(Create, "", "1=1"), Create)
        End Sub
        ' Paints the design once, as the screen would: the layout rows of Dt are built while painting.
        Public Function Draw() As Drawing.Bitmap
            ' The bitmap has the control's size, and the Using block disposes only the Graphics.
            ' The bitmap itself is returned to the caller.
            Draw = New Drawing.Bitmap(Width, Height)
            Using G As Drawing.Graphics = Drawing.Graphics.FromImage(Draw)
                OnPaint(New Windows.Forms.PaintEventArgs(G, ClientRectangle))
            End Using
        End Function
        Public Sub Drag(X As Integer, Y As Integer, W As Integer, H As Integer)
            ' The press, a single move with the left button still held, and the release together
            ' form one drag from (X, Y) to (X+W, Y+H). The click count is 1 on the press and
            ' release and 0 on the move.
            OnMouseDown(New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, X, Y, 0))
            OnMouseMove(New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 0, X + W, Y + H, 0))
            OnMouseUp(New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, X + W, Y + H, 0))
        End Sub
    End Class

    <Fact>
    Public Sub DraggingWithTheRectangleToolInsertsARectangleInTheSection()
        Dim B As New DesignBuild
        ' Painting first fills Dt with the section rectangles that the drag coordinates are taken
        ' from.
        B.Draw()
        Dim Sec As DataRow = B.Dt.Rows.Cast(Of DataRow).First(Function(r) CType(r("ELT"), XmlElement).Name = "detail")
        B.TS_InsRect.PerformClick()
        ' The drag starts 100 px right of and 40 px below the detail section's top-left corner and
        ' spans 80 by 40 px, which keeps it inside the 60-high detail section.
        B.Drag(CInt(Sec("X")) + 100, CInt(Sec("Y")) + 40, 80, 40)
        ' The rectangle is read before the second Draw, which checks that a design holding the new
        ' element still paints.
        Dim Rect As XmlElement = B.Doc.SelectSingleNode("//detail/rectangle")
        B.Draw()
        Assert.NotNull(Rect)
        ' The attributes are compared against small thresholds, 15 and 5, rather than the 80 and
        ' 40 px that were dragged.
        Assert.True(CDec(Rect.GetAttribute("width")) > 15 And CDec(Rect.GetAttribute("height")) > 5, Rect.OuterXml)
        ' A rectangle drawn with the tool gets this border-top value without the test setting one.
        Assert.Equal("solid;1;black", Rect.GetAttribute("border-top"))
    End Sub

    <Fact>
    Public Sub SavedDesignIsReloadedAndThePreviousKeptForRestore()
        ' True as the last argument opens R1 for design. The detail height starts at 60, from
        ' ReportXml.
        Dim B As New PolyReportBuild(Nothing, "R1", Nothing, "", True)
        CType(B.Doc.SelectSingleNode("//detail"), XmlElement).SetAttribute("height", "12")
        B.Save()
        ' After Save, XML_SAVE holds the design as it was before the change, still with height 60.
        Assert.Contains("height=""60""", CStr(Db.Pd.GetDataScalar("SELECT XML_SAVE FROM POLYREPORT WHERE ID = 'R1'", False, False, 30000)))
        ' A new build loads the saved XML, so the height of 12 must survive the round trip.
        Dim B2 As New PolyReportBuild(Nothing, "R1", Nothing, "", True)
        Assert.Equal("12", CType(B2.Doc.SelectSingleNode("//detail"), XmlElement).GetAttribute("height"))
    End Sub

    <Fact>
    Public Sub GraphDrawsItsSeriesIntoTheImage()
        Dim DtGraph As DataTable = SQPZFunctions.Appli.TablesDefinition.GetGraph
        DtGraph.Rows.Add(DtGraph.NewRow)
        DtGraph.Rows(0)("TYPE_GRAPHIQUE") = "Bar"
        Dim DtSeries As DataTable = SQPZFunctions.Appli.TablesDefinition.GetGraphSeries
        Dim S As DataRow = DtSeries.NewRow
        S("COLONNE") = "CLIENT"
        S("VALEUR") = "MONTANT"
        DtSeries.Rows.Add(S)
        Dim G As New PolyGraph With {.Size = New Drawing.Size(300, 200)}
        ' The chart data comes from a direct query, so no report is involved. PolyGraph gets the
        ' definition row, its series and the rows.
        G.LoadData(DtGraph, DtSeries, False, Db.Pd.GetDataQuery("SELECT CLIENT, MONTANT FROM VENTE", "", False, False, False, Nothing, 30000, False, False))
        Using Ms As New IO.MemoryStream
            G.Ch.SaveImage(Ms, Windows.Forms.DataVisualization.Charting.ChartImageFormat.Png)
            Using Bmp As New Drawing.Bitmap(Ms)
                Dim Colors As New HashSet(Of Integer)
                ' Sampling every third pixel in both directions is enough to tell a drawn chart
                ' from a blank one.
                For X = 0 To Bmp.Width - 1 Step 3
                    For Y = 0 To Bmp.Height - 1 Step 3
                        Colors.Add(Bmp.GetPixel(X, Y).ToArgb)
                    Next
                Next
                Assert.True(Colors.Count > 2)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PdfExportWritesAPdfFileWithTheCellTexts()
        Dim B As New PolyReportBuild(Nothing, "R1", Nothing, "1=1", False)
        Dim F As String = IO.Path.Combine(Db.Folder, "R1.pdf")
        ' Print writes the PDF at F. Only "%PDF" at the start of the file and the extracted text
        ' are checked. "3.00" sits on page 2, so the file must hold both pages.
        B.Print(F, False, True)
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(F), 0, 4))
        Dim Txt As String = PdfText(F)
        For Each S As String In {"Ventes", "15.00", "45", "3.00"}
            Assert.Contains(S, Txt)
        Next
        ' With no name, or a bare name, the file goes into the program's folder or its Temp folder.
        Dim Doc As New XmlDocument
        Doc.LoadXml("<actions title=""R1"" />")
        Using D As New PolyReportDesign(Doc.DocumentElement)
            For Each Name As String In {"", "R1"}
                ' Backslashes are turned into "/" so that the prefix check works whichever
                ' separator GetFilename produces. Both the build B and the design D must resolve
                ' "" and "R1" under StartupPath.
                Assert.StartsWith(Windows.Forms.Application.StartupPath & "/", B.GetFilename(Name).Replace("\", "/"))
                Assert.StartsWith(Windows.Forms.Application.StartupPath & "/", D.GetFilename(Name).Replace("\", "/"))
            Next
        End Using
    End Sub

    ' The folder where CUPS-PDF writes what the PDF queue prints.
    Private Shared ReadOnly CupsPdf As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    ' The default engine's preview of R1 (Preview, with its action parameters Params) in its tab, its menu entry Action clicked.
    Private Shared Sub ClickDefaultPreviewMenu(Preview As String, Params As DataRow, Action As String)
        Dim Doc As New XmlDocument
        Doc.LoadXml("<actions title=""R1"" action=""__polyreport__R1"" />")
        ' IsNewReport=True selects the default engine's preview. The Using block disposes the
        ' design once the menu action returns.
        Using D As New PolyReportDesign(Doc.DocumentElement) With {.IsNewReport = True}
            ' Preview is the path that RunNewEngine("apercu") returned.
            D.LoadData("R1", "", Preview, Nothing, Params, "")
            D.PolyMenu(Action)
        End Using
    End Sub

    ' pdftotext (poppler-utils) reads back the text the printer was given.
    Private Shared Function PdfText(F As String) As String
        ' The output name "-" sends the text to standard output. That redirection needs
        ' UseShellExecute=False, and the path is quoted in case it contains spaces.
        Dim P As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & F & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' ReadToEnd returns only once pdftotext closes its output.
        Return P.StandardOutput.ReadToEnd
    End Function

    Private Function RunNewEngine(Type As String, Optional PdfName As String = "", Optional ByRef Params As DataRow = Nothing, Optional Email As String = "") As String
        ' A single parameter row drives the run: the report ID, the TYPE of output, and the
        ' optional PDF name and mail address.
        Dim P As DataTable = SQPZFunctions.Appli.TablesDefinition.GetPolyReportParams
        P.Rows.Add(P.NewRow)
        P.Rows(0)("ID") = "R1"
        P.Rows(0)("TYPE") = Type
        P.Rows(0)("PDFNAME") = PdfName
        P.Rows(0)("EMAIL") = Email
        ' The ByRef Params hands the same row back, so a caller can change it and pass it on, as
        ' DefaultEnginePreviewMailsTheReportAsPdf does.
        Params = P.Rows(0)
        ' The returned string depends on TYPE. It starts with "OK" for a mail, is the HTML file
        ' for "apercu", and is the written path for "export pdf".
        Return New SQPZFunctions.Appli.Actions(Db.Pd).PolyReport(New SmtpImapConnect(Db.Pd, True), P.Rows(0), Nothing)
    End Function

    ' An SMTP server on this machine, set as the program's, mails forced through it.
    Private Function SmtpServer() As SmtpListener
        Dim Listener As New SmtpListener
        ' The listener is created first so that its port can go into the SMTP row. The user is
        ' left empty.
        Db.Pd.ExecuteQuery("INSERT SMTP (UTILISATEUR, SERVEUR, PORT, EXPEDITEUR) VALUES ('', '127.0.0.1', " & Listener.Port & ", 'moi@exemple.fr')")
        Db.Pd.ExecuteQuery("INSERT SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) VALUES ('Messagerie smtp Obligatoire', 'true')")
        Return Listener
    End Function

    <Fact>
    Public Sub DefaultEngineMailReportSendsItsPdf()
        Dim Listener As SmtpListener = SmtpServer()
        Assert.StartsWith("OK", RunNewEngine("envoi par mail", Email:="client@exemple.fr"))
        Dim Mail As String = Listener.Mail()
        ' Exactly one "filename=" means a single attachment.
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(Mail, "filename=").Count)
        Dim Pdf As String = IO.Path.Combine(Db.Folder, "mail.pdf")
        ' The regex captures the base64 body that follows the R1.pdf part's blank line. Singleline
        ' lets .*? run across lines, and the line feeds are removed before decoding.
        IO.File.WriteAllBytes(Pdf, Convert.FromBase64String(Text.RegularExpressions.Regex.Match(Mail, "filename=R1\.pdf.*?\n\n([\w+/=\n]+)", Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value.Replace(vbLf, "")))
        Assert.Contains("Ventes", PdfText(Pdf))
    End Sub

    <Fact>
    Public Sub DefaultEngineDocumentHoldsGroupHeadersDetailsAndSums()
        Db.Pd.ExecuteQuery("INSERT INTO VENTE VALUES ('C', 1250.75)", False, 0)
        ' With QTE set to 10, C's formula gives 10 × 1250.75 = 12507.5.
        Db.Pd.ExecuteQuery("UPDATE POLYREPORT SET XML = '" & ReportXml.Replace("CLIENT, MONTANT", "CLIENT, MONTANT, 10 AS QTE").Replace("</cell></detail>", "</cell><cell left=""50"" top=""0"" width=""30"" height=""5"">={QTE}*{MONTANT}</cell></detail>") & "' WHERE ID = 'R1'", False, 0)
        Dim Html As String = IO.File.ReadAllText(RunNewEngine("apercu"))
        ' C's amount is written with a group separator between "1" and "250.75". The formula cell
        ' that follows it shows 12507.5, with no format.
        Assert.Matches(">1[^<]+250.75</div><div[^>]*>12507.5</div>", Html)
        Assert.Matches(">A</div>.*>10.00</div>.*>15.00</div>.*>20.00</div>.*>45</div>.*>B</div>.*>7.00</div>", Html)
        ' The footer of 10 is B's sum, 7 + 3.
        Assert.Contains(">10</div>", Html)
        Assert.Contains(">Ventes</div>", Html)
    End Sub

    <Fact>
    Public Sub DefaultEngineLaysTheSubReportRowsOfEachParentRowUnderIt()
        ' The doubled quote stores O'B, so the subreport link must also work with a client
        ' containing a quote.
        Db.Pd.ExecuteQuery("INSERT INTO VENTE VALUES ('O''B', 5)", False, 0)
        Db.Pd.ExecuteQuery("INSERT INTO POLYREPORT (ID, XML) VALUES ('R2', '<polyreport><params isnewdim=""true""><sql>SELECT CLIENT AS CL, MONTANT AS M FROM VENTE</sql></params><details><detail height=""5""><cell left=""0"" top=""0"" width=""20"" height=""5"">{CL}/{M}</cell></detail></details></polyreport>')", False, 0)
        Db.Pd.ExecuteQuery("UPDATE POLYREPORT SET XML = '" & ReportXml.Replace("<header height=""8"">", "<header height=""8""><subreport left=""60"" top=""0"" width=""40"" height=""5"" reportname=""R2"" linkparent=""CLIENT"" linkchild=""CL"" />").Replace("height=""60""", "height=""6""").Replace("'", "''") & "' WHERE ID = 'R1'", False, 0)
        ' HtmlDecode turns entities back into text such as O'B. Each cell maps to its top in mm.
        ' ToDictionary needs each text to be unique: main amounts like "10.00" differ from
        ' subreport rows like "A/10.00".
        Dim Cells = Text.RegularExpressions.Regex.Matches(Net.WebUtility.HtmlDecode(IO.File.ReadAllText(RunNewEngine("apercu"))), "top:([\d.]+)mm;[^>]*>([^<]+)</div>").Cast(Of Text.RegularExpressions.Match).ToDictionary(Function(m) m.Groups(2).Value, Function(m) CSng(m.Groups(1).Value))
        Assert.Equal("A/10.00|A/15.00|A/20.00|B/7.00|B/3.00|O'B/5.00", String.Join("|", Cells.Keys.Where(Function(k) k.Contains("/"))))
        ' A's first main detail must start at least 5 below A's last subreport row, so the
        ' subreport rows come first. B's header must fall below A's three 6-high details (3 × 6 =
        ' 18).
        Assert.True(Cells("10.00") >= Cells("A/20.00") + 5 And Cells("B") >= Cells("10.00") + 18, String.Join(" ", Cells))
    End Sub

    <Fact>
    Public Sub DefaultEngineImageElementShowsTheFieldPictureInPreviewAndPdf()
        Db.Pd.ExecuteQuery("CREATE TABLE PHOTO (CLIENT VARCHAR(20), IMG VARBINARY(MAX))", False, 0)
        For Each C In {"A", "B"}
            ' Each client gets a red 20×8 PNG, passed as a query parameter.
            Using Bmp As New Drawing.Bitmap(20, 8), Ms As New IO.MemoryStream
                Drawing.Graphics.FromImage(Bmp).Clear(Drawing.Color.Red)
                Bmp.Save(Ms, Drawing.Imaging.ImageFormat.Png)
                Db.Pd.ExecuteQuery("INSERT INTO PHOTO VALUES (@p0, @p1)", False, 0, {C, Ms.ToArray})
            End Using
        Next
        ' After the join, CLIENT is qualified as VENTE.CLIENT in the select list. The image goes
        ' into the group header, at left 100 with width 20 and height 8.
        Db.Pd.ExecuteQuery("UPDATE POLYREPORT SET XML = '" & ReportXml.Replace("FROM VENTE", "FROM VENTE JOIN PHOTO ON PHOTO.CLIENT = VENTE.CLIENT").Replace("CLIENT, MONTANT", "VENTE.CLIENT, MONTANT, IMG").Replace("</cell></header>", "</cell><image left=""100"" top=""0"" width=""20"" height=""8"">{IMG}</image></header>") & "' WHERE ID = 'R1'", False, 0)
        ' The preview embeds the picture as a base64 PNG in a data URI.
        Dim Img = Text.RegularExpressions.Regex.Match(IO.File.ReadAllText(RunNewEngine("apercu")), "<img [^>]*src=""data:image/png;base64,([^""]+)""")
        Using Bmp As New Drawing.Bitmap(New IO.MemoryStream(Convert.FromBase64String(Img.Groups(1).Value)))
            Assert.Equal(Drawing.Color.Red.ToArgb, Bmp.GetPixel(Bmp.Width \ 2, Bmp.Height \ 2).ToArgb)
        End Using
        Dim F As String = IO.Path.Combine(Db.Folder, "image.pdf")
        RunNewEngine("export pdf", F)
        ' -singlefile writes page 1 to F & ".png" at 72 dpi, that is, 72 pixels per 25.4 mm.
        Process.Start(New ProcessStartInfo("pdftoppm", "-r 72 -png -singlefile """ & F & """ """ & F & """") With {.UseShellExecute = False}).WaitForExit()
        Using Page As New Drawing.Bitmap(F & ".png")
            ' The point checked is the image's centre on the page. Across, it is margin 10 + left
            ' 100 + half of 20 = 120. Down, it is margin 10 + page header 10 + half of 8 = 24. At
            ' 72 dpi that is about pixel (340, 68).
            Assert.Equal(Drawing.Color.Red.ToArgb, Page.GetPixel(CInt(120 * 72 / 25.4), CInt(24 * 72 / 25.4)).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub DefaultEngineExportsThePdfWhereAsked()
        ' The file goes into an "out" subfolder of the test folder.
        Dim F As String = IO.Path.Combine(Db.Folder, "out", "ventes.pdf")
        Assert.Equal(F, RunNewEngine("export pdf", F))
        Using Pdf = PdfSharp.Pdf.IO.PdfReader.Open(F, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            ' With the 60-high details the default engine also needs 2 pages, as the classic
            ' preview does.
            Assert.Equal(2, Pdf.PageCount)
        End Using
    End Sub

    <Fact>
    Public Sub DefaultEngineLeavesOutASubReportWhoseReportIsMissing()
        ' The subreport names a report that R1's table does not hold.
        Db.Pd.ExecuteQuery("UPDATE POLYREPORT SET XML = '" & ReportXml.Replace("<header height=""8"">", "<header height=""8""><subreport left=""60"" top=""0"" width=""40"" height=""5"" reportname=""U_ABSENT"" />") & "' WHERE ID = 'R1'", False, 0)
        Assert.Matches(">A</div>.*>10.00</div>.*>B</div>.*>3.00</div>", IO.File.ReadAllText(RunNewEngine("apercu")))
    End Sub

    <Fact>
    Public Sub DefaultEnginePageFooterAndHeaderAroundSubReportRowsHoldTheMainRow()
        ' The 100-high R2 details make the subreport rows run past the end of a page.
        Db.Pd.ExecuteQuery("INSERT INTO POLYREPORT (ID, XML) VALUES ('R2', '<polyreport><params isnewdim=""true""><sql>SELECT CLIENT AS CL, MONTANT AS M FROM VENTE</sql></params><details><detail height=""100""><cell left=""0"" top=""0"" width=""20"" height=""5"">{CL}/{M}</cell></detail></details></polyreport>')", False, 0)
        Db.Pd.ExecuteQuery("UPDATE POLYREPORT SET XML = '" & ReportXml.Replace("<header height=""8"">", "<header height=""8""><subreport left=""60"" top=""0"" width=""40"" height=""5"" reportname=""R2"" linkparent=""CLIENT"" linkchild=""CL"" />").Replace(">Ventes<", ">Entete {CLIENT}<").Replace(">{pagenumber}<", ">pied {CLIENT}<") & "' WHERE ID = 'R1'", False, 0)
        ' The footer and header on either side of that page break show {CLIENT} of the main row,
        ' A, between A/15.00 and A/20.00.
        Assert.Matches(">A/15.00</div>.*>pied A</div>.*>Entete A</div>.*>A/20.00</div>", IO.File.ReadAllText(RunNewEngine("apercu")))
    End Sub

    <Fact>
    Public Sub DefaultEnginePreviewPrintsItsPageOnThePrinter()
        ' The PDFs already in the folder are listed before printing, so that MoveCupsPdf can tell
        ' them apart from the file this print produces. The If guards the case where the folder
        ' does not exist yet.
        Dim Before() As String = If(IO.Directory.Exists(CupsPdf), IO.Directory.GetFiles(CupsPdf, "*.pdf"), {})
        ClickDefaultPreviewMenu(RunNewEngine("apercu"), Nothing, "__polyreport__print")
        Dim Printed As String = IO.Path.Combine(Db.Folder, "preview.pdf")
        PolyReportBuild.MoveCupsPdf(CupsPdf, Before, Printed)
        Assert.Contains("Ventes", PdfText(Printed))
    End Sub

    ' The classic preview of R1 (2 pages, exported to export.pdf).
    Private Function ClassicPreview() As PolyReportDesign
        Dim Doc As New XmlDocument
        ' The actions XML carries the report ID in its params, as a saved action would.
        Doc.LoadXml("<actions title=""R1"" action=""__polyreport__R1""><params><DocumentElement><actionparams><ID>R1</ID></actionparams></DocumentElement></params></actions>")
        Dim P As DataTable = SQPZFunctions.Appli.TablesDefinition.GetPolyReportParams
        P.Rows.Add(P.NewRow)
        ' PDFNAME sets where the export writes, which
        ' ExportAfterPagesPrintedThroughTheDialogHoldsEveryPage reads back.
        P.Rows(0)("PDFNAME") = IO.Path.Combine(Db.Folder, "export.pdf")
        ' The caller disposes the returned design.
        ClassicPreview = New PolyReportDesign(Doc.DocumentElement)
        ClassicPreview.LoadData("R1", "1=1", False, False, P.Rows(0))
    End Function

    ' The menu entry Action of the preview D, each box it opens answered by Answer.
    Private Shared Sub ClickAnswering(D As PolyReportDesign, Action As String, Answer As Action(Of Windows.Forms.Form))
        ' A WinForms timer ticks on the UI thread, and it still ticks while PolyMenu runs a modal
        ' box, because the modal loop keeps pumping messages.
        Using T As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler T.Tick, Sub()
                                   ' The timer is stopped while Answer runs, so that a tick cannot
                                   ' answer the same box again, and it is restarted afterwards for
                                   ' the next box.
                                   T.Stop()
                                   ' LastOrDefault picks the most recently opened modal form.
                                   Dim F = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).LastOrDefault(Function(x) x.Modal)
                                   If F IsNot Nothing Then Answer(F)
                                   T.Start()
                               End Sub
            T.Start()
            D.PolyMenu(Action)
        End Using
    End Sub

    ' The classic preview of R1 after "Imprimer la sélection", each box it opens answered by Answer.
    Private Function PreviewPrintedThroughTheDialog(Answer As Action(Of Windows.Forms.Form)) As PolyReportDesign
        PreviewPrintedThroughTheDialog = ClassicPreview()
        ClickAnswering(PreviewPrintedThroughTheDialog, "__polyreport__printselection", Answer)
    End Function

    <Fact>
    Public Sub PagesPrintedFromTheMenuAfterThePrintDialogReachThePrinter()
        Dim Before() As String = If(IO.Directory.Exists(CupsPdf), IO.Directory.GetFiles(CupsPdf, "*.pdf"), {})
        ' The OK click is queued with BeginInvoke so that it runs after the tick handler has
        ' returned.
        Using D As PolyReportDesign = PreviewPrintedThroughTheDialog(Sub(F) F.BeginInvoke(Sub() F.AcceptButton.PerformClick()))
            PolyReportBuild.MoveCupsPdf(CupsPdf, Before, IO.Path.Combine(Db.Folder, "selection.pdf"))
            ' The folder is listed again so that the page-range print is told apart from the
            ' selection print just moved.
            Before = IO.Directory.GetFiles(CupsPdf, "*.pdf")
            ' "Imprimer des pages" prints on a thread-pool thread.
            D.PolyMenu("__polyreport__printrange")
            Dim Printed As String = IO.Path.Combine(Db.Folder, "pages.pdf")
            PolyReportBuild.MoveCupsPdf(CupsPdf, Before, Printed)
            ' The regex requires both pages, each with its header, in order.
            Assert.Matches("(?s)Ventes.*45.*Ventes.*3\.00", PdfText(Printed))
        End Using
    End Sub

    <Fact>
    Public Sub PrintDialogOffersTheReportPagesOnly()
        Dim Seen As New List(Of String)
        Using D As PolyReportDesign = PreviewPrintedThroughTheDialog(
            Sub(F)
                ' The two page-range text boxes are found inside the dialog's group boxes.
                Dim Pages = F.Controls.OfType(Of Windows.Forms.GroupBox).SelectMany(Function(g) g.Controls.OfType(Of Windows.Forms.TextBox)).ToList
                If Seen.Count = 0 Then
                    ' The first dialog records its offered range, "1-2" for the 2 pages, then asks
                    ' for pages 5 to 7.
                    Seen.Add(Pages(0).Text & "-" & Pages(1).Text)
                    Pages(0).Text = "5" : Pages(1).Text = "7"
                    F.BeginInvoke(Sub() F.AcceptButton.PerformClick())
                ElseIf Pages.Count = 0 Then
                    Seen.Add(F.GetType.Name)
                    F.DialogResult = Windows.Forms.DialogResult.OK
                Else
                    ' Any other dialog is cancelled, so the expected list holds exactly two
                    ' entries.
                    F.DialogResult = Windows.Forms.DialogResult.Cancel
                End If
            End Sub)
        End Using
        Assert.Equal({"1-2", "MessageBoxForm"}, Seen)
    End Sub

    <Fact>
    Public Sub ExportAfterPagesPrintedThroughTheDialogHoldsEveryPage()
        Dim Before() As String = If(IO.Directory.Exists(CupsPdf), IO.Directory.GetFiles(CupsPdf, "*.pdf"), {})
        Using D As PolyReportDesign = PreviewPrintedThroughTheDialog(
            Sub(F)
                ' Setting the first page box to "2" prints page 2 only, which lacks A's footer of
                ' 45.
                F.Controls.OfType(Of Windows.Forms.GroupBox).SelectMany(Function(g) g.Controls.OfType(Of Windows.Forms.TextBox)).First.Text = "2"
                F.BeginInvoke(Sub() F.AcceptButton.PerformClick())
            End Sub)
            Dim Selection As String = IO.Path.Combine(Db.Folder, "selection.pdf")
            PolyReportBuild.MoveCupsPdf(CupsPdf, Before, Selection)
            Assert.DoesNotContain("45", PdfText(Selection))
            ' The export box is cancelled, yet export.pdf must still hold both pages: the earlier
            ' page choice does not limit the export.
            ClickAnswering(D, "__polyreport__exportpdf", Sub(F) F.DialogResult = Windows.Forms.DialogResult.Cancel)
        End Using
        Assert.Matches("(?s)Ventes.*45.*Ventes.*3\.00", PdfText(IO.Path.Combine(Db.Folder, "export.pdf")))
    End Sub

    <Fact>
    Public Sub MailOfTheExportBoxAttachesTheExportedFile()
        ' The default mail setting is changed here, and OUTLOOK_STUB_FOLDER puts the drafts under
        ' the test folder.
        Db.Pd.ExecuteQuery("INSERT SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) VALUES ('Messagerie par défaut', 'Outlook')")
        Environment.SetEnvironmentVariable("OUTLOOK_STUB_FOLDER", IO.Path.Combine(Db.Folder, "outlook"))
        Using D As PolyReportDesign = ClassicPreview()
            ' "Mail" of the export box.
            ClickAnswering(D, "__polyreport__exportpdf", Sub(F) F.DialogResult = Windows.Forms.DialogResult.Retry)
        End Using
        ' Single requires exactly one draft file in Drafts.
        Dim Draft = System.Xml.Linq.XElement.Load(IO.Directory.GetFiles(IO.Path.Combine(Db.Folder, "outlook", "Drafts")).Single)
        Assert.Equal(IO.Path.Combine(Db.Folder, "export.pdf"), Draft.Element("Attachments").Value)
    End Sub

    <Fact>
    Public Sub ClassicPageShowsEveryRowOfAGridAboveItsTotal()
        ' A grid of 100.3 mm does not split into two columns of whole pixels.
        PreviewOf(ReportXml.Replace("<pageheader height=""10"">", "<pageheader height=""40""><polygrid left=""0"" top=""6"" width=""100.3"" height=""20"" polygrid_total=""true"">SELECT CLIENT, MONTANT FROM VENTE WHERE CLIENT = 'B'</polygrid>"))
        Dim B As New DesignBuild(False)
        Dim Img As Drawing.Bitmap = B.Draw()
        Dim G As DataRow = B.Dt.Rows.Cast(Of DataRow).First(Function(r) CType(r("ELT"), XmlElement).Name = "polygrid")
        ' The lines of the grid holding text, in runs: its title, its two rows and its total.
        Dim Dark = Enumerable.Range(CInt(G("Y")), CInt(G("H"))).Where(Function(y) Enumerable.Range(CInt(G("X")), CInt(G("W"))).Any(Function(x) Img.GetPixel(x, y).GetBrightness < 0.3)).ToList
        ' A run starts wherever a row is not directly after the previous one. Four runs means
        ' title, 7.00, 3.00 and total were each drawn.
        Assert.Equal(4, Dark.Where(Function(y, i) i = 0 OrElse Dark(i - 1) < y - 1).Count)
    End Sub

    <Fact>
    Public Sub DefaultEnginePreviewMailsTheReportAsPdf()
        Dim Listener As SmtpListener = SmtpServer()
        Dim Params As DataRow = Nothing
        ' RunNewEngine hands back its parameter row through ByRef.
        Dim Preview As String = RunNewEngine("apercu", "", Params)
        ' The same row is edited, so the preview's send uses this address and sends directly.
        Params("EMAIL") = "client@exemple.fr"
        Params("DIRECTSEND") = True
        ClickDefaultPreviewMenu(Preview, Params, "__polyreport__send")
        Dim Mail As String = Listener.Mail()
        Assert.Contains("filename=R1.pdf", Mail)
        Assert.Contains("JVBERi0", Mail)
    End Sub

    <Fact>
    Public Sub ClosingAPreviewWithItsButtonRaisesNothing()
        Dim P As DataTable = SQPZFunctions.Appli.TablesDefinition.GetPolyReportParams
        P.Rows.Add(P.NewRow)
        P.Rows(0)("ID") = "R1"
        P.Rows(0)("TYPE") = "apercu"
        ' The parameter table is stored as a string in the PARAMETERS column of an action-list
        ' row.
        Dim Dr As DataRow = SQPZFunctions.Appli.TablesDefinition.GetActionListDatatable.NewRow
        Dr("PARAMETERS") = GetStringWithDatatable(P, "¦", "¶")
        Dim Doc As New XmlDocument
        Doc.LoadXml("<actions title=""R1"" />")
        ' The preview opens in the current tab of the shared Pols, from which CurrentObject
        ' returns it.
        Pols.ActionPolyReport(Dr, "", Doc.DocumentElement, 0)
        Dim D As PolyReportDesign = Pols.PTab.CurrentPTab.CurrentObject
        D.Btn_ClosePreview.PerformClick()
        ' The test passes only if the click raised nothing and the preview ended up disposed.
        Assert.True(D.IsDisposed)
    End Sub

    <Fact>
    Public Sub PrinterOfTheReportIsSavedAndReadBack()
        Dim Boxes As New List(Of String)
        ' Children starts as Nothing so that the lambda can call itself to walk every nested
        ' control.
        Dim Children As Func(Of Windows.Forms.Control, IEnumerable(Of Windows.Forms.Control)) = Nothing
        Children = Function(C) C.Controls.Cast(Of Windows.Forms.Control).SelectMany(Function(x) {x}.Concat(Children(x)))
        Dim Doc As New XmlDocument
        Doc.LoadXml("<actions title=""R1"" action=""__polyreport__R1"" />")
        ' The two resources in this Using are disposed in reverse order, the timer first and then
        ' D.
        Using D As New PolyReportDesign(Doc.DocumentElement) With {.IsNewReport = True}, T As New Windows.Forms.Timer With {.Interval = 200}
            ' The print dialog is given 3 copies and OK; any other box (an error) is noted and closed.
            AddHandler T.Tick, Sub()
                                   For Each F In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Modal).ToList
                                       If TypeOf F Is PolyMsg Then
                                           ' A PolyMsg box is recorded with the texts of all its
                                           ' controls, so a failure shows its message.
                                           Boxes.Add(String.Join(" ", Children(F).Select(Function(c) c.Text)))
                                           F.DialogResult = Windows.Forms.DialogResult.Cancel
                                       Else
                                           ' Any other modal form is taken to be the print dialog.
                                           ' Its first NumericUpDown is set to 3 copies and the
                                           ' dialog is accepted.
                                           Children(F).OfType(Of Windows.Forms.NumericUpDown).First.Value = 3
                                           F.AcceptButton.PerformClick()
                                       End If
                                   Next
                               End Sub
            T.Start()
            D.LoadData("R1", "", RunNewEngine("apercu"), Nothing, Nothing, "")
            D.PolyMenu("__polyreport__parameter")
        End Using
        ' The settings are read back under the key "R1-0".
        Dim Read As Drawing.Printing.PrinterSettings = SQPZFunctions.PolyReport.PrinterSettingsSerializer.GetMyPrinterSettings("R1-0")
        ' The saved entry is cleared before the asserts, so a failing assertion cannot leave it
        ' behind for later tests.
        SQPZFunctions.Appli.App.SetConfigElement(SQPZFunctions.PolyReport.PDF.GetStringIdPrint("R1-0"), "")
        Assert.Empty(Boxes)
        Assert.Equal(3, Read.Copies)
        ' No printer was chosen, so the saved name must equal the default PrinterSettings name.
        Assert.Equal(New Drawing.Printing.PrinterSettings().PrinterName, Read.PrinterName)
    End Sub

    <Fact>
    Public Sub PrintGraphActionOpensThePrintOfTheGraph()
        Dim Dialogs As New List(Of String)
        Using P As New Polymorphes, T As New Windows.Forms.Timer With {.Interval = 200}
            ' The graph to print is an empty PolyGraph, set on a fresh Polymorphes.
            P.Pgraph = New PolyGraph
            AddHandler T.Tick, Sub()
                                   For Each F In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Modal).ToList
                                       Dialogs.Add(F.GetType.Name & ":" & F.Text)
                                       ' Every modal form is recorded as "type:title" and
                                       ' cancelled, so the action ends without printing.
                                       F.DialogResult = Windows.Forms.DialogResult.Cancel
                                   Next
                               End Sub
            T.Start()
            Dim Doc As New XmlDocument
            Doc.LoadXml("<actions title=""Imprimer le graphique"" action=""__graph__print"" />")
            P.Action(Doc.DocumentElement, "CPMnu")
        End Using
        ' The action opens two modal dialogs in turn.
        Assert.Equal(2, Dialogs.Count)
    End Sub
End Class
