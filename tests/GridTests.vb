Imports System.Windows.Forms
Imports System.Xml
Imports Sequoia_PX_NET
Imports SQPZFunctions.Appli

' The PolyGrid control and the GlobalPolymorphe module on a table held in memory.
<Collection("Database")>
Public Class GridTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own instance, so each one builds a fresh 900 by 500 form to host the
    ''' grid, and Dispose removes it after the test.
    ''' </summary>
    Private ReadOnly Frm As New Form With {.Width = 900, .Height = 500}
    ''' <summary>
    ''' Docked to fill, the grid takes the form's whole client area, which the paint and export
    ''' tests draw from.
    ''' </summary>
    Private ReadOnly Pg As New PolyGrid With {.Dock = DockStyle.Fill}

    ''' <summary>
    ''' Pols and StInfos are shared globals that outlive a test instance, so they are only created
    ''' while still Nothing and are then reused. The grid is added and the form shown before
    ''' LoadData, so the data goes into a visible grid.
    ''' </summary>
    Public Sub New()
        If GlobalFunctions.Pols Is Nothing Then GlobalFunctions.Pols = New Polymorphes
        If GlobalFunctions.StInfos Is Nothing Then GlobalFunctions.StInfos = New ToolStripStatusLabel
        Frm.Controls.Add(Pg)
        Frm.Show()
        Pg.LoadData(Layout(), Articles(), True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the form also disposes the grid it holds as a child control.
        Frm.Dispose()
    End Sub

    ''' <summary>
    ''' Three rows with quantities 10, 5 and 20 and prices 1.5, 0.25 and 2.0. The sort, filter and
    ''' total tests count on these exact values.
    ''' </summary>
    Private Shared Function Articles() As DataTable
        Dim Dt As New DataTable("ARTICLE")
        Dt.Columns.Add("ARTICLE", GetType(String))
        Dt.Columns.Add("QTE", GetType(Int16))
        Dt.Columns.Add("PRIX", GetType(Double))
        Dt.Columns.Add("LIVRAISON", GetType(Date))
        Dt.Columns.Add("ACTIF", GetType(Boolean))
        Dt.Rows.Add("Vis", 10, 1.5, New Date(2026, 3, 2, 10, 30, 0), True)
        Dt.Rows.Add("Clou", 5, 0.25, New Date(2026, 12, 31), False)
        Dt.Rows.Add("Boulon", 20, 2.0, New Date(2026, 12, 31, 8, 0, 0), True)
        ' Marks the rows as Unchanged, so the grid starts from a table with no pending additions.
        Dt.AcceptChanges()
        Return Dt
    End Function

    Private Shared Function Layout() As XElement
        ' Column order here fixes the indexes the tests use: 0 is ARTICLE, 1 is QTE, 2 is PRIX, 3
        ' is LIVRAISON and 4 is ACTIF.
        Return <polygrid><columns>
                   <column field="{ARTICLE}" title="Article" width="200"/>
                   <column field="{QTE}" title="Quantité" width="100"/>
                   <column field="{PRIX}" title="Prix" width="100"/>
                   <column field="{LIVRAISON}" title="Livraison" width="100"/>
                   <column field="{ACTIF}" title="Actif" width="50"/>
               </columns></polygrid>
    End Function

    ''' <summary>
    ''' The grid keeps its current cell and its current row apart, so both are set. Row is a
    ''' position in the binding source, which means the displayed order after any sort or filter,
    ''' not the table's order.
    ''' </summary>
    Private Sub GoTo_(Row As Integer, Column As Integer)
        Pg.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Pg, Row, Column)
        Pg.CurrentDr = Pg.Bs(Row).Row
    End Sub

    <Fact>
    Public Sub LoadData_FromXeltLayout()
        ' The pivot definition table gets one row, so the grid built from the stored xPivot layout
        ' shows one row, with the columns that layout names.
        Dim Dt As DataTable = TablesDefinition.GetPivot
        Dt.Rows.Add("QTE", "Quantité", "ARTICLE")
        Pg.LoadData(App.Xelt("xPivot"), Dt)
        Assert.Equal(1, Pg.Bs.Count)
        Assert.Equal({"CHAMP", "DESCRIPTION", "SOURCE"}, Pg.Columns.Select(Function(c) c.FieldNameWithoutAccodance).ToArray)
        Assert.Equal("Champ", Pg.Columns(0).Title)
        ' After loading, the current cell sits on the first row.
        Assert.Equal(0, Pg.CurrentCell.Row)
    End Sub

    <Fact>
    Public Sub KeyTyped_OpensTheCellWithItsCharacter()
        GoTo_(1, 0)
        ' The key first goes through CmdKey, as the message loop would send it. OnKeyPress is
        ' protected, so reflection delivers the character that should open row 1, column 0 with
        ' "b" as its text.
        Pg.CmdKey(New Message, Keys.B)
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Pg, {New KeyPressEventArgs("b"c)})
        Assert.Equal("b", Pg.Txt.Text)
    End Sub

    <Fact>
    Public Sub Sort_SetsBindingSort()
        ' DgOrder sorts on the column recorded as clicked, here index 1, QTE.
        Pg.ColumnHeaderClick = Pg.Columns(1)
        GlobalPolymorphe.DgOrder(Pg, "DESC")
        Assert.Equal("QTE DESC", Pg.Bs.Sort)
        ' Descending on the quantities 10, 5 and 20 puts Boulon's 20 first.
        Assert.Equal("Boulon", Pg.Bs(0)("ARTICLE"))
    End Sub

    <Fact>
    Public Sub ComplexFilter_EtGivesAnd()
        ' Each row of the complex filter is a connector, an operator and a value.
        Dim Cf As DataTable = TablesDefinition.GetComplexFilter
        Cf.TableName = "COMPLEX_FILTER"
        ' QTE above 4 and below 15 keeps 10 and 5 and drops 20, giving 2 rows. If the two
        ' conditions were joined with Or, all 3 rows would pass.
        Cf.Rows.Add("Ou", "supérieur à", "4")
        Cf.Rows.Add("Et", "inférieur à", "15")
        Pg.CurrentFilter.Add("QTE", Cf)
        ' GetFilter turns CurrentFilter into a filter expression, and SetFilter applies that
        ' expression to the binding source.
        GlobalPolymorphe.SetFilter(Pg, GlobalPolymorphe.GetFilter(Pg))
        Assert.Equal(2, Pg.Bs.Count)
        ' "Est nul" on text takes empty text as well as null.
        Pg.CurrentDt.Rows.Add("", 1, 1.0, New Date(2026, 1, 1), True)
        ' The table now has five rows, and only these two, one empty and one null, have no article
        ' text.
        Pg.CurrentDt.Rows.Add(DBNull.Value, 2, 1.0, New Date(2026, 1, 1), True)
        Pg.CurrentFilter.Clear()
        ' The same DataTable object is reused, so its rows are cleared before the new condition
        ' goes in and it is registered again under ARTICLE.
        Cf.Rows.Clear()
        Cf.Rows.Add("Et", "Est nul", "")
        Pg.CurrentFilter.Add("ARTICLE", Cf)
        GlobalPolymorphe.SetFilter(Pg, GlobalPolymorphe.GetFilter(Pg))
        Assert.Equal(2, Pg.Bs.Count)
    End Sub

    <Fact>
    Public Sub FilterBar_OperatorsPerColumnType()
        ' A date alone covers the whole day: Clou at midnight and Boulon at 8:00 both match, while
        ' Vis, on another day, does not. That leaves 2 rows.
        Pg.CurrentFilter.Add("LIVRAISON", "31/12/2026")
        GlobalPolymorphe.SetFilter(Pg, GlobalPolymorphe.GetFilter(Pg))
        Assert.Equal(2, Pg.Bs.Count)
        ' An exact hour of 23:00 runs up to midnight of the next day.
        Pg.CurrentDt.Rows.Add("Ecrou", 1, 1.0, New Date(2026, 12, 31, 23, 30, 0), True)
        ' With an hour given, only the row at 23:30 falls in the range, so the one row left is
        ' Ecrou.
        Pg.CurrentFilter("LIVRAISON") = "31/12/2026 23:00"
        GlobalPolymorphe.SetFilter(Pg, GlobalPolymorphe.GetFilter(Pg))
        Assert.Equal("Ecrou", Pg.Bs.Cast(Of DataRowView).Single()("ARTICLE"))
        ' Back to the whole day, which now holds Clou, Boulon and Ecrou.
        Pg.CurrentFilter("LIVRAISON") = "31/12/2026"
        ' Each column gets an operator typed as in the filter bar. Of the day's three rows,
        ' quantity at least 10 keeps only Boulon (20), whose price 2.0 is under 2.5 and which is
        ' active.
        Pg.CurrentFilter.Add("ARTICLE", "*o")
        Pg.CurrentFilter.Add("QTE", ">= 10")
        ' The comma typed as decimal separator must come out as a point in the expression, which
        ' the next asserts check.
        Pg.CurrentFilter.Add("PRIX", "<2,5")
        Pg.CurrentFilter.Add("ACTIF", "1")
        Dim F As String = GlobalPolymorphe.GetFilter(Pg)
        ' The column name is in brackets, with no space between the operator and its value.
        Assert.Contains("[QTE]>=10", F)
        Assert.Contains("[PRIX]<2.5", F)
        GlobalPolymorphe.SetFilter(Pg, F)
        Assert.Equal("Boulon", Pg.Bs.Cast(Of DataRowView).Single()("ARTICLE"))
    End Sub

    <Fact>
    Public Sub Paint_GroupHeadersAndGroupAllLine()
        ' The __GROUP__ columns sit beside FAMILLE and TYPE. Both rows share the same TYPE but
        ' differ on FAMILLE.
        Dim Dt As New DataTable("ARTICLE")
        Dt.Columns.Add("FAMILLE", GetType(String))
        Dt.Columns.Add("TYPE", GetType(String))
        Dt.Columns.Add("__GROUP__FAMILLE", GetType(String))
        Dt.Columns.Add("__GROUP__TYPE", GetType(String))
        Dt.Rows.Add("Visserie", "Acier")
        Dt.Rows.Add("Quincaillerie", "Acier")
        ' Only FAMILLE and TYPE are laid out as visible columns.
        Pg.LoadData(<polygrid><columns><column field="{FAMILLE}"/><column field="{TYPE}"/></columns></polygrid>, Dt, True)
        ' Drawing goes to an off-screen bitmap, so the test does not wait for a paint pass of the
        ' form.
        Using B As New Drawing.Bitmap(900, 500), G As Drawing.Graphics = Drawing.Graphics.FromImage(B)
            ' RefreshPolyGrid writes into each row the ____GROUP__DECAL value that the next
            ' asserts read.
            GlobalPolymorphe.RefreshPolyGrid(Pg, G, False)
            ' A new outer group draws the inner group's header again.
            Assert.True(CDbl(Pg.Bs(0)("____GROUP__DECAL")) > 0)
            ' Both rows carry the same offset: each starts a new FAMILLE group, so each also
            ' carries the TYPE header.
            Assert.Equal(Pg.Bs(0)("____GROUP__DECAL").ToString, Pg.Bs(1)("____GROUP__DECAL").ToString)
            ' A form with no current row, on a table with a __Group__All column, is drawn to its last row.
            Dt = Articles()
            Dt.Columns.Add("__Group__All", GetType(String))
            Pg.LoadData(Layout(), Dt, True)
            ' With IsGrid False, the data is drawn as a form rather than as a grid.
            Pg.IsGrid = False
            Pg.CurrentDr = Nothing
            ' LastVisibleRow is reset, so the assert can only pass if the refresh sets it.
            Pg.LastVisibleRow = -1
            GlobalPolymorphe.RefreshPolyGrid(Pg, G, False)
            ' The expected value is the RowIndex of the last laid-out column.
            Assert.Equal(Pg.Columns(Pg.Columns.Count - 1).RowIndex, Pg.LastVisibleRow)
        End Using
    End Sub

    ' Sorted on the merged column, the second "A" shown joins the first: its text is not drawn again.
    <Fact>
    Public Sub Paint_MergedCellFollowsTheDisplayedOrder()
        Dim Dt As New DataTable("ARTICLE")
        Dt.Columns.Add("FAMILLE", GetType(String))
        ' Three rows where the two A values are not neighbours in table order.
        Dt.Rows.Add("A") : Dt.Rows.Add("B") : Dt.Rows.Add("A")
        Pg.LoadData(<polygrid><columns><column field="{FAMILLE}" merge="true" width="200"/></columns></polygrid>, Dt, True)
        ' Sorting on FAMILLE gives A, A, B, so display row 1 is the second A and row 2 is B.
        Pg.Bs.Sort = "FAMILLE"
        ' Inked draws the cell of one display row into a white 300 by 40 bitmap. It reports
        ' whether any pixel darker than 0.4 brightness lies in the text area: from 4 pixels right
        ' of the column's left edge across 190 pixels, and from 4 to 25 pixels down.
        Dim Inked = Function(Row As Integer)
                        Using B As New Drawing.Bitmap(300, 40), G As Drawing.Graphics = Drawing.Graphics.FromImage(B)
                            G.Clear(Drawing.Color.White)
                            ' The row goes in both as the DataRow behind the view and as its
                            ' display index, so merging can compare it with the row shown above.
                            GlobalPolymorphe.DrawCell(Pg, G, Pg.Columns(0), CType(Pg.Bs(Row), DataRowView).Row, 0, 30, GlobalPolymorphe.DrawRowType.DrawCell, Row)
                            Return Enumerable.Range(Pg.Columns(0).Left + 4, 190).Any(Function(X) Enumerable.Range(4, 22).Any(Function(Y) B.GetPixel(X, Y).GetBrightness < 0.4))
                        End Using
                    End Function
        ' The second A has the same value as the row shown above it, so nothing is drawn.
        Assert.False(Inked(1))
        ' B differs from the A above it, so its text is drawn.
        Assert.True(Inked(2))
    End Sub

    ' A grid font that is bold by default gives bold cells, and no other style.
    <Fact>
    Public Sub GetFont_KeepsTheGridsDefaultStyle()
        Pg.DefaultPolygridFont = New Drawing.Font("Arial", 10, Drawing.FontStyle.Bold)
        ' Zoom 1 keeps the font at its own size, which leaves only the style under test.
        Pg.Zoom = 1
        ' A bare cell element carries no attributes of its own, so the style can only come from
        ' the grid's font.
        Assert.Equal(Drawing.FontStyle.Bold, CType(GlobalFunctions.GetFont(Pg, New XmlDocument().CreateElement("cell")), Drawing.Font).Style)
    End Sub

    ' Enter in a list whose selection is empty (calculation mode with no current cell) chooses nothing.
    <Fact>
    Public Sub PolyListEnter_WithNoSelectionChoosesNothing()
        ' Built with Nothing; the test uses only its inner grid.
        Using L As New PolyList(Nothing)
            ' With the zones cleared, there is nothing selected for Enter to choose.
            L.Pg.SelectedZones.Clear()
            ' OnKeyUp is protected, so reflection raises it on the list's grid.
            GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(L.Pg, {New KeyEventArgs(Keys.Enter)})
            Assert.NotEqual(DialogResult.OK, L.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub FilterPopup_Int16GetsNumericOperators()
        Using Pf As New PolyFilter
            ' QTE is an Int16 column of the shared table; given alone, it fills the popup with the
            ' operators for its type.
            Pf.LoadDataFilter(Pg.CurrentDt.Columns("QTE"), Nothing)
            Dim Condition As PolyCellStructure = Pf.Pg.Columns.Single(Function(c) c.FieldNameWithoutAccodance = "CONDITION")
            ' The operator column's choices come from the sql attribute of its list element: a
            ' LIST: value whose items are separated by semicolons.
            Assert.StartsWith("LIST:Egal à;Supérieur à", CType(Condition.Xml.SelectSingleNode("list"), XmlElement).GetAttribute("sql"))
        End Using
    End Sub

    <Fact>
    Public Sub Totals_OnInt16AndDouble()
        ' ViewTotal turns the totals on before they are computed.
        Pg.ViewTotal = True
        GlobalPolymorphe.CalculatePolygridTotal(Pg)
        ' 10 + 5 + 20 = 35 on QTE, compared as a Decimal.
        Assert.Equal(35D, Pg.Columns(1).TSum)
        ' 1.5 + 0.25 + 2.0 = 3.75 on PRIX.
        Assert.Equal(3.75D, Pg.Columns(2).TSum)
        ' The largest quantity is Boulon's 20.
        Assert.Equal(20D, Pg.Columns(1).TMax)
    End Sub

    <Fact>
    Public Sub HtmlEditor_OpensOnTheText()
        Using Ed As New PolyHtmlEditor("<b>Bonjour</b>", "Note")
            Ed.Show()
            ' The browser's page text holds the rendered words, not the tags.
            Assert.Contains("Bonjour", Ed.Wb.PageText)
            Ed.TSOk.PerformClick()
            ' After OK, Result gives the tags back without the editor's own textArea markup.
            Assert.Contains("<b>Bonjour</b>", Ed.Result)
            Assert.DoesNotContain("textArea", Ed.Result)
        End Using
    End Sub

    ' The grid's "Copier" of an image cell, then "Coller" in the image editor: the editor shows that image.
    <Fact>
    Public Sub ImageEditorPaste_TakesTheGridsCopy()
        Dim Dt As New DataTable("PHOTO")
        ' A byte array column, which the grid shows as an image cell.
        Dt.Columns.Add("PHOTO", GetType(Byte()))
        Using B As New Drawing.Bitmap(30, 20), Ms As New IO.MemoryStream
            ' One red pixel at (3, 4) in a 30 by 20 bitmap lets the test check both size and
            ' content. PNG is lossless, so the pixel survives the round trip.
            B.SetPixel(3, 4, Drawing.Color.Red)
            B.Save(Ms, Drawing.Imaging.ImageFormat.Png)
            Dt.Rows.Add(Ms.ToArray)
        End Using
        Pg.LoadData(<polygrid><columns><column field="{PHOTO}"/></columns></polygrid>, Dt, True)
        GoTo_(0, 0)
        ' False asks for a copy, as opposed to the cut that True asks for further down.
        Assert.True(GlobalPolymorphe.CopySelection(Pg, False))
        Using Ed As New PolyImageEditor
            ' The editor's paste is expected to read what the grid's copy left behind.
            Ed.TSPaste.PerformClick()
            Assert.Equal(New Drawing.Size(30, 20), Ed.PBox.Image.Size)
            Assert.Equal(Drawing.Color.Red.ToArgb, CType(Ed.PBox.Image, Drawing.Bitmap).GetPixel(3, 4).ToArgb)
        End Using
        ' The grid's copy wrote copy.seq in the startup folder; it is removed so later tests do
        ' not paste from it.
        IO.File.Delete(Application.StartupPath & "\copy.seq")
    End Sub

    <Fact>
    Public Sub ExportXls_WritesTheFile()
        Dim Dir As String = IO.Path.Combine(Application.StartupPath, "Temp")
        ' Counting the existing files keeps the test independent of exports from earlier runs. A
        ' folder that does not exist yet counts as zero.
        Dim Before As Integer = If(IO.Directory.Exists(Dir), IO.Directory.GetFiles(Dir, "*.xlsx").Length, 0)
        Pg.TSExportXls.PerformClick()
        ' Exactly one new .xlsx appears in the Temp folder under the startup path.
        Assert.Equal(Before + 1, IO.Directory.GetFiles(Dir, "*.xlsx").Length)
    End Sub
End Class

' A Polymorphe screen on the MESSAGE table of the test database: the edits go through PolyData.
<Collection("Database")>
Public Class GridDatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' A TestDatabase per test; Dispose releases it last.
    ''' </summary>
    Private ReadOnly Db As New TestDatabase
    Private ReadOnly Frm As New Form With {.Width = 900, .Height = 500}
    ''' <summary>
    ''' The screen under test; each test fills it from XML through Build.
    ''' </summary>
    Private ReadOnly Pol As Polymorphe

    ''' <summary>
    ''' The head of each screen: its query, the table that receives edits, and the key that
    ''' identifies a row.
    ''' </summary>
    Private Const Head As String = "<head><sql>SELECT ID, UTILISATEUR, MESSAGE, CREATEUR FROM MESSAGE ORDER BY ID</sql><tablemain>MESSAGE</tablemain><primarykey>ID</primarykey></head>"

    ''' <summary>
    ''' Pold, the global data access, points at the test database before any screen is built. The
    ''' two inserted messages differ on CREATEUR, the second being NULL, which the XML and pivot
    ''' tests rely on.
    ''' </summary>
    Public Sub New()
        If GlobalFunctions.Pols Is Nothing Then GlobalFunctions.Pols = New Polymorphes
        If GlobalFunctions.StInfos Is Nothing Then GlobalFunctions.StInfos = New ToolStripStatusLabel
        If GlobalFunctions.StProgress Is Nothing Then GlobalFunctions.StProgress = New ToolStripProgressBar
        GlobalFunctions.Pold = Db.Pd
        Db.Pd.ExecuteQuery("INSERT MESSAGE(UTILISATEUR, MESSAGE, CREATEUR) VALUES ('dbo', 'Bonjour', 'Paul'), ('dbo', 'Salut', NULL)")
        Pol = New Polymorphe("TEST_MSG") With {.Dock = DockStyle.Fill, .Idp = "TEST_MSG"}
        Frm.Controls.Add(Pol)
        Frm.Show()
    End Sub

    ''' <summary>
    ''' The form goes first while the database still exists. The global is then cleared, so nothing
    ''' else reaches a disposed database.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Frm.Dispose()
        GlobalFunctions.Pold = Nothing
        Db.Dispose()
    End Sub

    ''' <summary>
    ''' Wraps the given column elements between the shared head and an empty polyrows element.
    ''' Target falls back to Pol through If(Target, Pol), and Call is needed because the statement
    ''' starts with an expression.
    ''' </summary>
    Private Sub Build(Columns As String, Optional Target As Polymorphe = Nothing)
        Dim Xml As New XmlDocument
        Xml.LoadXml("<polymorphe>" & Head & "<polygrid><columns>" & Columns & "</columns></polygrid><polyrows /></polymorphe>")
        Call If(Target, Pol).Build(Xml)
    End Sub

    ' {CONNECTIONSTRING} on a screen gives the connection's string, not a column of the screen.
    <Fact>
    Public Sub ReplaceAccodance_ConnectionStringOnAScreen()
        Build("<column field=""{MESSAGE}"" />")
        ' The row is passed for other tokens; {CONNECTIONSTRING} must yield the data access's
        ' string, not a field of that row.
        Assert.Equal(Db.Pd.ConnectionString, GlobalFunctions.ReplaceAccodance(Pol, Pol.Gr.Bs(0).Row, "{CONNECTIONSTRING}"))
    End Sub

    ' A screen on a table with no primary key named reloads whole: a change made meanwhile shows.
    <Fact>
    Public Sub RefreshCurrentData_WithoutPrimaryKeyReloads()
        Dim Xml As New XmlDocument
        ' Head is rewritten: the primarykey element goes, ID leaves the SELECT, and rows are
        ' ordered by MESSAGE. After the update, "Modifié" therefore sorts before "Salut".
        Xml.LoadXml("<polymorphe>" & Head.Replace("<primarykey>ID</primarykey>", "").Replace("SELECT ID, ", "SELECT ").Replace("ORDER BY ID", "ORDER BY MESSAGE") & "<polygrid><columns><column field=""{MESSAGE}"" /></columns></polygrid><polyrows /></polymorphe>")
        Pol.Build(Xml)
        Db.Pd.ExecuteQuery("UPDATE MESSAGE SET MESSAGE = 'Modifié' WHERE MESSAGE = 'Bonjour'")
        ' With no key to locate the changed row, only a full reload can show the update.
        Pol.RefreshCurrentData()
        Assert.Equal("Modifié,Salut", String.Join(",", Pol.Gr.Bs.Cast(Of DataRowView).Select(Function(r) r("MESSAGE"))))
        ' The last row, current, deleted meanwhile: the row kept is the new last one.
        Pol.Gr.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Pol.Gr, 1, 0)
        Db.Pd.ExecuteQuery("DELETE MESSAGE WHERE MESSAGE = 'Salut'")
        Pol.RefreshCurrentData()
        ' After the deletion, "Modifié" is the only row left and becomes the current row.
        Assert.Equal("Modifié", Pol.Gr.CurrentDr("MESSAGE"))
    End Sub

    ' The XML editor of an empty cell opens empty.
    <Fact>
    Public Sub XmlCell_EmptyOpensAnEmptyEditor()
        ' Row 1 is the second message, whose CREATEUR is NULL.
        Build("<column field=""{CREATEUR}"" format=""xml"" />")
        Pol.Gr.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Pol.Gr, 1, 0)
        Pol.Gr.CurrentDr = Pol.Gr.Bs(1).Row
        ' The selected zone is built from the current cell before the button is clicked.
        GlobalPolymorphe.BuildSelectedZoneByCurrentCell(Pol.Gr)
        Dim Shown As String = Nothing
        ' CloseWhenShown records the editor's text when it opens and then closes it, so the call
        ' below does not block. The watch ends with the Using.
        Using ActionTests.CloseWhenShown(Of PolyQueryEditor2)(Sub(F) Shown = F.CurrentPolyQuery.Text)
            ' ClicButton is private and shared, so it is called through reflection with the grid
            ' and the column.
            GetType(GlobalPolymorphe).GetMethod("ClicButton", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {Pol.Gr, Pol.Gr.Columns(0)})
        End Using
        Assert.Equal("", Shown)
    End Sub

    ''' <summary>
    ''' In the layouts used with this helper, column 1 is MESSAGE. EditCell opens the text box with
    ''' the value's first character, as a typed key would. ValueValidate then validates the full
    ''' value.
    ''' </summary>
    Private Sub EditMessage(Row As Integer, Value As String)
        Pol.Gr.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Pol.Gr, Row, 1)
        Pol.Gr.CurrentDr = Pol.Gr.Bs(Row).Row
        GlobalPolymorphe.EditCell(Pol.Gr, Value.Substring(0, 1))
        ' The editor's text box must exist before the value is validated.
        Assert.NotNull(Pol.Gr.Txt)
        GlobalPolymorphe.ValueValidate(Pol.Gr, Value)
    End Sub

    Private Function Messages() As String
        ' Read straight from the database in ID order, so each assert sees what was saved rather
        ' than what the grid holds.
        Return String.Join(",", Db.Pd.GetDataQuery("SELECT MESSAGE FROM MESSAGE ORDER BY ID", "").Rows.Cast(Of DataRow).Select(Function(r) r(0)))
    End Function

    <Fact>
    Public Sub EditCell_ValueValidate_SavesThroughPolyData()
        Build("<column field=""{UTILISATEUR}"" /><column field=""{MESSAGE}"" />")
        Assert.Equal(2, Pol.Gr.Bs.Count)
        ' Row 0 becomes "Au revoir" and row 1 keeps "Salut".
        EditMessage(0, "Au revoir")
        Assert.Equal("Au revoir,Salut", Messages())
    End Sub

    <Fact>
    Public Sub Undo_RestoresTheSavedValue()
        Build("<column field=""{UTILISATEUR}"" /><column field=""{MESSAGE}"" />")
        EditMessage(1, "Adieu")
        ' Undo must bring back "Salut", the value saved before the edit.
        Pol.Gr.TSUndo.PerformClick()
        Assert.Equal("Bonjour,Salut", Messages())
    End Sub

    <Fact>
    Public Sub InsertRow_SavedOnFirstValidatedCell()
        ' MESSAGE comes first here, so the validated value goes into MESSAGE.
        Build("<column field=""{MESSAGE}"" /><column field=""{UTILISATEUR}"" />")
        ' The new row stays Detached, outside the table, until a value is validated.
        GlobalPolymorphe.InitNewDatarow(Pol.Gr)
        Assert.Equal(DataRowState.Detached, Pol.Gr.CurrentDr.RowState)
        GlobalPolymorphe.ValueValidate(Pol.Gr, "Nouveau")
        ' Validating the first cell inserts the row, which the assert expects last in ID order.
        Assert.Equal("Bonjour,Salut,Nouveau", Messages())
    End Sub

    ' Two screens on the form: F10 (Totaux) pressed on the second one's grid shows the totals of that grid only.
    <Fact>
    Public Sub ShortcutKey_ActsOnTheFocusedGrid()
        ' The second screen is docked at the bottom of the same form, and F10 is sent to its grid
        ' alone.
        Dim Second As Polymorphe = TwoScreens()
        Press(Second.Gr, Keys.F10)
        Assert.True(Second.Gr.ViewTotal)
        Assert.False(Pol.Gr.ViewTotal)
    End Sub

    Private Function TwoScreens() As Polymorphe
        ' The first screen shows two columns and the second only MESSAGE; both use the same
        ' identifier.
        Build("<column field=""{UTILISATEUR}"" /><column field=""{MESSAGE}"" />")
        Dim Second As New Polymorphe("TEST_MSG") With {.Dock = DockStyle.Bottom, .Idp = "TEST_MSG"}
        Frm.Controls.Add(Second)
        Build("<column field=""{MESSAGE}"" />", Second)
        Return Second
    End Function

    ' The key as the message loop hands it to the focused control, before that control's own handling.
    Private Shared Sub Press(Target As Control, Key As Keys)
        ' ProcessCmdKey is protected, hence reflection. &H100 is WM_KEYDOWN: its wParam carries
        ' the key code with the modifiers masked off, while the keyData argument keeps them.
        Dim CmdKey As Reflection.MethodInfo = GetType(Control).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        CmdKey.Invoke(Target, {Message.Create(Target.Handle, &H100, CType(Key And Keys.KeyCode, IntPtr), IntPtr.Zero), Key})
    End Sub

    ' F10 (Totaux) typed in a text box of the window fires no grid's item (Mono fires the window's first menu item that holds the key).
    <Fact>
    Public Sub ShortcutKey_OnAnotherControlLeavesTheGrids()
        ' Both screens exist, but the key goes to a text box, so neither grid may react.
        Dim Second As Polymorphe = TwoScreens()
        Dim Box As New TextBox With {.Dock = DockStyle.Top}
        Frm.Controls.Add(Box)
        Press(Box, Keys.F10)
        Assert.False(Pol.Gr.ViewTotal)
        Assert.False(Second.Gr.ViewTotal)
    End Sub

    ' Ctrl+V typed (xdotool, in the dialog loop that pre-processes keys) in an open cell editor pastes the clipboard's text there.
    <Fact>
    Public Sub CtrlV_InTheCellEditorPastesItsText()
        Build("<column field=""{UTILISATEUR}"" /><column field=""{MESSAGE}"" />")
        Pol.Gr.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Pol.Gr, 0, 1)
        Pol.Gr.CurrentDr = Pol.Gr.Bs(0).Row
        ' Opens the editor on row 0, MESSAGE, with no starting text.
        GlobalPolymorphe.EditCell(Pol.Gr, "")
        Clipboard.SetText("Coucou")
        Dim Pasted As String = Nothing
        ' One step runs per timer tick inside the modal loop: click near the editor's top right
        ' corner, type Ctrl+V, read the editor's text, then close the dialog by setting
        ' DialogResult. The click point is turned from editor coordinates into screen coordinates.
        Dim Steps As New Queue(Of Action)({Sub() Xdotool("mousemove --sync {0} {1} click 1", Pol.Gr.Txt.PointToScreen(New Drawing.Point(Pol.Gr.Txt.Width - 2, 2))),
                                           Sub() Xdotool("key ctrl+v", Nothing),
                                           Sub() Pasted = Pol.Gr.Txt.Text, Sub() Frm.DialogResult = DialogResult.OK})
        ' A tick every 300 ms leaves each external command time to be handled. The fourth step
        ' ends the dialog before the queue runs dry.
        Using Tm As New Timer With {.Interval = 300, .Enabled = True}
            AddHandler Tm.Tick, Sub() Steps.Dequeue()()
            ' ShowDialog refuses a form that is already visible, so the form is hidden first.
            Frm.Hide()
            Frm.ShowDialog()
        End Using
        Assert.Equal("Coucou", Pasted)
    End Sub

    ''' <summary>
    ''' The point fills {0} and {1}. When Nothing is passed, the point is (0, 0), and a format with
    ''' no placeholders ignores it. WaitForExit keeps the step from returning before the command
    ''' ends.
    ''' </summary>
    Private Shared Sub Xdotool(Args As String, At As Drawing.Point)
        Process.Start("xdotool", String.Format(Args, At.X, At.Y)).WaitForExit()
    End Sub

    <Fact>
    Public Sub CopyPaste_CellToCell()
        Build("<column field=""{UTILISATEUR}"" /><column field=""{MESSAGE}"" />")
        Pol.Gr.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Pol.Gr, 0, 1)
        Pol.Gr.CurrentDr = Pol.Gr.Bs(0).Row
        ' The selection is built from the current cell, so only the MESSAGE cell of row 0 is
        ' copied.
        GlobalPolymorphe.BuildSelectedZoneByCurrentCell(Pol.Gr)
        Assert.True(GlobalPolymorphe.CopySelection(Pol.Gr, False))
        Pol.Gr.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Pol.Gr, 1, 1)
        Pol.Gr.CurrentDr = Pol.Gr.Bs(1).Row
        GlobalPolymorphe.BuildSelectedZoneByCurrentCell(Pol.Gr)
        GlobalPolymorphe.PasteData(Pol.Gr)
        ' "Bonjour" from row 0 has replaced "Salut" in row 1.
        Assert.Equal("Bonjour,Bonjour", Messages())
    End Sub

    <Fact>
    Public Sub CutPaste_RowMovesToThePaste()
        ' A table keyed by a Guid with a database default.
        Db.Pd.ExecuteQuery("CREATE TABLE NOTE_TEST (ID UNIQUEIDENTIFIER NOT NULL PRIMARY KEY DEFAULT NEWID(), TEXTE NVARCHAR(50))")
        Db.Pd.ExecuteQuery("INSERT NOTE_TEST (TEXTE) VALUES ('Bonjour'), ('Salut')")
        Dim Xml As New XmlDocument
        ' The ID column's defaultvalue supplies the key of a pasted row. Ordering by TEXTE puts
        ' "Salut" at row 1.
        Xml.LoadXml("<polymorphe><head><sql>SELECT ID, TEXTE FROM NOTE_TEST ORDER BY TEXTE</sql><tablemain>NOTE_TEST</tablemain><primarykey>ID</primarykey></head><polygrid><columns><column field=""{ID}"" defaultvalue=""NEWID()"" /><column field=""{TEXTE}"" /></columns></polygrid><polyrows /></polymorphe>")
        Pol.Build(Xml)
        ' The second time, the database refuses the pasted row, which keeps its source.
        For Each Refused As Boolean In {False, True}
            ' The unique index is created only after the first pass; the two remaining rows have
            ' distinct texts, so it can be built.
            If Refused Then Db.Pd.ExecuteQuery("CREATE UNIQUE INDEX UX_NOTE_TEST ON NOTE_TEST (TEXTE)")
            Pol.Gr.SelectedRow(1)
            Pol.Gr.CurrentDr = Pol.Gr.Bs(1).Row
            ' True cuts the whole of row 1, "Salut".
            Assert.True(GlobalPolymorphe.CopySelection(Pol.Gr, True))
            Pol.Gr.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Pol.Gr, 0, 1)
            Pol.Gr.CurrentDr = Pol.Gr.Bs(0).Row
            GlobalPolymorphe.PasteData(Pol.Gr)
            ' The first pass moves the row, so the texts stay the same. The second paste is
            ' refused and the source row stays, so the texts are again unchanged.
            Assert.Equal("Bonjour,Salut", String.Join(",", Db.Pd.GetDataQuery("SELECT TEXTE FROM NOTE_TEST ORDER BY TEXTE", "").Rows.Cast(Of DataRow).Select(Function(r) r(0))))
        Next
    End Sub

    <Fact>
    Public Sub PasteUpdate_CompositeKeyUpdatesItsOwnRow()
        ' The key spans two columns, and the screen's head names none, so the key is chosen in the
        ' paste dialog.
        Db.Pd.ExecuteQuery("CREATE TABLE TARIF_TEST (ARTICLE NVARCHAR(50) NOT NULL, TIERS NVARCHAR(50) NOT NULL, PRIX DECIMAL(18,4) NULL, PRIMARY KEY (ARTICLE, TIERS))")
        Db.Pd.ExecuteQuery("INSERT TARIF_TEST VALUES ('Vis', 'ALICE', 1), ('Vis', 'BOB', 2)")
        Dim Xml As New XmlDocument
        Xml.LoadXml("<polymorphe><head><sql>SELECT ARTICLE, TIERS, PRIX FROM TARIF_TEST</sql><tablemain>TARIF_TEST</tablemain></head><polygrid><columns><column field=""{ARTICLE}"" /><column field=""{TIERS}"" /><column field=""{PRIX}"" /></columns></polygrid><polyrows /></polymorphe>")
        Pol.Build(Xml)
        Using F As New PolyPaste
            ' Tab-separated text: a header line, then one data row for the second tiers.
            F.LoadData(Pol, "ARTICLE" & vbTab & "TIERS" & vbTab & "PRIX" & vbCrLf & "Vis" & vbTab & "BOB" & vbTab & "9")
            F.Show()
            ' Update-or-insert mode, with TIERS marked as a key column of the mapping, makes the
            ' row update its own (ARTICLE, TIERS) pair.
            F.CHUpdateInsert.Checked = True
            F.Pg.CurrentDt.Select("COLUMN = 'TIERS'")(0)("PRIMARYKEY") = True
            F.BtnExec.PerformClick()
        End Using
        ' Ordered by TIERS, the first pair keeps 1 and the second gets 9. Formatting with the
        ' invariant culture and four decimals keeps the text independent of the machine's culture.
        Assert.Equal("1.0000,9.0000", String.Join(",", Db.Pd.GetDataQuery("SELECT PRIX FROM TARIF_TEST ORDER BY TIERS", "").Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0)).ToString("0.0000", Globalization.CultureInfo.InvariantCulture))))
    End Sub

    <Fact>
    Public Sub DeleteRecord_ArboDeletesOnlyFirstLevelLinks()
        ' A link from VIS to TIGE, and a second level from TIGE to ACIER.
        Db.Pd.ExecuteQuery("INSERT NOMENCLATURE (ARTICLE, COMPOSANT, SOUS_ORDRE) VALUES ('VIS', 'TIGE', 1), ('TIGE', 'ACIER', 1)")
        Dim Xml As New XmlDocument
        ' __ArboView holds the tree position: "001" for the VIS link at the top, "001001" for the
        ' link beneath it.
        Xml.LoadXml("<polymorphe><head><sql>SELECT NOMENCLATURE, COMPOSANT, CAST(0 AS BIT) AS SOLDE, CASE WHEN ARTICLE = 'VIS' THEN '001' ELSE '001001' END AS __ArboView FROM NOMENCLATURE ORDER BY NOMENCLATURE</sql><tablemain>NOMENCLATURE</tablemain><primarykey>NOMENCLATURE</primarykey></head><polygrid><columns><column field=""{COMPOSANT}"" /></columns></polygrid><polyrows /></polymorphe>")
        Pol.Build(Xml)
        Pol.Gr.SelectedZones.Clear()
        Pol.Gr.SelectedZones.Add("0,0,1,0,True,False")
        ' The confirmation dialog is answered Yes as soon as it shows.
        Using ActionTests.CloseWhenShown(Of PolyMsg)(Sub(F) F.DialogResult = DialogResult.Yes)
            GlobalPolymorphe.PolyGrid_DeleteRecord(Pol.Gr)
        End Using
        ' Only the second-level link, with component ACIER, remains.
        Assert.Equal("ACIER", Db.Pd.GetDataScalar("SELECT COMPOSANT FROM NOMENCLATURE", False, False, 30000))
    End Sub

    ' A form on MESSAGE with no screen around it deletes its row.
    <Fact>
    Public Sub DeleteRecord_FormWithoutAScreen()
        ' The table gets its key from ID here, because no screen head supplies one.
        Dim Dt As DataTable = Db.Pd.GetDataQuery("SELECT ID, UTILISATEUR, MESSAGE, CREATEUR FROM MESSAGE ORDER BY ID", "MESSAGE")
        Dt.PrimaryKey = {Dt.Columns("ID")}
        Dim Form As New PolyGrid With {.Dock = DockStyle.Fill}
        Frm.Controls.Add(Form)
        Form.LoadData(<polygrid><columns><column field="{MESSAGE}"/></columns></polygrid>, Dt, True)
        ' Form mode, with the first row, "Bonjour", as the current row.
        Form.IsGrid = False
        Form.CurrentDr = Dt.Rows(0)
        Using ActionTests.CloseWhenShown(Of PolyMsg)(Sub(F) F.DialogResult = DialogResult.Yes)
            GlobalPolymorphe.PolyGrid_DeleteRecord(Form)
        End Using
        Assert.Equal("Salut", Messages())
    End Sub

    <Fact>
    Public Sub CopyPaste_GuidKeyRowGetsANewKey()
        ' One document line; its own ID is left to the database.
        Db.Pd.ExecuteQuery("INSERT LG_GLOBALE(ID_ET, LIGNE, ARTICLE) VALUES ('6f1c2a4e-0000-4000-8000-000000000001', 1, 'Vis')")
        BuildLines()
        Pol.Gr.SelectedRow(0)
        Pol.Gr.CurrentDr = Pol.Gr.Bs(0).Row
        Assert.True(GlobalPolymorphe.CopySelection(Pol.Gr, False))
        Using ActionTests.CloseWhenShown(Of PolyMsg)(Sub(F) F.DialogResult = DialogResult.Yes)
            ' The paste asks for confirmation, answered Yes.
            GlobalPolymorphe.PasteData(Pol.Gr)
        End Using
        ' Two distinct IDs for the same article: the pasted copy was inserted with a new key
        ' rather than overwriting its source.
        Assert.Equal(2, Db.Pd.GetDataQuery("SELECT DISTINCT ID FROM LG_GLOBALE WHERE ARTICLE = 'Vis'", "").Rows.Count)
    End Sub

    ' The grid's filter saved under a title through ParamFilter, cleared, then restored from the saved list.
    Private Sub SaveAndRestoreFilter(Title As String)
        ' Init with True opens the dialog to save the current filter; with False, it opens the
        ' dialog to pick a saved one.
        Using Save As New ParamFilter
            Save.Init(Pol.Gr, True)
            Save.Show()
            Save.TxtTitle.Text = Title
            Save.BtnApply.PerformClick()
        End Using
        ' Clearing both the filter dictionary and the applied filter makes the final rows depend
        ' on the restore alone.
        Pol.Gr.CurrentFilter.Clear()
        GlobalPolymorphe.SetFilter(Pol.Gr, "")
        Using Restore As New ParamFilter
            Restore.Init(Pol.Gr, False)
            Restore.Show()
            ' The saved filter is found by its title, placed between quotes in the Select
            ' expression.
            Restore.Pg.CurrentDr = Restore.Pg.CurrentDt.Select("TITLE = '" & Title & "'")(0)
            Restore.BtnApply.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub ValueListFilter_SavedAndRestored()
        Build("<column field=""{UTILISATEUR}"" /><column field=""{MESSAGE}"" />")
        Using Pf As New PolyFilter
            ' Fills Pf.Dt with the MESSAGE values of the binding source, each with a SELECTED
            ' flag; only "Salut" is then flagged.
            Pf.LoadDataDedoubl(Pol.Gr.Bs, "MESSAGE", Nothing, False)
            Pf.Dt.Rows.Cast(Of DataRow).Single(Function(r) r(0) = "Salut")("SELECTED") = True
            ' The value table itself serves as the filter of MESSAGE.
            Pol.Gr.CurrentFilter.Add("MESSAGE", Pf.Dt)
        End Using
        SaveAndRestoreFilter("Saluts")
        Assert.Equal("Salut", Pol.Gr.Bs.Cast(Of DataRowView).Single()("MESSAGE"))
    End Sub

    <Fact>
    Public Sub ComplexFilter_SavedAndRestored()
        Build("<column field=""{ID}"" /><column field=""{MESSAGE}"" />")
        Dim Cf As DataTable = TablesDefinition.GetComplexFilter
        Cf.TableName = "COMPLEX_FILTER"
        Cf.Rows.Add("Ou", "supérieur à", "1")
        Cf.Rows.Add("Et", "inférieur à", "15")
        ' A complex filter on the numeric key, one connector, operator and value per row.
        Pol.Gr.CurrentFilter.Add("ID", Cf)
        SaveAndRestoreFilter("Suivants")
        Assert.Equal("Salut", Pol.Gr.Bs.Cast(Of DataRowView).Single()("MESSAGE"))
        ' A number, as SQ_SetFilter puts it, is applied, then saved and restored.
        Pol.Gr.CurrentFilter.Clear()
        ' A plain Integer as filter value, rather than text or a table.
        Pol.Gr.CurrentFilter.Add("ID", CInt(Db.Pd.GetDataScalar("SELECT ID FROM MESSAGE WHERE MESSAGE = 'Bonjour'", False, False, 30000)))
        GlobalPolymorphe.SetFilter(Pol.Gr, GlobalPolymorphe.GetFilter(Pol.Gr))
        SaveAndRestoreFilter("Numéro")
        Assert.Equal("Bonjour", Pol.Gr.Bs.Cast(Of DataRowView).Single()("MESSAGE"))
    End Sub

    <Fact>
    Public Sub Navigator_OpensOnTheDocumentChain()
        ' Two flow types, and one document of each for the same tiers.
        Db.Pd.ExecuteQuery("INSERT FLUX_TYPE(FLUX_TYPE) SELECT 'DEVIS' UNION SELECT 'COMMANDE'")
        Db.Pd.ExecuteQuery("INSERT ET_GLOBAL(TYPE, REF_INTERNE, TIERS) SELECT 'DEVIS', 'D1', 'JD' UNION SELECT 'COMMANDE', 'C1', 'JD'")
        ' The link records the DEVIS document as the origin of the COMMANDE one.
        Db.Pd.ExecuteQuery("INSERT ET_LIEN(ID_ET, ID_ET_ORIGINE) SELECT C.ID, D.ID FROM ET_GLOBAL C, ET_GLOBAL D WHERE C.REF_INTERNE = 'C1' AND D.REF_INTERNE = 'D1'")
        Dim Xml As New XmlDocument
        Xml.LoadXml("<polymorphe><head><sql>SELECT ID, TYPE, REF_INTERNE FROM ET_GLOBAL ORDER BY REF_INTERNE DESC</sql><tablemain>ET_GLOBAL</tablemain><primarykey>ID</primarykey></head>" &
                    "<polygrid><columns><column field=""{REF_INTERNE}"" /></columns></polygrid><polyrows /></polymorphe>")
        Pol.Build(Xml)
        Pol.Gr.TSNavigator.PerformClick()
        Try
            ' The navigator's panel shows both documents of the chain.
            Assert.Equal(2, GlobalFunctions.ElNav.Pn.RowCount)
        Finally
            ' Closed even when the assert fails; the null-conditional call skips the close when no
            ' navigator opened.
            GlobalFunctions.ElNav?.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Pivot_OneColumnPerValue_NullMakesNone()
        ' CREATEUR is declared as a pivot with MESSAGE as its mapped value, and the MESSAGE column
        ' is pivoted on it.
        Dim Xml As String = "<polymorphe><head><sql>SELECT UTILISATEUR, CREATEUR, MESSAGE FROM MESSAGE</sql><tablemain /></head>" &
            "<polygrid><pivots><CREATEUR mappage=""MESSAGE"" /></pivots><columns><column field=""{UTILISATEUR}"" /><column field=""{MESSAGE}"" pivot=""CREATEUR"" /></columns></polygrid><polyrows /></polymorphe>"
        ' The screen's XML is stored in POLYMORPHE3 under TEST_PIVOT, the identifier Build is then
        ' given.
        Dim Cmd As String = "INSERT POLYMORPHE3(ID, XML) VALUES ('TEST_PIVOT', '" & Xml & "')"
        Db.Pd.ExecuteQuery(Cmd)
        Dim Pv As New Polymorphe("TEST_PIVOT") With {.Dock = DockStyle.Fill}
        Frm.Controls.Add(Pv)
        Pv.Build("TEST_PIVOT", "", Nothing, "Pivot", "", True, True, True, False, False, False, False, False)
        ' Both messages share UTILISATEUR 'dbo', so they fold into one row.
        Assert.Equal(1, Pv.Gr.Bs.Count)
        Assert.Equal("Bonjour", Pv.Gr.Bs(0)("@@Paul@@MESSAGE"))
        ' The pivot column's name puts the creator's value between @@ markers before the mapped
        ' column. The message with a NULL CREATEUR adds no column.
        Assert.Equal({"UTILISATEUR", "@@Paul@@MESSAGE"}, Pv.Gr.Columns.Select(Function(c) c.FieldNameWithoutAccodance).ToArray)
    End Sub

    ' A screen of the document lines (LG_GLOBALE, Guid key ID) in their order.
    Private Sub BuildLines()
        ' Lines are ordered by LIGNE, so display row i is line i + 1.
        Dim Xml As New XmlDocument
        Xml.LoadXml("<polymorphe><head><sql>SELECT ID, ID_ET, LIGNE, ARTICLE FROM LG_GLOBALE ORDER BY LIGNE</sql><tablemain>LG_GLOBALE</tablemain><primarykey>ID</primarykey></head><polygrid><columns><column field=""{LIGNE}"" /><column field=""{ARTICLE}"" /></columns></polygrid><polyrows /></polymorphe>")
        Pol.Build(Xml)
    End Sub

    <Fact>
    Public Sub DragDropRow_WithoutProcedureRenumbersTheLines()
        ' Three lines of one document, numbered 1 to 3: Vis, Clou, Boulon.
        Db.Pd.ExecuteQuery("INSERT LG_GLOBALE(ID_ET, LIGNE, ARTICLE) SELECT '6f1c2a4e-0000-4000-8000-000000000001', 1, 'Vis' UNION ALL SELECT '6f1c2a4e-0000-4000-8000-000000000001', 2, 'Clou' UNION ALL SELECT '6f1c2a4e-0000-4000-8000-000000000001', 3, 'Boulon'")
        BuildLines()
        Using Main As New Samarkand
            Pol.Gr.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Pol.Gr, 2, 1)
            ' Boulon, display row 2 and the current cell's row, is dropped onto Vis at row 0.
            Main.P.PolymorpheDragDropRow(Pol.Gr, New List(Of DataRow) From {Pol.Gr.Bs(2).Row}, Pol.Gr.Bs(0).Row, 1, False)
        End Using
        ' With no procedure to run, the lines are renumbered in their new order.
        Assert.Equal({"Boulon", "Vis", "Clou"}, Db.Pd.GetDataQuery("SELECT ARTICLE FROM LG_GLOBALE ORDER BY LIGNE", "").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).ToArray)
    End Sub
End Class
