Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml
Imports ClosedXML.Excel
Imports DocumentFormat.OpenXml.Packaging
Imports SQPZFunctions.Polymorphe
Imports W = DocumentFormat.OpenXml.Wordprocessing

''' <summary>
''' Tests in the Database collection never run in parallel with one another, which matters here
''' because several tests set shared globals, shared events and environment variables.
''' </summary>
<Collection("Database")>
Public Class LibraryServicesTests

    ''' <summary>
    ''' Each call makes a new folder under the system temp path, named from a 32-digit GUID without
    ''' dashes, so tests never share files; nothing here deletes it afterwards.
    ''' </summary>
    Private Shared Function TempDir() As String
        Dim D As String = Path.Combine(Path.GetTempPath, "sqpz-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(D)
        Return D
    End Function

    ''' <summary>
    ''' Binding to port 0 lets the operating system choose an unused loopback port, which is read
    ''' back and released at once; the port is known to be free only at that moment, before the
    ''' caller binds it again.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim L As New TcpListener(IPAddress.Loopback, 0)
        L.Start()
        Dim P As Integer = CType(L.LocalEndpoint, IPEndPoint).Port
        L.Stop()
        Return P
    End Function

    <Fact>
    Public Sub XlsExportWritesTitlesDataAndPrintSetup()
        Dim F As String = Path.Combine(TempDir, "export.xlsx")
        Dim Header As New DataTable
        ' Columns named with the __ForeColor__ and __Font__ prefixes carry style for the All
        ' target rather than data; the font text "Arial;20;Bold" is what the later checks on A1's
        ' size 20 and bold face rely on.
        Header.Columns.Add("Value") : Header.Columns.Add("__ForeColor__All") : Header.Columns.Add("__Font__All")
        Header.Rows.Add("Articles", "LightCoral", "Arial;20;Bold")
        SQPZFunctions.Export.XlsExport.InsertData(F, Header, Nothing, Nothing, "A1", "A2", False, False, False, False, False)
        Dim Data As New DataTable
        Data.Columns.Add("CODE") : Data.Columns.Add("PRIX", GetType(Decimal)) : Data.Columns.Add("CACHE")
        Data.Rows.Add("A1", 12.5D, "x") : Data.Rows.Add("B2", 3D, "y")
        Dim X As New XmlDocument
        ' Each column element gives a {FIELD} reference, an optional title, width, N2 format or
        ' hidden flag; CACHE has no title, which is why C4 is expected to be empty.
        X.LoadXml("<columns><column field=""{CODE}"" title=""Code"" width=""70""/><column field=""{PRIX}"" title=""Prix"" format=""N2""/><column field=""{CACHE}"" hidden=""true""/></columns>")
        Dim Cols = X.DocumentElement.ChildNodes.Cast(Of XmlElement).Select(Function(e) New PolyColumn(e, Data)).ToList
        ' The data block starts at A4, so row 4 holds the titles and rows 5 and 6 hold the two
        ' data rows, which the checks on B5 and A6 depend on.
        SQPZFunctions.Export.XlsExport.InsertData(F, Data, Cols, Nothing, "A4", Nothing, True, True, True, True, False)
        ' Worked example: 3 columns and 2 rows + 6 give column 3 = C and row 8, and the True flag
        ' makes both parts absolute, hence "$C$8".
        Dim LastCell As String = SQPZFunctions.Export.XlsExport.GetCellRef(Cols.Count, Data.Rows.Count + 6, True)
        Assert.Equal("$C$8", LastCell)
        SQPZFunctions.Export.XlsExport.AdjustPrint(F, "Sheet1", "$A$1:" & LastCell, "A1:G5")
        Using Wb As New XLWorkbook(F)
            Dim Ws = Wb.Worksheet("Sheet1")
            Assert.Equal("Articles", Ws.Cell("A1").GetString)
            Assert.Equal(20.0, Ws.Cell("A1").Style.Font.FontSize)
            Assert.True(Ws.Cell("A1").Style.Font.Bold)
            Assert.Equal({"Code", "Prix", ""}, {Ws.Cell("A4").GetString, Ws.Cell("B4").GetString, Ws.Cell("C4").GetString})
            Assert.Equal(12.5, Ws.Cell("B5").GetDouble)
            ' The column's N2 format is expected to reach the sheet as the number format
            ' "#,##0.00".
            Assert.Equal("#,##0.00", Ws.Cell("B5").Style.NumberFormat.Format)
            Assert.Equal("B2", Ws.Cell("A6").GetString)
            ' The print area is passed absolute but read back in relative form, so "$A$1:$C$8" is
            ' compared as "A1:C8".
            Assert.Equal("A1:C8", Ws.PageSetup.PrintAreas.First.RangeAddress.ToStringRelative)
        End Using
    End Sub

    <Fact>
    Public Sub WordFusionMergesOnePagePerRow()
        Dim D As String = TempDir()
        Dim Tpl As String = Path.Combine(D, "modele.docx")
        Using Doc = WordprocessingDocument.Create(Tpl, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            ' The {NOM} placeholder is split across two runs ("{NO" and "M}"), so the later text
            ' checks only pass if the merge joins text across run boundaries.
            Doc.AddMainDocumentPart.Document = New W.Document(New W.Body(New W.Paragraph(New W.Run(New W.Text("Bonjour {NO")), New W.Run(New W.Text("M}, vous devez {MONTANT} €")))))
        End Using
        Dim Dt As New DataTable
        Dt.Columns.Add("NOM") : Dt.Columns.Add("MONTANT", GetType(Decimal))
        Dt.Rows.Add("Alice", 10D) : Dt.Rows.Add("Bob", 2.5D)
        ' On success Fusion returns the output path it was given.
        Dim Out As String = SQPZFunctions.Export.WordExport.Fusion(Tpl, Path.Combine(D, "fusion.docx"), Dt.Rows.Cast(Of DataRow).ToList)
        Assert.Equal(Path.Combine(D, "fusion.docx"), Out)
        Using Doc = WordprocessingDocument.Open(Out, False)
            Dim Text As String = Doc.MainDocumentPart.Document.Body.InnerText
            Assert.Contains("Bonjour Alice, vous devez 10 €", Text)
            ' The decimal 2.5 is written with the current culture's decimal separator, while 10 is
            ' written with no decimals, so the expected text is built from the running culture.
            Assert.Contains("Bonjour Bob, vous devez 2" & Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & "5 €", Text)
            ' Two data rows give exactly one W.Break in the merged body.
            Assert.Equal(1, Doc.MainDocumentPart.Document.Body.Descendants(Of W.Break).Count)
        End Using
        ' A missing template makes Fusion return a string starting with "ERR:" instead of
        ' throwing.
        Assert.StartsWith("ERR:", SQPZFunctions.Export.WordExport.Fusion(Path.Combine(D, "absent.docx"), "", Dt.Rows.Cast(Of DataRow).ToList))
    End Sub

    <Fact>
    Public Sub PdfMergeKeepsEveryPageInOrder()
        Dim D As String = TempDir()
        Dim Files As New ArrayList
        For n = 1 To 2
            Using P As New PdfSharp.Pdf.PdfDocument
                For i = 1 To n
                    ' File n gets n pages and page i is 100·n + i points wide, so the widths 101,
                    ' 201 and 202 tell each page apart and show its source and position after the
                    ' merge.
                    P.AddPage.Width = PdfSharp.Drawing.XUnit.FromPoint(100 * n + i)
                Next
                P.Save(Path.Combine(D, n & ".pdf"))
            End Using
            Files.Add(Path.Combine(D, n & ".pdf"))
        Next
        ' The "out" subfolder is never created by the test, so the merge has to produce the file
        ' even though its folder does not exist yet.
        SQPZFunctions.PolyReport.PDF.MergePDFFiles(Path.Combine(D, "out", "merged.pdf"), Files.ToArray(GetType(String)))
        Using M = PdfSharp.Pdf.IO.PdfReader.Open(Path.Combine(D, "out", "merged.pdf"), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            ' Widths are rounded to whole points before they are compared with the expected order.
            Assert.Equal({101.0, 201.0, 202.0}, M.Pages.Cast(Of PdfSharp.Pdf.PdfPage).Select(Function(p) Math.Round(p.Width.Point)).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub MailIsSentThroughTheSmtpServer()
        Dim Listener As New SmtpListener
        Dim Port As Integer = Listener.Port
        Dim Smtp As New SmtpImapConnect(Nothing, True) With {.Server = "127.0.0.1", .Port = Port, .From = "moi@exemple.fr"}
        ' Both recipients in the "; "-separated list must each get their own RCPT TO, and the
        ' "Haute" priority argument must come out as a "Priority: urgent" header.
        SQPZFunctions.Web.Mail.SendMail(Smtp, "a@exemple.fr; b@exemple.fr", "Relance", "Merci de régler la facture.", Nothing, "", "", False, False, "Haute", False, True)
        Dim Received As String = Listener.Mail()
        Assert.Contains("RCPT TO:<a@exemple.fr>", Received)
        Assert.Contains("RCPT TO:<b@exemple.fr>", Received)
        Assert.Contains("Subject: Relance", Received)
        Assert.Contains("Priority: urgent", Received)
        ' A fresh port with no listener behind it makes the send fail, and the failure must reach
        ' the caller as an exception.
        Smtp.Port = FreePort()
        Assert.ThrowsAny(Of Exception)(Sub() SQPZFunctions.Web.Mail.SendMail(Smtp, "a@exemple.fr", "x", "y", Nothing, "", "", False, False, "", False, True))
    End Sub

    <Fact>
    Public Sub FtpListsMatchingFilesAndDeletesOne()
        Dim D As String = TempDir()
        ' The two PDF files differ only in the case of their extension, and the .txt file must be
        ' left out of the pattern match.
        File.WriteAllText(Path.Combine(D, "f1.pdf"), "1") : File.WriteAllText(Path.Combine(D, "f2.PDF"), "2") : File.WriteAllText(Path.Combine(D, "n.txt"), "3")
        Dim Port As Integer = FreePort()
        ' A Python FTP server runs on loopback with the temp folder as its root and write
        ' permission (-w), which the delete below needs.
        Dim P = Process.Start(New ProcessStartInfo("/usr/bin/python3", $"-m pyftpdlib -i 127.0.0.1 -p {Port} -d {D} -u sqpz -P secret -w") With {.UseShellExecute = False, .RedirectStandardError = True})
        Try
            Dim Ok As Boolean = False
            ' Polls up to 50 times at 100 ms, about 5 seconds, until a TCP connection succeeds,
            ' because the server process starts listening some time after launch.
            For i = 1 To 50
                Try
                    Using C As New TcpClient("127.0.0.1", Port)
                        Ok = True
                    End Using
                    Exit For
                Catch
                    Threading.Thread.Sleep(100)
                End Try
            Next
            Assert.True(Ok, "serveur FTP non démarré")
            Dim Url As String = $"ftp://127.0.0.1:{Port}/"
            ' GetFiles returns full URLs joined by CRLF, and they are sorted here because the
            ' server's listing order is not fixed.
            Dim Files = SQPZFunctions.Web.Ftp.GetFiles(Url & "*.pdf", "sqpz", "secret").Split({vbCrLf}, StringSplitOptions.None).OrderBy(Function(s) s).ToArray
            Assert.Equal({Url & "f1.pdf", Url & "f2.PDF"}, Files)
            SQPZFunctions.Web.Ftp.DeleteFile(Url & "f1.pdf", "sqpz", "secret")
            Assert.False(File.Exists(Path.Combine(D, "f1.pdf")))
            ' A pattern that matches nothing yields an empty string, not Nothing.
            Assert.Equal("", SQPZFunctions.Web.Ftp.GetFiles(Url & "*.doc", "sqpz", "secret"))
        Finally
            ' Killed in Finally so the server stops even when an assertion fails.
            P.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub PromptIsAnsweredByTheAiService()
        Dim Prefix As String = $"http://127.0.0.1:{FreePort()}/"
        Dim S As New AiService.AiServer(Prefix)
        S.Start()
        Try
            ' The variable sends the service's chat endpoint to the local server; it is set before
            ' the service is created and queried.
            Environment.SetEnvironmentVariable("MISTRAL_API_URL", Prefix & "v1/chat/completions")
            Dim M As New SQPZFunctions.IA.MistralService(New Net.Http.HttpClient, "cle-123")
            Dim R As String = M.Query("Quel est le chiffre d'affaires de mars ?").Result
            Assert.Contains("Quel est le chiffre d'affaires de mars ?", R)
            Assert.Contains("7 mots", R)
            ' An empty API key gets a 401 from the server, and Query returns that as text starting
            ' with "Erreur IA : 401" instead of throwing.
            Assert.StartsWith("Erreur IA : 401", New SQPZFunctions.IA.MistralService(New Net.Http.HttpClient, "").Query("x").Result)
        Finally
            ' Cleared so later tests use the default endpoint again.
            Environment.SetEnvironmentVariable("MISTRAL_API_URL", Nothing)
            S.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub NewRowTakesDefaultsAndValidatedValueUpdatesThem()
        ' Resets the shared connection to Nothing, so the row functions below run without a
        ' database.
        General.Pold = Nothing
        Dim Msgs As New List(Of String)
        ' MsgEvent is a shared event, so the handler is removed in Finally to keep it from
        ' collecting messages from other tests.
        Dim H As General.MsgEventEventHandler = Sub(s, e) Msgs.Add(e.Message)
        AddHandler General.MsgEvent, H
        Try
            Dim Dt As New DataTable("LG")
            Dt.Columns.Add("ID_ET") : Dt.Columns.Add("QTE", GetType(Integer)) : Dt.Columns.Add("LIBELLE") : Dt.Columns.Add("CODE")
            Dim Parent As New DataTable("ET")
            Parent.Columns.Add("ID")
            Parent.Rows.Add("E1")
            Dim X As New XmlDocument
            X.LoadXml("<polymorphe><polygrid><columns><column field=""{QTE}"" defaultvalue=""1""/><column field=""{LIBELLE}"" defaultvalue=""Lot de {QTE}""/><column field=""{CODE}"" uppercase=""true""/></columns></polygrid></polymorphe>")
            ' The "ID¶ID_ET" link copies the parent row's ID into the new row's ID_ET, which is
            ' how ID_ET ends up as "E1".
            Dim Dr As DataRow = PolymorpheFunctions.GetNewDataRow(Dt, X.DocumentElement.FirstChild, Nothing, Parent.Rows(0), "ID¶ID_ET", New List(Of DataRow))
            Dt.Rows.Add(Dr)
            ' QTE comes before LIBELLE in the column list, so its default 1 is already set when
            ' the template "Lot de {QTE}" is filled in, giving "Lot de 1".
            Assert.Equal({"E1", "1", "Lot de 1"}, {Dr("ID_ET"), Dr("QTE").ToString, Dr("LIBELLE")})
            Dim Cells = X.SelectNodes("//column").Cast(Of XmlElement).ToList
            ' Validating QTE as 12 also refills LIBELLE from its template, so it reads "Lot de
            ' 12".
            PolymorpheFunctions.ValueValidate("12", "", Dr, "QTE", Cells(0), Nothing, Nothing, Nothing)
            PolymorpheFunctions.ValueValidate("ab", "", Dr, "CODE", Cells(2), Nothing, Nothing, Nothing)
            Assert.Equal({"12", "Lot de 12", "AB"}, {Dr("QTE").ToString, Dr("LIBELLE"), Dr("CODE")})
            ' "douze" cannot be stored in the integer column: the value stays 12 and a "Valeur
            ' incorrecte pour QTE" message is raised through MsgEvent.
            PolymorpheFunctions.ValueValidate("douze", "", Dr, "QTE", Cells(0), Nothing, Nothing, Nothing)
            Assert.Equal(12, Dr("QTE"))
            Assert.Contains(Msgs, Function(m) m.Contains("Valeur incorrecte pour QTE"))
        Finally
            RemoveHandler General.MsgEvent, H
        End Try
    End Sub

    <Fact>
    Public Sub CopiedCellsFormATableThatPasteRecognises()
        Dim Dt As New DataTable
        Dt.Columns.Add("A") : Dt.Columns.Add("B")
        Dt.Rows.Add("1", "x") : Dt.Rows.Add("2", "y")
        Dim Cells As New List(Of PolyGridCopyCell)
        For Each R As DataRow In Dt.Rows
            Cells.Add(New PolyGridCopyCell(False, R, "A", "Col A")) : Cells.Add(New PolyGridCopyCell(False, R, "B", "Col B"))
        Next
        ' With these flags the copy starts with a line of column titles; cells are joined by tabs
        ' and rows by CRLF, with no CRLF after the last row.
        Dim S As String = PolymorpheFunctions.CopyDatas(Cells, True, False, True)
        Assert.Equal("Col A" & vbTab & "Col B" & vbCrLf & "1" & vbTab & "x" & vbCrLf & "2" & vbTab & "y", S)
        ' After this copy the source cell holds DBNull, so these arguments also empty the values
        ' they copy.
        Assert.True(IsDBNull(Dt.Rows(1)("B")))
        Assert.True(PolymorpheFunctions.DataIsTable(S))
        ' A single line ending in CRLF is not treated as a table.
        Assert.False(PolymorpheFunctions.DataIsTable("une seule ligne" & vbCrLf))
        ' An empty cell list returns Nothing rather than an empty string.
        Assert.Null(PolymorpheFunctions.CopyDatas(New List(Of PolyGridCopyCell), False, False, False))
    End Sub

    <Fact>
    Public Sub HttpCallsCarryTheTokenAndReturnTheAnswer()
        Dim Prefix As String = $"http://127.0.0.1:{FreePort()}/"
        Dim L As New HttpListener
        L.Prefixes.Add(Prefix)
        L.Start()
        ' The server task answers exactly three requests. Each reply echoes the method, the
        ' Authorization header and the body, and "/absent" gets a 404.
        Dim Server = Task.Run(
            Sub()
                For i = 1 To 3
                    Dim C = L.GetContext
                    Dim Body As String = New StreamReader(C.Request.InputStream).ReadToEnd
                    C.Response.StatusCode = If(C.Request.Url.AbsolutePath = "/absent", 404, 200)
                    Dim B = Text.Encoding.UTF8.GetBytes(C.Request.HttpMethod & " " & C.Request.Headers("Authorization") & " " & Body)
                    C.Response.OutputStream.Write(B, 0, B.Length)
                    C.Response.Close()
                Next
            End Sub)
        Try
            ' A GET has no body, so the echo ends with a trailing space after "Bearer t1".
            Assert.Equal("GET Bearer t1 ", SQPZFunctions.Web.Http.GetStringFromAPI(Prefix & "api", "t1"))
            Assert.Equal("POST Bearer t2 {""a"":1}", SQPZFunctions.Web.Http.HttpPost(Prefix & "api", "{""a"":1}", "t2"))
            ' A 404 comes back as text starting with "Erreur : 404" instead of an exception.
            Assert.StartsWith("Erreur : 404", SQPZFunctions.Web.Http.HttpPost(Prefix & "absent", "", ""))
            ' Waits up to 5 seconds for the server loop to finish; L.Close in Finally ends a
            ' GetContext call that is still waiting if fewer requests arrived.
            Server.Wait(5000)
        Finally
            L.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FilesAreDeletedByPatternAndFoldersMoved()
        Dim D As String = TempDir()
        File.WriteAllText(Path.Combine(D, "a.tmp"), "") : File.WriteAllText(Path.Combine(D, "b.tmp"), "") : File.WriteAllText(Path.Combine(D, "c.txt"), "")
        ' The wildcard removes only the .tmp files, so c.txt is the only file left.
        SQPZFunctions.Appli.StandardFunctions.DeleteFile(Path.Combine(D, "*.tmp"), True)
        Assert.Equal({"c.txt"}, Directory.GetFiles(D).Select(Function(f) Path.GetFileName(f)).ToArray)
        ' The destination's parent folder does not exist yet; after the call the contents are
        ' under "archive" and the source folder is gone.
        SQPZFunctions.Appli.StandardFunctions.MoveDirectory(D, Path.Combine(D & "-dest", "archive"), True)
        Assert.True(File.Exists(Path.Combine(D & "-dest", "archive", "c.txt")))
        Assert.False(Directory.Exists(D))
    End Sub

    <Fact>
    Public Sub IsLastWordLooksBeforeTheCaretIgnoringCase()
        ' Matching ignores case: lower-case "from " at the end of the text satisfies "FROM " when
        ' the caret argument is -1.
        Assert.True(SQPZFunctions.PolyQuery.PolyQuery.IsLastWord("select * from ", -1, "FROM "))
        ' Caret 6 cuts the text to "SELECT", so only a word ending exactly there counts, and the
        ' later "FROM " does not.
        Assert.True(SQPZFunctions.PolyQuery.PolyQuery.IsLastWord("SELECT * FROM T", 6, "SELECT"))
        Assert.False(SQPZFunctions.PolyQuery.PolyQuery.IsLastWord("SELECT * FROM T", 6, "FROM "))
    End Sub

End Class
