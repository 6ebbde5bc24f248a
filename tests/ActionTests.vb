Imports Sequoia_PX_NET
Imports System.Drawing
Imports System.Reflection
Imports ClosedXML.Excel
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing
Imports System.Xml
Imports SQPZFunctions.Appli

' LibraryGeneralTests and LibraryServicesTests set General.Pold outside the "Database" collection; run
' the classes one after another until they join it.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test builds its data in the database, fills an action editor or form as a user would, saves
''' it through the editor's private save and runs the action list through the program's menu
''' pipeline, then checks the files, rows or screens it produced. xUnit makes a new instance per
''' test, so the constructor and Dispose frame every test, while one TestDatabase serves the whole
''' class and keeps what earlier tests wrote.
''' </summary>
<Collection("Database")>
Public Class ActionTests
    Implements IClassFixture(Of TestDatabase), IDisposable

    ''' <summary>
    ''' Shared fixture: its Folder takes every file the tests write, and its tables keep rows
    ''' between tests, hence the DELETE before some inserts.
    ''' </summary>
    Private ReadOnly Db As TestDatabase

    ''' <summary>
    ''' Runs before each test: points both global Pold fields at the fixture, keeps status labels
    ''' made by an earlier test, and gives each test a fresh Polymorphes in Pols, so screens opened
    ''' by one test are not seen by the next. The Outlook folder variable is set again here because
    ''' StandardFunctionCreatesAnOutlookTask changes it.
    ''' </summary>
    Public Sub New(Db As TestDatabase)
        Me.Db = Db
        General.Pold = Db.Pd
        GlobalFunctions.Pold = Db.Pd
        ' The main window's status bar labels and menu control.
        If GlobalFunctions.StInfos Is Nothing Then GlobalFunctions.StInfos = New Windows.Forms.ToolStripStatusLabel
        If GlobalFunctions.StOperations Is Nothing Then GlobalFunctions.StOperations = New Windows.Forms.ToolStripStatusLabel
        GlobalFunctions.Pols = New Polymorphes
        Environment.SetEnvironmentVariable("OUTLOOK_STUB_FOLDER", IO.Path.Combine(Db.Folder, "outlook"))
    End Sub

    ''' <summary>
    ''' General.Pold and the environment variable are left set.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        GlobalFunctions.Pold = Nothing
        GlobalFunctions.Pols = Nothing
    End Sub

    ''' <summary>
    ''' Adds one step to an action-list table: the action name and a new GUID text fill the first
    ''' two columns, the rest keep their defaults. The returned row's Table is what Run turns into
    ''' XML, so further rows added to it run as later steps.
    ''' </summary>
    Private Shared Function ActionRow(Action As String) As DataRow
        Dim Dt As DataTable = TablesDefinition.GetActionListDatatable
        Return Dt.Rows.Add(Action, Guid.NewGuid.ToString)
    End Function

    ' Runs the private save of an action editor, as its grid's ValueValidate does.
    Private Shared Sub Save(Editor As Object)
        ' GetMethod finds SaveDr only by name as an instance method; if it is renamed the lookup
        ' gives Nothing and the call fails with NullReferenceException, and an error inside SaveDr
        ' arrives wrapped in TargetInvocationException.
        Editor.GetType.GetMethod("SaveDr", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Editor, Nothing)
    End Sub

    ' Runs the action list of one step through the program's menu pipeline.
    Private Shared Function Run(Dr As DataRow) As Polymorphes
        ' The whole table of the row becomes XML under menu/actionlist, the shape
        ' MenuEditorHostsTheStepEditorAndWritesTheActionList reads back; ImportNode is needed
        ' because that XML belongs to another XmlDocument. Pols is returned so a test can look at
        ' the screens the run opened.
        Dim Doc As New XmlDocument
        Doc.LoadXml("<menu action=""test""><actionlist/></menu>")
        Doc.DocumentElement.FirstChild.AppendChild(Doc.ImportNode(XmlUtilities.GetDatatableToXml(Dr.Table, False), True))
        GlobalFunctions.Pols.Action(Doc.DocumentElement, "")
        Return GlobalFunctions.Pols
    End Function

    ' A listener on 127.0.0.1 that answers one request with Answer; the task gives the request's method, token and body.
    Private Shared Function AnswerOnce(Answer As String, ByRef Prefix As String) As Threading.Tasks.Task(Of String)
        ' Port 0 makes the system pick a free port; the TcpListener only learns it and is stopped
        ' so HttpListener can listen on that prefix. Prefix comes back ByRef because the
        ' function's result is the task.
        Dim T As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        T.Start()
        Prefix = $"http://127.0.0.1:{CType(T.LocalEndpoint, Net.IPEndPoint).Port}/"
        T.Stop()
        Dim L As New Net.HttpListener
        L.Prefixes.Add(Prefix)
        L.Start()
        Return Threading.Tasks.Task.Run(
            Function()
                ' GetContext blocks this pool thread until the request comes. The result joins
                ' method, Authorization header and body with spaces, for example POST Bearer
                ' jeton-7 commande 42.
                Dim C = L.GetContext
                Dim Got As String = C.Request.HttpMethod & " " & C.Request.Headers("Authorization") & " " & New IO.StreamReader(C.Request.InputStream).ReadToEnd
                ' KeepAlive off and Close with willBlock True send the whole answer before the
                ' listener is closed; a second request would find no listener.
                C.Response.KeepAlive = False
                C.Response.Close(System.Text.Encoding.UTF8.GetBytes(Answer), True)
                L.Close()
                Return Got
            End Function)
    End Function

    ' Reads the last form of type T that shows (a modal one, while its loop runs) with Look, then closes it.
    Friend Shared Function CloseWhenShown(Of T As Windows.Forms.Form)(Look As Action(Of T)) As Windows.Forms.Timer
        ' A Windows Forms timer ticks on the UI thread's message loop, which keeps running inside
        ' a modal ShowDialog, so the form can be read and closed while the code under test waits
        ' on it. It polls every 100 ms; callers dispose it through Using, and if no form of type T
        ' shows, Look is never called.
        Dim Tm As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tm.Tick, Sub()
                                Dim F As T = Windows.Forms.Application.OpenForms.OfType(Of T).LastOrDefault(Function(O) O.Visible)
                                If F Is Nothing Then Return
                                ' Stopped before Look so the same form, or a second one, is not
                                ' handled twice.
                                Tm.Stop()
                                Look(F)
                                F.Close()
                            End Sub
        Tm.Start()
        Return Tm
    End Function

    <Fact>
    Public Sub QueryActionWritesTheResultToAFile()
        ' The editor is used for two runs: first a text file with header and semicolon separator,
        ' then a cross-tab preview of another query.
        Dim F As String = IO.Path.Combine(Db.Folder, "requete.txt")
        Dim Dr As DataRow = ActionRow("Requête")
        Dim Ed As New ActionQuery
        Ed.LoadData(Dr, Nothing)
        Ed.Pg.CurrentDr("SQL") = "SELECT 'A1' CODE, 3 QTE UNION ALL SELECT 'B2', 4"
        Ed.Pg.CurrentDr("TYPE") = "Fichier texte"
        Ed.Pg.CurrentDr("FILENAME") = F
        Ed.Pg.CurrentDr("FILE_HEADER") = True
        Ed.Pg.CurrentDr("FILE_SEPARATOR") = ";"
        Save(Ed)
        Run(Dr)
        ' Header line first because FILE_HEADER is True, then one line per row of the UNION: 2
        ' rows give 3 lines.
        Assert.Equal({"CODE;QTE", "A1;3", "B2;4"}, IO.File.ReadAllLines(F))
        ' Shown as a cross-tab: one column a CODE, a row without a CODE keeping its key but filling none.
        Ed.Pg.CurrentDr("SQL") = "SELECT 'X' K, 'A1' CODE, 3 QTE UNION ALL SELECT 'Y', NULL, 4"
        Ed.Pg.CurrentDr("TYPE") = "Prévisualiser"
        Ed.Pg.CurrentDr("TC_COLONNES") = "CODE"
        Ed.Pg.CurrentDr("TC_VALEURS") = "SUM(QTE)"
        Save(Ed)
        Dim Pg As PolyGrid = Run(Dr).PTab.Lp.Last.CurrentObject
        ' Row X has CODE A1, so column A1 sums its QTE to 3; row Y adds no column and leaves A1
        ' empty, which gives Y: with nothing after it.
        Assert.Equal({"X:3", "Y:"}, Pg.CurrentDt.Rows.Cast(Of DataRow).Select(Function(r) r("K") & ":" & r("A1").ToString))
    End Sub

    <Fact>
    Public Sub StandardFunctionLoadsXmlIntoATable()
        Dim Dr As DataRow = ActionRow("Fonction Standard")
        ' Parameter text: function name, then ¥, then parameters joined by ¦, each as
        ' name¶type¶value; the XML in x holds two l elements, each giving a row with one CODE.
        Dr("PARAMETERS") = "XmlToTable¥x¶String¶<r><l><CODE>A1</CODE></l><l><CODE>B2</CODE></l></r>¦TableName¶String¶IMPORT_TEST"
        Dim Ed As New ActionStandardFunction
        Ed.LoadData(Dr, Nothing)
        Save(Ed)
        ' Saving through the editor must keep the function name at the head of the text.
        Assert.StartsWith("XmlToTable¥", Dr("PARAMETERS"))
        Run(Dr)
        ' Counting only the two codes keeps other rows of IMPORT_TEST out of the result.
        Assert.Equal(2, CInt(Db.Pd.GetDataScalar("SELECT COUNT(*) FROM IMPORT_TEST WHERE CODE IN ('A1','B2')")))
    End Sub

    <Fact>
    Public Sub CustomFunctionIsRaisedWithItsName()
        Dim Dr As DataRow = ActionRow("Fonction Personnalisée")
        Dim Ed As New ActionPerso
        Ed.LoadData(Dr, Nothing)
        ' The typed name is what the run must pass to ExecPersoFunction.
        Ed.Txt_Name.Text = "CalculPrix"
        Save(Ed)
        Dim Got As String = Nothing
        Dim H As Polymorphes.ExecPersoFunctionEventHandler = Sub(N) Got = N
        AddHandler GlobalFunctions.Pols.ExecPersoFunction, H
        Run(Dr)
        ' Removed right after the run so the handler does not outlive the captured Got.
        RemoveHandler GlobalFunctions.Pols.ExecPersoFunction, H
        Assert.Equal("CalculPrix", Got)
    End Sub

    <Fact>
    Public Sub FieldIsAddedToTheChosenTable()
        Db.Pd.ExecuteQuery("CREATE TABLE CHAMP_TEST (ID INT)")
        Dim F As New AddField("CHAMP_TEST")
        ' Index 1 picks the second type in the list; only the name and the column's presence are
        ' checked.
        F.CbType.SelectedIndex = 1
        F.TxtFieldName.Text = "remise client"
        Dim Added As String = Nothing
        AddHandler F.CreateNewField, Sub(T, N) Added = T & "." & N
        ' Shown first: PerformClick does nothing on a button that cannot be selected, as on a form
        ' that is not shown.
        F.Show()
        F.BtnAdd.PerformClick()
        F.Close()
        ' The typed name becomes SPECIF_REMISE_CLIENT: upper case, the space turned into an
        ' underscore, SPECIF_ in front.
        Assert.Equal("CHAMP_TEST.SPECIF_REMISE_CLIENT", Added)
        Assert.NotNull(Db.Pd.GetDataQuery("SELECT SPECIF_REMISE_CLIENT FROM CHAMP_TEST"))
    End Sub

    <Fact>
    Public Sub MailActionSendsThroughTheLocalSmtpServer()
        Dim Listener As New SmtpListener
        Db.Pd.ExecuteQuery("DELETE SMTP; DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE = 'Messagerie smtp Obligatoire'")
        Db.Pd.ExecuteQuery("INSERT SMTP (UTILISATEUR, SERVEUR, PORT, EXPEDITEUR) VALUES ('', '127.0.0.1', " & Listener.Port & ", 'moi@exemple.fr')")
        Db.Pd.ExecuteQuery("INSERT SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) VALUES ('Messagerie smtp Obligatoire', 'true')")
        Dim Dr As DataRow = ActionRow("Mail")
        Dim Ed As New ActionMail
        Ed.LoadData(Dr, Nothing)
        Ed.Pg.CurrentDr("MAIL_AD") = "client@exemple.fr"
        Ed.Pg.CurrentDr("MAIL_SUBJECT") = "Relance"
        Ed.Pg.CurrentDr("MAIL_BODY") = "Merci de régler la facture."
        Ed.Pg.CurrentDr("MAIL_DIRECTSEND") = True
        Save(Ed)
        Run(Dr)
        ' The received text holds both the envelope recipient line and the Subject header.
        Dim Received As String = Listener.Mail()
        Assert.Contains("RCPT TO:<client@exemple.fr>", Received)
        Assert.Contains("Subject: Relance", Received)
    End Sub

    ' xdg-open, here a script first in PATH that writes down its argument in Opened; gives back the PATH to restore.
    Private Function FakeXdgOpen(Opened As String) As String
        Dim OldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The script writes a .tmp file and renames it with mv, so Opened appears only once it
        ' holds the whole argument and ReadWhenWritten never reads it half-written.
        IO.File.WriteAllText(IO.Path.Combine(Db.Folder, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & Opened & ".tmp"" && mv """ & Opened & ".tmp"" """ & Opened & """" & vbLf)
        Process.Start("chmod", "+x """ & IO.Path.Combine(Db.Folder, "xdg-open") & """").WaitForExit()
        ' Db.Folder goes first in PATH, colon-separated as on Unix, so this xdg-open is found
        ' before any other.
        Environment.SetEnvironmentVariable("PATH", Db.Folder & ":" & OldPath)
        Return OldPath
    End Function

    ' What the script wrote, once it has written it (5 s at most).
    Private Shared Function ReadWhenWritten(Opened As String) As String
        ' Polls 50 times 100 ms; if the file never appears, ReadAllText throws
        ' FileNotFoundException and the test fails there.
        For i = 1 To 50
            If IO.File.Exists(Opened) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return IO.File.ReadAllText(Opened).Trim
    End Function

    ' Without SMTP or a known mail program, a mail opens as a mailto link.
    <Fact>
    Public Sub MailWithoutAttachmentsOpensTheMailtoLink()
        ' Removes any SMTP parameter and sets the default mail program to Lien, so the mailto path
        ' is the one taken.
        Db.Pd.ExecuteQuery("DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE IN ('Messagerie smtp Obligatoire', 'Messagerie par défaut')")
        Db.Pd.ExecuteQuery("INSERT SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) VALUES ('Messagerie par défaut', 'Lien')")
        Dim Opened As String = IO.Path.Combine(Db.Folder, "mail-opened.txt"), OldPath As String = FakeXdgOpen(Opened)
        Dim Shown As String = Nothing
        Try
            ' Shown stays Nothing unless a PolyMsg box appears while SendMail runs.
            Using CloseWhenShown(Of PolyMsg)(Sub(F) Shown = F.Text)
                GlobalFunctions.SendMail(Nothing, "client@exemple.fr", "Relance").Wait()
            End Using
            Assert.Null(Shown)
            Assert.Equal("mailto:client@exemple.fr?subject=Relance", ReadWhenWritten(Opened))
            ' An ampersand or a line break stays in the subject and the body.
            IO.File.Delete(Opened)
            GlobalFunctions.SendMail(Nothing, "client@exemple.fr", "Relance & rappel", "Bonjour" & vbCrLf & "Merci").Wait()
            ' Space encoded as %20, the ampersand as %26, CR LF as %0D%0A, and the body joined
            ' with &body=.
            Assert.Equal("mailto:client@exemple.fr?subject=Relance%20%26%20rappel&body=Bonjour%0D%0AMerci", ReadWhenWritten(Opened))
        Finally
            Environment.SetEnvironmentVariable("PATH", OldPath)
        End Try
    End Sub

    <Fact>
    Public Sub PlanningLoadsTheTasksAndPrintsThem()
        ' DayOfWeek counts Sunday as 0, so a Wednesday (3) gives AddDays(-2), the Monday of the
        ' same week, and a Sunday gives AddDays(1), the next day.
        Dim Monday As Date = Date.Today.AddDays(1 - Date.Today.DayOfWeek)
        Db.Pd.ExecuteQuery("CREATE TABLE PLANNING_TACHES (ID INT PRIMARY KEY, PLANNING NVARCHAR(255), TACHE NVARCHAR(255), RESSOURCE NVARCHAR(255), DEBUT DATETIME, FIN DATETIME)")
        ' One task from Monday 09:00 to Tuesday 12:00, the bar the pixel count below looks for.
        Db.Pd.ExecuteQuery("INSERT PLANNING_TACHES VALUES (1, 'P1', 'Montage', 'Atelier', '" & Monday.AddHours(9).ToString("yyyy-MM-dd HH:mm:ss") & "', '" & Monday.AddDays(1).AddHours(12).ToString("yyyy-MM-dd HH:mm:ss") & "')")
        ' With HORIZON 1, VOIR_WEEKEND 0 and PLAGE_VISIBLE 8;18 the planning must end six days
        ' after Monday.
        Db.Pd.ExecuteQuery("INSERT PLANNING_PLANNINGS (PLANNING, HORIZON, VOIR_WEEKEND, PLAGE_VISIBLE) VALUES ('P1', 1, 0, '8;18')")
        Db.Pd.ExecuteQuery("INSERT POLYMORPHE3 (ID, XML) VALUES ('Taches', '<polymorphe><head><sql>SELECT * FROM PLANNING_TACHES</sql><tablemain>PLANNING_TACHES</tablemain><primarykey>ID</primarykey></head><polygrid><columns><column field=""{TACHE}""/></columns></polygrid><polyrows /></polymorphe>')")
        Dim Dr As DataRow = ActionRow("Polymorphe")
        Dr("PARAMETERS") = "Taches¶"
        ' Opens the Taches view defined above before the planning step runs.
        Run(Dr)
        ' Emptied so Single finds only the planning this run opens.
        GlobalFunctions.Plannings = New List(Of Planning)
        Dr = ActionRow("Fonction Standard")
        ' The date is passed as dd/MM/yyyy text.
        Dr("PARAMETERS") = "PolyPlanning¥Date¶String¶" & Monday.ToString("dd/MM/yyyy")
        Run(Dr)
        Dim F As Planning = GlobalFunctions.Plannings.Single
        Assert.Equal("P1", F.Id)
        Assert.Equal(Monday.AddDays(6), F.Pp.EndDate)
        Using B As New Bitmap(800, 400), G As Graphics = Graphics.FromImage(B)
            G.Clear(Color.White)
            ' Print's result must lie between 1 and the 800-pixel width.
            Assert.InRange(F.Pp.Print(G, 800, 400, Monday, Monday.AddDays(7)), 1, 800)
            Dim Bar As Integer = 0
            ' Samples every second pixel in both directions, a quarter of them, looking for
            ' LightSteelBlue; one hit is enough.
            For X = 0 To B.Width - 1 Step 2
                For Y = 0 To B.Height - 1 Step 2
                    If B.GetPixel(X, Y).ToArgb = Color.LightSteelBlue.ToArgb Then Bar += 1
                Next
            Next
            Assert.True(Bar > 0)
        End Using
        Using P As New PrintPlanning
            P.LoadData(F.Pp)
            ' The print form's date label starts with Du and Monday as dd/MM/yy.
            Assert.StartsWith("Du " & Monday.ToString("dd/MM/yy"), P.LblDates.Text)
        End Using
        F.Close()
    End Sub

    <Fact>
    Public Sub XlsLinkFillsTheTemplateCells()
        Dim Tpl As String = IO.Path.Combine(Db.Folder, "modele.xlsx")
        Using Wb As New XLWorkbook
            ' Template: sheet Devis with a label in A1; the links below fill B1 and B2 from the
            ' query's columns.
            Wb.AddWorksheet("Devis").Cell("A1").Value = "Client"
            Wb.SaveAs(Tpl)
        End Using
        Dim Dr As DataRow = ActionRow("Fusion Excel")
        Dim Ed As New ActionXlsLink
        Ed.LoadData(Dr, Nothing)
        Ed.PgParam.CurrentDr("TEMPLATE") = Tpl
        Ed.PgParam.CurrentDr("OUTPUT") = IO.Path.Combine(Db.Folder, "devis.xlsx")
        Ed.PgParam.CurrentDr("SQL") = "SELECT 'Alice' NOM, 12.5 MONTANT"
        Ed.PgParam.CurrentDr("OPEN") = False
        Ed.PgLink.CurrentDt.Rows.Add("B1", "NOM")
        Ed.PgLink.CurrentDt.Rows.Add("B2", "MONTANT")
        Save(Ed)
        Run(Dr)
        Using Wb As New XLWorkbook(IO.Path.Combine(Db.Folder, "devis.xlsx"))
            Assert.Equal("Alice", Wb.Worksheet("Devis").Cell("B1").GetString)
            ' MONTANT comes from 12.5 in the query and must read back as a number, not text.
            Assert.Equal(12.5, Wb.Worksheet("Devis").Cell("B2").GetDouble)
        End Using
    End Sub

    <Fact>
    Public Sub OpenXmlMergeWritesOnePagePerRow()
        Dim Tpl As String = IO.Path.Combine(Db.Folder, "lettre.docx")
        Using Doc = WordprocessingDocument.Create(Tpl, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            ' A one-paragraph template whose {NOM} field the merge fills.
            Doc.AddMainDocumentPart.Document = New W.Document(New W.Body(New W.Paragraph(New W.Run(New W.Text("Bonjour {NOM}")))))
        End Using
        Dim Dr As DataRow = ActionRow("Publipostage")
        Dim Ed As New ActionOpenXml
        Ed.LoadData(Dr, Nothing)
        Ed.TxtHyperlink.Text = Tpl
        ' Two rows, so both names must end up in the one output document.
        Ed.TxtQuery.Text = "SELECT 'Alice' NOM UNION ALL SELECT 'Bob'"
        Ed.TxtFileName.Text = IO.Path.Combine(Db.Folder, "lettres.docx")
        Ed.Ch_DontOpen.Checked = True
        Run(Dr)
        Using Doc = WordprocessingDocument.Open(IO.Path.Combine(Db.Folder, "lettres.docx"), False)
            Assert.Contains("Bonjour Alice", Doc.MainDocumentPart.Document.Body.InnerText)
            Assert.Contains("Bonjour Bob", Doc.MainDocumentPart.Document.Body.InnerText)
        End Using
    End Sub

    <Fact>
    Public Sub ArticleIsDuplicatedUnderTheProposedCode()
        Db.Pd.ExecuteQuery("INSERT ARTICLE (ARTICLE, DESIGNATION) VALUES ('VIS', 'Vis inox')")
        Db.Pd.ExecuteQuery("INSERT NOMENCLATURE (ARTICLE, COMPOSANT, SOUS_ORDRE) VALUES ('VIS', 'INOX', 1)")
        Dim F As New Duplique_Article
        ' For VIS the proposed code is VIS-1.
        F.LoadData("VIS")
        Assert.Equal("VIS-1", F.TxtArticle.Text)
        F.Show()
        F.BtnValider.PerformClick()
        F.Close()
        ' The copy takes the designation and the nomenclature line of VIS.
        Assert.Equal("Vis inox", Db.Pd.GetDataScalar("SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE = 'VIS-1'"))
        Assert.Equal("INOX", Db.Pd.GetDataScalar("SELECT COMPOSANT FROM NOMENCLATURE WHERE ARTICLE = 'VIS-1'"))
        ' The second screen offers the procedure's options and passes only the checked ones.
        Dim F2 As New Duplique_Article2
        F2.LoadData("VIS")
        Assert.Equal({"TARIF", "NOMENCLATURE", "CONFIG", "INDICE"}, F2.Pg.CurrentDt.Rows.Cast(Of DataRow).Select(Function(R) R("PARAMETRE").ToString))
        F2.Show()
        F2.TxtArticle.Text = "VIS-2"
        F2.BtnValider.PerformClick()
        F2.Close()
        ' No option was checked, so the nomenclature is not copied while the article row is.
        Assert.Equal(0, CInt(Db.Pd.GetDataScalar("SELECT COUNT(*) FROM NOMENCLATURE WHERE ARTICLE = 'VIS-2'")))
        Assert.Equal("Vis inox", Db.Pd.GetDataScalar("SELECT DESIGNATION FROM ARTICLE WHERE ARTICLE = 'VIS-2'"))
    End Sub

    <Fact>
    Public Sub EntryGeneratorWritesOneEntryPerPerson()
        Db.Pd.ExecuteQuery("INSERT ARTICLE (ARTICLE, DESIGNATION) VALUES ('POSE', 'Pose chantier')")
        ' The user answers the program's boxes: the confirmation and the closing one.
        Using T As New Windows.Forms.Timer With {.Interval = 100}
            ' Clicks OK on the first open PolyMsg every 100 ms; the ?. makes a tick do nothing
            ' while no box is open. The timer stops when Using disposes it.
            AddHandler T.Tick, Sub() Windows.Forms.Application.OpenForms.OfType(Of PolyMsg).FirstOrDefault?.BtnOk.PerformClick()
            T.Start()
            ' Two persons in LPersonnel, so two entries.
            Dim F As New Gen_FSaisie(False) With {.LPersonnel = "DBO,ALICE"}
            F.Show()
            F.PgAffec.SelectedValue = "POSE"
            ' Calls the private validation the control would raise on choosing POSE; it must fill
            ' LblCD with the article's designation.
            GetType(Gen_FSaisie).GetMethod("PgAffec_ValueValidate", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, {F.PgAffec, "POSE"})
            Assert.Equal("Pose chantier", F.LblCD.Text)
            F.TxtStart.Text = "08:00"
            F.TxtEnd.Text = "12:00"
            ' All seven days ticked so today is always among them, whatever the weekday; the query
            ' below looks for today at 08:00.
            For Each C In {F.ChLundi, F.ChMardi, F.ChMercredi, F.ChJeudi, F.ChVendredi, F.ChSamedi, F.ChDimanche}
                C.Checked = True
            Next
            F.BtnOk.PerformClick()
            F.Close()
        End Using
        ' Sorted by TIERS: ALICE before DBO.
        Assert.Equal({"ALICE", "DBO"}, Db.Pd.GetDataQuery("SELECT TIERS FROM FICHE_SAISIE WHERE ARTICLE = 'POSE' AND DEBUT = '" & Date.Today.AddHours(8).ToString("yyyy-MM-dd HH:mm:ss") & "' ORDER BY TIERS").Rows.Cast(Of DataRow).Select(Function(R) R("TIERS").ToString))
    End Sub

    <Fact>
    Public Sub ColoursRemindersAndMessagesScreensOpen()
        ' Two reminders for the database user, one dated a day ago and one a day ahead.
        Db.Pd.ExecuteQuery("INSERT TIERS_SUIVI (UTILISATEUR, DATE_RAPPEL) SELECT USER, DATEADD(DAY, -1, GETDATE())")
        Db.Pd.ExecuteQuery("INSERT TIERS_SUIVI (UTILISATEUR, DATE_RAPPEL) SELECT USER, DATEADD(DAY, 1, GETDATE())")
        Db.Pd.ExecuteQuery("INSERT MESSAGE (UTILISATEUR, MESSAGE, CREATEUR) SELECT USER, 'Bonjour', 'alice'")
        Dim P As Polymorphes = GlobalFunctions.Pols
        ' Calls a private click handler with no sender and empty event args, as a click would.
        Dim Click = Sub(O As Object, Name As String) O.GetType.GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(O, {Nothing, EventArgs.Empty})
        Click(P, "TSColor_Click")
        ' USER gives dbo in this database, and exactly one row must show.
        Assert.Equal("dbo", P.CurrentPol.CurrentDt.Rows.Cast(Of DataRow).Single()("UTILISATEUR"))
        Click(P, "Btn_Shared_Click")
        Assert.Equal("TIERS_SUIVI_RAPPEL", P.CurrentPol.Id)
        ' Of the two reminders only one is listed.
        Assert.Single(P.CurrentPol.CurrentDt.Rows)
        ' A notification for a message from alice; clicking its label must open the message in
        ' Pols.
        Using N As New PolyNotif With {.User = "alice", .PolsArgs = ""}
            Click(N, "Lbl_Click")
        End Using
        Assert.Equal("Bonjour", P.CurrentPol.CurrentDr("MESSAGE"))
    End Sub

    <Fact>
    Public Sub BarcodeScanRunsTheProcedure()
        Db.Pd.ExecuteQuery("CREATE TABLE SCAN_TEST (CB NVARCHAR(50))")
        ' The procedure stores the code and returns the line the scan screen shows.
        Db.Pd.ExecuteQuery("CREATE PROCEDURE Flash_Test @CB NVARCHAR(50) AS BEGIN INSERT SCAN_TEST (CB) VALUES (@CB); SELECT 'Lu : ' + @CB END")
        Dim F As New FlashCB(FlashCB.TypeFlash.CbOnly) With {.ExecProcedure = "Flash_Test", .ControlFunction = "", .RefreshAllData = "false"}
        F.Txt_CB.Text = "3012345678901"
        ' Enter in the code box, sent to the private KeyUp handler, triggers the procedure call.
        GetType(FlashCB).GetMethod("Txt_CB_KeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, {F.Txt_CB, New Windows.Forms.KeyEventArgs(Windows.Forms.Keys.Enter)})
        Assert.Equal("Lu : 3012345678901", F.Lbl_Infos.Text)
        ' One row proves the procedure ran once for this code.
        Assert.Equal(1, CInt(Db.Pd.GetDataScalar("SELECT COUNT(*) FROM SCAN_TEST WHERE CB = '3012345678901'")))
    End Sub

    ' Opens view Articles on one article through a "Polymorphe" step saved by its editor.
    Private Function OpenArticle(Article As String) As Polymorphes
        ' The article code is pasted into the SQL as is, so codes passed here hold no quotes.
        Db.Pd.ExecuteQuery("INSERT ARTICLE (ARTICLE, DESIGNATION) VALUES ('" & Article & "', 'Article " & Article & "')")
        ' Deleted first because several tests call this and the database keeps the view from the
        ' previous one.
        Db.Pd.ExecuteQuery("DELETE POLYMORPHE3 WHERE ID = 'Articles'")
        Db.Pd.ExecuteQuery("INSERT POLYMORPHE3 (ID, XML) VALUES ('Articles', '<polymorphe><head><sql>SELECT ARTICLE, DESIGNATION FROM ARTICLE</sql><tablemain>ARTICLE</tablemain><primarykey>ARTICLE</primarykey></head><polygrid><columns><column field=""{ARTICLE}"" title=""Article""/><column field=""{DESIGNATION}"" title=""Désignation""/></columns></polygrid><polyrows /></polymorphe>')")
        Dim Dr As DataRow = ActionRow("Polymorphe")
        Dim Ed As New ActionPolymorphe
        Ed.LoadData(Dr, Nothing)
        Ed.Pg.CurrentDr("POLYMORPHEID") = "Articles"
        ' The filter narrows the view to this one article, which the Single in
        ' PolymorpheActionOpensTheView depends on.
        Ed.Pg.CurrentDr("FILTER") = "ARTICLE = '" & Article & "'"
        Save(Ed)
        Return Run(Dr)
    End Function

    ' "Insérer une ligne" on a form with no cell: a row with an empty cell, and the new row below it.
    <Fact>
    Public Sub FormDesignInsertsARowWithoutACurrentCell()
        Dim Main As Polymorphes = OpenArticle("CHEVILLE")
        Main.CurrentPolyGrid = Main.CurrentPol.Un
        ' The insert must work with no current cell; the handler is private, so reflection calls
        ' it with the menu item as sender.
        Main.CurrentPolyGrid.CurrentCell = Nothing
        GetType(Polymorphes).GetMethod("Cmnu_InsBottom_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, {Main.Cmnu_InsBottom, EventArgs.Empty})
        ' Two row nodes must follow the insert.
        Assert.Equal(2, Main.CurrentPol.Un.Xml.SelectNodes("row").Count)
    End Sub

    <Fact>
    Public Sub PolymorpheActionOpensTheView()
        Dim P As Polymorphes = OpenArticle("ECROU")
        Assert.Equal("Articles", P.CurrentPol.Id)
        ' Only ECROU passes the filter, so the view has a single row.
        Assert.Equal("Article ECROU", P.CurrentPol.CurrentDt.Rows.Cast(Of DataRow).Single()("DESIGNATION"))
    End Sub

    ' A "Polymorphe Secondaire" step saved through its editor: the screen PolymorpheId linked to the main screen on ARTICLE.
    Private Function SecondaryAction(Main As Polymorphes, PolymorpheId As String) As DataRow
        Dim Dr As DataRow = ActionRow("Polymorphe Secondaire")
        ' Starts as ¥ with no parameters after it.
        Dr("PARAMETERS") = "¥"
        Dim Ed As New ActionPolymorpheSec
        ' Given the main screen's current grid, which the link row refers to.
        Ed.LoadData(Dr, Main.CurrentPolyGrid)
        Ed.Pg.CurrentDr("POLYMORPHEID") = PolymorpheId
        ' One link row pairing ARTICLE with ARTICLE.
        Ed.PgLink.CurrentDt.Rows.Add("ARTICLE", "ARTICLE")
        Save(Ed)
        Return Dr
    End Function

    <Fact>
    Public Sub SecondaryPolymorpheOpensTheLinkedRows()
        Dim Main As Polymorphes = OpenArticle("RONDELLE")
        Db.Pd.ExecuteQuery("CREATE TABLE TARIF_TEST (ID INT PRIMARY KEY, ARTICLE NVARCHAR(50), PRIX DECIMAL(18,2))")
        ' RONDELLE costs 0.5 and another article 9; the link on ARTICLE must keep only the
        ' RONDELLE row.
        Db.Pd.ExecuteQuery("INSERT TARIF_TEST VALUES (1, 'RONDELLE', 0.5), (2, 'AUTRE', 9)")
        Db.Pd.ExecuteQuery("INSERT POLYMORPHE3 (ID, XML) VALUES ('Tarifs', '<polymorphe><head><sql>SELECT ID, ARTICLE, PRIX FROM TARIF_TEST</sql><tablemain>TARIF_TEST</tablemain><primarykey>ID</primarykey></head><polygrid><columns><column field=""{ARTICLE}""/><column field=""{PRIX}""/></columns></polygrid><polyrows /></polymorphe>')")
        Dim Dr As DataRow = SecondaryAction(Main, "Tarifs")
        Dim P As Polymorphes = Run(Dr)
        ' Save wrote the link as ARTICLE¶ARTICLE into the parameters.
        Assert.Contains("ARTICLE¶ARTICLE", Dr("PARAMETERS"))
        Assert.Equal("Tarifs", P.CurrentPol.Id)
        ' 0.5D because PRIX is DECIMAL and comes back as Decimal.
        Assert.Equal(0.5D, P.CurrentPol.CurrentDt.Rows.Cast(Of DataRow).Single()("PRIX"))
    End Sub

    <Fact>
    Public Sub SecondaryPolymorpheNeedsACurrentRow()
        Dim Main As Polymorphes = OpenArticle("GOUPILLE")
        Dim Dr As DataRow = SecondaryAction(Main, "Articles")
        ' No current row in the main grid, so there is nothing to link to.
        Main.CurrentPolyGrid.CurrentDr = Nothing
        Dim Before As Polymorphe = Main.CurrentPol
        Run(Dr)
        ' Same object: the run opened no new screen.
        Assert.Same(Before, Main.CurrentPol)
    End Sub

    <Fact>
    Public Sub GedStoresAndListsAFile()
        Db.Pd.ExecuteQuery("DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE = 'Chemin_GED'")
        ' GED root under the test folder; files go below it by table and key.
        Db.Pd.ExecuteQuery("INSERT SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) VALUES ('Chemin_GED', '" & IO.Path.Combine(Db.Folder, "ged") & "')")
        OpenArticle("CLOU")
        Dim Doc As String = IO.Path.Combine(Db.Folder, "plan.txt")
        IO.File.WriteAllText(Doc, "plan")
        Dim G As New GED
        G.LoadData(True)
        ' Drops one file with Copy as both the allowed and the chosen effect; it must land in
        ' ged/ARTICLE/CLOU, CLOU being the current article.
        G.DragDropEvent(New Windows.Forms.DragEventArgs(New Windows.Forms.DataObject(Windows.Forms.DataFormats.FileDrop, {Doc}), 0, 0, 0, Windows.Forms.DragDropEffects.Copy, Windows.Forms.DragDropEffects.Copy))
        Assert.True(IO.File.Exists(IO.Path.Combine(Db.Folder, "ged", "ARTICLE", "CLOU", "plan.txt")))
        ' Listed by its name without extension.
        Assert.Contains("plan", G.Dt.Rows.Cast(Of DataRow).Select(Function(r) r("NOM").ToString))
        ' Outlook items on the clipboard: a paste saves the mail selected in Outlook.
        Dim Mail As Object = CreateObject("Outlook.Application", "").CreateItem(0)
        Mail.Subject = "Devis CLOU"
        CreateObject("Outlook.Application", "").ActiveExplorer.Selection.Add(Mail)
        ' The FileGroupDescriptor format on the clipboard sends the paste down the Outlook path;
        ' the mail saved is the one in the selection, named from its subject with .msg.
        Windows.Forms.Clipboard.SetData("FileGroupDescriptor", New IO.MemoryStream(New Byte(511) {}))
        Try
            G.Pg_GedPaste()
        Finally
            ' Selection cleared even on failure so the mail does not show up in later pastes.
            CreateObject("Outlook.Application", "").ActiveExplorer.Selection.Clear()
        End Try
        Assert.True(IO.File.Exists(IO.Path.Combine(Db.Folder, "ged", "ARTICLE", "CLOU", "Devis CLOU.msg")))
        G.Dispose()
    End Sub

    ' A file of the GED: a click on its name opens it (xdg-open, here a script first in PATH that writes down its argument), then "Renommer" renames it.
    <Fact>
    Public Sub GedFileIsOpenedAndRenamed()
        Db.Pd.ExecuteQuery("DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE = 'Chemin_GED'")
        ' GED Intégrée set to true, so the toolbar button opens the GED kept in
        ' GlobalFunctions._GED.
        Db.Pd.ExecuteQuery("INSERT SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) VALUES ('Chemin_GED', '" & IO.Path.Combine(Db.Folder, "ged") & "'), ('GED Intégrée', 'true')")
        Dim Main As Polymorphes = OpenArticle("BOULON")
        Dim Dir As String = IO.Path.Combine(Db.Folder, "ged", "ARTICLE", "BOULON")
        IO.Directory.CreateDirectory(Dir)
        IO.File.WriteAllText(IO.Path.Combine(Dir, "devis.txt"), "devis")
        Dim Opened As String = IO.Path.Combine(Db.Folder, "opened.txt"), OldPath As String = FakeXdgOpen(Opened)
        Main.CurrentPolyGrid.TSGed.PerformClick()
        Dim G As GED = GlobalFunctions._GED
        Try
            Dim Cell As PolyCell = GlobalPolymorphe.GetCellByRowColum(G.Pg, 0, 1)
            ' Click point 5 px inside the cell of row 0, column 1, shifted by the row header's
            ' width when it is shown.
            Dim P As New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, Cell.Left + If(G.Pg.ViewRowHeader, GlobalPolymorphe.DefaultRowHeaderWidth, 0) + 5, Cell.Top + 5, 0)
            For Each M In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
                ' Move, down and up go through Control's protected handlers in the order a real
                ' click raises them.
                GetType(Windows.Forms.Control).GetMethod(M, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(G.Pg, {P})
            Next
            Assert.Equal(IO.Path.Combine(Dir, "devis.txt"), ReadWhenWritten(Opened))
            G.Pg.TSGed_Rename.PerformClick()
            G.Pg.Txt.Text = "facture"
            ' Validating with no event args commits the new name; the extension is kept, so
            ' devis.txt becomes facture.txt and is the only file left.
            GlobalPolymorphe.Txt_Validating(G.Pg.Txt, Nothing)
            Assert.Equal({IO.Path.Combine(Dir, "facture.txt")}, IO.Directory.GetFiles(Dir))
        Finally
            ' PATH restored and the GED closed even when an assertion fails.
            Environment.SetEnvironmentVariable("PATH", OldPath)
            G.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ConfiguratorSavesTheAnswers()
        Db.Pd.ExecuteQuery("INSERT ARTICLE (ARTICLE, DESIGNATION) VALUES ('PORTE', 'Porte sur mesure')")
        Db.Pd.ExecuteQuery("INSERT BESOIN (COMPOSANT, METRE) VALUES ('PORTE', 1)")
        Dim IdBesoin As Integer = CInt(Db.Pd.GetDataScalar("SELECT MAX(ID) FROM BESOIN"))
        ' Four questions: Vitrée and Poignée in group Aspect, Largeur and Couleur in Cotes;
        ' Poignée's VISIBLE is 0 and Couleur is a SQL list. As the test uses them, rows 0 and 3
        ' are the group headers and rows 1, 2, 4 and 5 the questions in that order.
        Db.Pd.ExecuteQuery("INSERT ARTICLE_CONFIGURABLE (ARTICLE, VARIABLE, GROUPE, ORDRE, TYPE, DEFAUT, VISIBLE) VALUES ('PORTE', 'Vitrée', 'Aspect', 1, 'Choix', 'oui', NULL), ('PORTE', 'Poignée', 'Aspect', 2, 'Texte', NULL, '0'), ('PORTE', 'Largeur', 'Cotes', 3, 'Texte', NULL, '1'), ('PORTE', 'Couleur', 'Cotes', 4, 'Liste SQL', NULL, '1')")
        Db.Pd.ExecuteQuery("UPDATE ARTICLE_CONFIGURABLE SET VALEUR = 'SELECT ''Rouge'' Code' WHERE VARIABLE = 'Couleur'")
        ' With this parameter the last assert finds the answers in ARTICLE_CONFIGURE under the new
        ' code.
        Db.Pd.ExecuteQuery("INSERT SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) VALUES ('Config_MAJ_Article_Configure', 'True')")
        ' One answer line per question for the need, still without values.
        Db.Pd.ExecuteQuery("INSERT LG_GLOBALE_CONFIGURE (ID_BESOIN, VARIABLE, ID_CONFIGURABLE) SELECT " & IdBesoin & ", VARIABLE, ID FROM ARTICLE_CONFIGURABLE WHERE ARTICLE = 'PORTE'")
        Dim F As New Configurateur
        F.Loaddata(Guid.Empty, IdBesoin, "BESOIN")
        F.Show()
        ' Column 2 of Vitrée's row holds the text saved as COMMENTAIRE.
        F.Dg.Rows(1).Cells(2).Value = "Verre dépoli"
        ' Raises the private cell-click handler at a column, a row and an X inside the cell, Y
        ' being 2.
        Dim Click = Sub(Column As Integer, Row As Integer, X As Integer) GetType(Configurateur).GetMethod("Dg_CellMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, {F.Dg, New Windows.Forms.DataGridViewCellMouseEventArgs(Column, Row, X, 2, New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))})
        ' The icon of a SQL list opens its picker, whose choice becomes the answer.
        F.Dg.CurrentCell = F.Dg.Rows(5).Cells(0)
        Using CloseWhenShown(Of PolyList)(Sub(L) L.ShowFirstRecord())
            ' X at the column width minus 2 falls on the icon at the cell's right edge.
            Click(0, 5, F.Dg.Columns(0).Width - 2)
        End Using
        ' The list's SQL gives one row, Rouge, which ShowFirstRecord picks.
        Assert.Equal("Rouge", F.Dg.Rows(5).Cells(0).Value)
        ' The "Aspect" group, collapsed by a click on its header's icon, keeps its answers.
        Dim Rect As Rectangle = F.Dg.GetCellDisplayRectangle(1, 0, True)
        ' Rect is the header cell of row 0, column 1; its width minus 2 hits the icon.
        Dim ClickHeaderIcon = Sub(Row As Integer) Click(1, Row, Rect.Width - 2)
        ' Cotes is collapsed first, then Aspect.
        ClickHeaderIcon(3)
        ClickHeaderIcon(0)
        Assert.False(F.Dg.Rows(1).Visible)
        ' Expanded again, the group keeps hidden the question whose VISIBLE formula is false, and the collapsed "Cotes" stays so.
        ClickHeaderIcon(0)
        Assert.True(F.Dg.Rows(1).Visible)
        Assert.False(F.Dg.Rows(2).Visible)
        Assert.False(F.Dg.Rows(4).Visible)
        ' Aspect collapsed again before OK, so Vitrée's answers are saved from a hidden row.
        ClickHeaderIcon(0)
        ' A new article code goes to the requirement, and the answers to the new article.
        F.Txtarticle.Text = "PORTE-V"
        F.BtnOk.PerformClick()
        F.Close()
        Dim Dt As DataTable = Db.Pd.GetDataQuery("SELECT VALEUR, COMMENTAIRE FROM LG_GLOBALE_CONFIGURE WHERE VARIABLE = 'Vitrée' AND ID_BESOIN = " & IdBesoin)
        ' Vitrée's default oui is stored as True.
        Assert.Equal("True", Dt.Rows(0)("VALEUR"))
        Assert.Equal("Verre dépoli", Dt.Rows(0)("COMMENTAIRE"))
        ' The new code replaced the need's component.
        Assert.Equal("PORTE-V", Db.Pd.GetDataScalar("SELECT COMPOSANT FROM BESOIN WHERE ID = " & IdBesoin))
        Assert.Equal("Rouge", Db.Pd.GetDataScalar("SELECT VALEUR FROM ARTICLE_CONFIGURE WHERE ARTICLE = 'PORTE-V' AND VARIABLE = 'Couleur'"))
    End Sub

    <Fact>
    Public Sub ConfiguratorSubQuestionsFollowTheirParent()
        Db.Pd.ExecuteQuery("INSERT ARTICLE (ARTICLE, DESIGNATION) VALUES ('CHASSIS', 'Châssis'), ('P100', 'Poste 100'), ('P200', 'Poste 200')")
        Db.Pd.ExecuteQuery("INSERT BESOIN (COMPOSANT, METRE) VALUES ('CHASSIS', 1)")
        Dim IdBesoin As Integer = CInt(Db.Pd.GetDataScalar("SELECT MAX(ID) FROM BESOIN"))
        Db.Pd.ExecuteQuery("INSERT ARTICLE_CONFIGURABLE (ARTICLE, VARIABLE, GROUPE, ORDRE, TYPE) VALUES ('CHASSIS', 'POSTE', 'Cotes', 1, 'Texte'), ('P100', 'LONG', 'Cotes', 2, 'Texte'), ('P200', 'LARG', 'Cotes', 2, 'Texte')")
        ' POSTE answered P100, whose own question LONG is stored as POSTE\LONG = 150, parent and
        ' child joined by a backslash.
        Db.Pd.ExecuteQuery("INSERT LG_GLOBALE_CONFIGURE (ID_BESOIN, VARIABLE, VALEUR, ID_CONFIGURABLE) SELECT " & IdBesoin & ", 'POSTE', 'P100', ID FROM ARTICLE_CONFIGURABLE WHERE ARTICLE = 'CHASSIS'")
        Db.Pd.ExecuteQuery("INSERT LG_GLOBALE_CONFIGURE (ID_BESOIN, VARIABLE, VALEUR, ID_CONFIGURABLE) SELECT " & IdBesoin & ", 'POSTE\LONG', '150', ID FROM ARTICLE_CONFIGURABLE WHERE ARTICLE = 'P100'")
        Dim F As New Configurateur
        F.Loaddata(Guid.Empty, IdBesoin, "BESOIN")
        F.Show()
        ' Leaving the parent cell unchanged, its edit box hands the same text over in another string.
        F.Dg.CurrentCell = F.Dg.Rows(1).Cells(0)
        ' Same text P100 in a separate string instance; the answer must count as unchanged, so the
        ' sub-question in row 2 keeps 150.
        F.ValueValidate(F.Dg.Rows(1).Tag, New String("P100".ToCharArray))
        Assert.Equal("150", F.Dg.Rows(2).Cells(0).Value)
        ' Another answer brings its own sub-questions in place of the old ones, saved with the need.
        F.ValueValidate(F.Dg.Rows(1).Tag, "P200")
        F.BtnOk.PerformClick()
        F.Close()
        ' Ordered: POSTE then POSTE\LARG, with POSTE\LONG gone.
        Assert.Equal("POSTE,POSTE\LARG", String.Join(",", Db.Pd.GetDataQuery("SELECT VARIABLE FROM LG_GLOBALE_CONFIGURE WHERE ID_BESOIN = " & IdBesoin & " ORDER BY VARIABLE").Rows.Cast(Of DataRow).Select(Function(r) r(0))))
    End Sub

    <Fact>
    Public Sub StandardFunctionCreatesAnOutlookAppointment()
        Dim Dr As DataRow = ActionRow("Fonction Standard")
        ' Eleven values become parameters P0 to P10, as in P0¶String¶14/12/2026 10:00, joined by
        ' ¦.
        Dr("PARAMETERS") = "Outlook_CreateAppointment¥" & String.Join("¦", {"14/12/2026 10:00", "14/12/2026 11:00", "False", "60", "Visite chantier", "1", "Lyon", "", "Relevé des cotes", "False", ""}.Select(Function(v, i) "P" & i & "¶String¶" & v))
        Run(Dr)
        ' The constructor pointed the Outlook folder at Db.Folder/outlook; exactly one file must
        ' be written anywhere below it.
        Dim Saved As String = IO.Directory.GetFiles(IO.Path.Combine(Db.Folder, "outlook"), "*", IO.SearchOption.AllDirectories).Single
        Assert.Contains("Visite chantier", IO.File.ReadAllText(Saved))
    End Sub

    <Fact>
    Public Sub StandardFunctionCreatesAnOutlookTask()
        ' A folder of its own, so the appointment test's file is not counted; the constructor sets
        ' the variable back for the next test.
        Environment.SetEnvironmentVariable("OUTLOOK_STUB_FOLDER", IO.Path.Combine(Db.Folder, "outlook-tache"))
        Dim Dr As DataRow = ActionRow("Fonction Standard")
        Dr("PARAMETERS") = "Outlook_CreateTask¥Companies¶String¶Menuiserie Dupont¦ContactNames¶String¶Paul Dupont¦Subject¶String¶Rappeler pour le devis"
        Run(Dr)
        ' Tasks go to a Tasks subfolder.
        Dim Saved As String = IO.Directory.GetFiles(IO.Path.Combine(Db.Folder, "outlook-tache", "Tasks")).Single
        Assert.Contains("Rappeler pour le devis", IO.File.ReadAllText(Saved))
        Assert.Contains("Menuiserie Dupont", IO.File.ReadAllText(Saved))
    End Sub

    <Fact>
    Public Sub StandardFunctionPostsTheQueryResult()
        Dim Prefix As String = Nothing
        ' Started before the run so the listener is ready; Prefix now holds its address.
        Dim Request = AnswerOnce("reçu", Prefix)
        Dim Shown As String = Nothing
        Dim Dr As DataRow = ActionRow("Fonction Standard")
        ' The query's result goes as the body, the Url is built on the prefix, and the token
        ' becomes the Bearer value.
        Dr("PARAMETERS") = "API_Post¥SQL¶String¶SELECT 'commande 42'¦Url¶String¶" & Prefix & "commandes¦AccessToken¶String¶jeton-7"
        Using CloseWhenShown(Of PolyMsg)(Sub(F) Shown = F.TxtMessage.Text)
            Run(Dr)
        End Using
        ' At most 5 s for the request, then the exact method, header and body.
        Assert.True(Request.Wait(5000))
        Assert.Equal("POST Bearer jeton-7 commande 42", Request.Result)
        ' The server's answer is shown in a PolyMsg, read and closed by the timer.
        Assert.Equal("reçu", Shown)
    End Sub

    <Fact>
    Public Sub StandardFunctionUpdatesTheRatesFromTheParameterAddress()
        Dim Prefix As String = Nothing
        ' A daily-rates document in the ECB format carrying USD and GBP only.
        Dim Request = AnswerOnce("<?xml version=""1.0"" encoding=""UTF-8""?><gesmes:Envelope xmlns:gesmes=""http://www.gesmes.org/xml/2002-08-01"" xmlns=""http://www.ecb.int/vocabulary/2002-08-01/eurofxref""><gesmes:subject>Reference rates</gesmes:subject><gesmes:Sender><gesmes:name>European Central Bank</gesmes:name></gesmes:Sender><Cube><Cube time=""2026-12-14""><Cube currency=""USD"" rate=""1.0812""/><Cube currency=""GBP"" rate=""0.8465""/></Cube></Cube></gesmes:Envelope>", Prefix)
        Db.Pd.ExecuteQuery("DELETE DEVISE; DELETE SYS_PARAMETRE WHERE SYS_PARAMETRE = 'Adresse Cours Devises'")
        Db.Pd.ExecuteQuery("INSERT DEVISE (DEVISE, TAUX) VALUES ('USD', 1), ('GBP', 1), ('CHF', 1)")
        ' The rates address points at the local listener.
        Db.Pd.ExecuteQuery("INSERT SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) VALUES ('Adresse Cours Devises', '" & Prefix & "eurofxref-daily.xml')")
        Dim Dr As DataRow = ActionRow("Fonction Standard")
        Dr("PARAMETERS") = "UpdateDevise¥"
        Run(Dr)
        Assert.StartsWith("GET", Request.Result)
        Dim Dt As DataTable = Db.Pd.GetDataQuery("SELECT DEVISE, TAUX FROM DEVISE ORDER BY DEVISE")
        ' USD and GBP take the feed's rates, while CHF, absent from it, keeps 1; 0.#### drops
        ' trailing zeros, so 1 prints as 1.
        Assert.Equal({"CHF 1", "GBP 0.8465", "USD 1.0812"}, Dt.Rows.Cast(Of DataRow).Select(Function(r) r("DEVISE") & " " & CDec(r("TAUX")).ToString("0.####", Globalization.CultureInfo.InvariantCulture)).ToArray)
    End Sub

    <Fact>
    Public Sub ConfiguratorOpensForTheCurrentBesoinRow()
        Db.Pd.ExecuteQuery("INSERT ARTICLE (ARTICLE, DESIGNATION) VALUES ('FENETRE', 'Fenêtre sur mesure')")
        Db.Pd.ExecuteQuery("INSERT BESOIN (COMPOSANT, METRE) VALUES ('FENETRE', 1)")
        Dim IdBesoin As Integer = CInt(Db.Pd.GetDataScalar("SELECT MAX(ID) FROM BESOIN"))
        ' A view on just the new need, opened first so its row is current when the Configurateur
        ' step runs.
        Db.Pd.ExecuteQuery("INSERT POLYMORPHE3 (ID, XML) VALUES ('Besoins', '<polymorphe><head><sql>SELECT ID, COMPOSANT FROM BESOIN WHERE ID = " & IdBesoin & "</sql><tablemain>BESOIN</tablemain><primarykey>ID</primarykey></head><polygrid><columns><column field=""{COMPOSANT}""/></columns></polygrid><polyrows /></polymorphe>')")
        Dim Dr As DataRow = ActionRow("Polymorphe")
        Dr("PARAMETERS") = "Besoins¶"
        Run(Dr)
        Dim Shown As String = Nothing
        Dr = ActionRow("Fonction Standard")
        Dr("PARAMETERS") = "Configurateur¥"
        Using CloseWhenShown(Of Configurateur)(Sub(F) Shown = F.Txtarticle.Text)
            Run(Dr)
        End Using
        ' The configurator opened on that need's component.
        Assert.Equal("FENETRE", Shown)
    End Sub

    <Fact>
    Public Sub InactiveStepIsSkippedAndQuitConditionStopsTheList()
        Dim F As String = IO.Path.Combine(Db.Folder, "inactif.txt")
        Dim Dr As DataRow = ActionRow("Requête")
        ' Step parameters as SQL¶type¶¶file; all three steps write to the same file.
        Dr("PARAMETERS") = "SELECT 1 X¶Fichier texte¶¶" & F
        Dr("INACTIF") = True
        ' The fourth value, SELECT 'QUIT', stops the list at this step before it writes, so
        ' neither it nor the third step runs.
        Dr.Table.Rows.Add("Requête", Guid.NewGuid.ToString, "SELECT 2 X¶Fichier texte¶¶" & F, "SELECT 'QUIT'")
        Dr.Table.Rows.Add("Requête", Guid.NewGuid.ToString, "SELECT 3 X¶Fichier texte¶¶" & F)
        Run(Dr)
        ' No file at all: none of the three steps wrote.
        Assert.False(IO.File.Exists(F))
    End Sub

    <Fact>
    Public Sub HyperlinkOpensTheTargetGivenByItsQuery()
        Dim Marker As String = IO.Path.Combine(Db.Folder, "ouvert.txt")
        Dim Script As String = IO.Path.Combine(Db.Folder, "ouvrir.sh")
        ' The script leaves a marker file when it runs.
        IO.File.WriteAllText(Script, "#!/bin/sh" & vbLf & "echo ok > '" & Marker & "'" & vbLf)
        Process.Start("chmod", "+x """ & Script & """").WaitForExit()
        Dim Dr As DataRow = ActionRow("Lien Hypertexte")
        Dim Ed As New ActionHyperlink
        Ed.LoadData(Dr, Nothing)
        ' The target comes from this query's result, the script path.
        Ed.Txt_Name.Text = "SELECT '" & Script & "'"
        Run(Dr)
        ' Waits up to 10 s, since the target runs in another process.
        Dim Until As Date = Now.AddSeconds(10)
        While Not IO.File.Exists(Marker) AndAlso Now < Until
            Threading.Thread.Sleep(100)
        End While
        Assert.True(IO.File.Exists(Marker))
    End Sub

    <Fact>
    Public Sub MenuEditorHostsTheStepEditorAndWritesTheActionList()
        Dim Doc As New XmlDocument
        Doc.LoadXml("<menu/>")
        Dim F As New PolyAction
        ' LoadData on an empty menu element; Apply writes into that element.
        F.LoadData("Ventes", Doc.DocumentElement, Nothing)
        F.DtAction.Rows(0)("TITLE") = "Calcul des prix"
        Dim Step1 As DataRow = F.DtActionList.Rows.Add("Fonction Personnalisée")
        F.Pg_ActionList.CurrentDr = Step1
        ' Entering the new step's cell makes the form host that step's editor, an ActionPerso, as
        ' the first control of Pnl.
        GetType(PolyAction).GetMethod("Pg_ActionList_EnterCell", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, {F.Pg_ActionList, Nothing})
        CType(F.Pnl.Controls(0), ActionPerso).Txt_Name.Text = "CalculPrix"
        F.Show()
        ' Shown first so PerformClick works; Apply writes params and actionlist, each under a
        ' DocumentElement node.
        F.BtnApply.PerformClick()
        Assert.Equal("Calcul des prix", Doc.SelectSingleNode("menu/params/DocumentElement/actionparams/TITLE").InnerText)
        Assert.Equal("CalculPrix", Doc.SelectSingleNode("menu/actionlist/DocumentElement/actionlist/PARAMETERS").InnerText)
        F.Close()
    End Sub
End Class
