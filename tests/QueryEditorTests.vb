Imports SQPZFunctions.Appli
Imports Sequoia_PX_NET
' The SQL editor (PolyQuery, PolyQueryEditor2, SearchReplace, ActionQuery) and its catalog queries on the SQL Server stand-in.
' The SQL editor (PolyQuery, PolyQueryEditor2, PolyQueryProperty, ActionQuery) on the SQL Server stand-in.
<Collection("Database")>
Public Class QueryEditorTests
    Implements IDisposable

    Private ReadOnly Db As New TestDatabase
    Private ReadOnly Pd As PolyData = Db.Pd

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The shared connection is cleared before the database is disposed, so no later code
        ' reaches a closed connection through it.
        GlobalFunctions.Pold = Nothing
        Db.Dispose()
    End Sub

    Private Function Rows(SQL As String) As DataTable
        ' A failed query fails the test at once, with the server's last error and the SQL in the
        ' message.
        Dim Dt As DataTable = Pd.GetDataQuery(SQL, "", False, False, False, Nothing, 30000, False, False)
        Assert.True(Dt IsNot Nothing, Pd.LastError & " : " & SQL)
        Return Dt
    End Function

    Private Sub Exec(SQL As String)
        Assert.True(Pd.ExecuteQuery(SQL, False, 0) <> -2, Pd.LastError & " : " & SQL)
    End Sub

    ' Each key as Mono's message loop gives it: ProcessCmdKey, then, if the key is left there, the key press with its character.
    Private Shared Sub TypeKeys(Pq As PolyQuery, Chars As String, ParamArray Ks As Windows.Forms.Keys())
        ' ProcessCmdKey is protected, so it and OnKeyPress are reached by reflection.
        Dim M = GetType(PolyQuery).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim Press = GetType(Windows.Forms.Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For I = 0 To Ks.Length - 1
            ' Chars(I) is the character for Ks(I), so Chars needs at least as many characters as
            ' there are keys. A key that ProcessCmdKey handles gets no key press, so its character
            ' is never written twice.
            If Not CBool(M.Invoke(Pq, {New Windows.Forms.Message, Ks(I)})) Then Press.Invoke(Pq, {New Windows.Forms.KeyPressEventArgs(Chars(I))})
        Next
    End Sub

    ''' <summary>
    ''' Pumps the message loop with DoEvents every 20 ms until the condition holds or the time runs
    ''' out; it never fails on its own, so callers assert afterwards, and with a condition that is
    ''' always False it is a delay that keeps the UI running.
    ''' </summary>
    Friend Shared Sub WaitFor(Done As Func(Of Boolean), Optional Seconds As Integer = 10)
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do Until Done() OrElse Now > Until
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Function NewEditor(SQL As String) As PolyQueryEditor2
        ' The editor reads the shared Pold and Pols globals, so they are set before it is built.
        GlobalFunctions.Pold = Pd
        If GlobalFunctions.Pols Is Nothing Then GlobalFunctions.Pols = New Polymorphes
        ' SPECIF_T gets two rows, CODE 'B' and then the default 'A', which the editor tests count
        ' on.
        Pd.ExecuteQuery("CREATE TABLE SPECIF_T([ID] Int IDENTITY (1,1) NOT NULL PRIMARY KEY, [CODE] Nvarchar(50) NULL CONSTRAINT [SPECIF_T_CODE] DEFAULT ('A')) INSERT SPECIF_T(CODE) SELECT 'B' INSERT SPECIF_T DEFAULT VALUES")
        Dim Ed As New PolyQueryEditor2(SQL, "Requête")
        ' Showing the form creates the window handles that the key, paint and mouse calls need.
        Ed.Show()
        Return Ed
    End Function

    <Fact>
    Public Sub CatalogQueries_RunOnTheServer()
        Exec("CREATE TABLE SPECIF_T([ID] Int IDENTITY (1,1) NOT NULL, [CODE] Nvarchar(50) NULL, CONSTRAINT [PK_SPECIF_T] PRIMARY KEY CLUSTERED (ID) WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]")
        ' Run without Exec because the constraint may not exist yet, so a failure here is allowed.
        Pd.ExecuteQuery("ALTER TABLE [SPECIF_T] DROP CONSTRAINT [SPECIF_T_CODE]")
        Exec("ALTER TABLE [SPECIF_T] ADD CONSTRAINT [SPECIF_T_CODE] DEFAULT ('A') FOR [CODE]")
        Exec("INSERT SPECIF_T(CODE) SELECT 'B' INSERT SPECIF_T DEFAULT VALUES")
        Exec("CREATE VIEW V_SPECIF_T AS SELECT CODE FROM SPECIF_T")
        Assert.Equal("u", Rows("SELECT REPLACE(LOWER(xtype),' ',''), id FROM SysObjects WHERE name ='SPECIF_T'").Rows(0)(0))
        ' xtype is a padded char column, so the table type reads "U " with a trailing space; the
        ' line above trims and lower-cases it to "u".
        Assert.Equal("U ", Rows("SELECT xtype, id FROM SysObjects WHERE name ='SPECIF_T'").Rows(0)(0))
        Assert.Contains("V_SPECIF_T", Rows("SELECT NAME FROM dbo.sysobjects WHERE XTYPE  = 'V' AND Category = 0 ORDER BY 1").Rows.Cast(Of DataRow).Select(Function(R) R(0).ToString))
        Exec("CREATE TRIGGER TG_SPECIF_T ON SPECIF_T AFTER INSERT AS BEGIN RETURN END")
        Assert.Equal("TG_SPECIF_T", Rows("SELECT O.NAME, O.ID FROM SYSOBJECTS O INNER JOIN SYSOBJECTS OO ON O.PARENT_OBJ = OO.ID WHERE OO.NAME = 'SPECIF_T' AND O.XTYPE = 'TR'").Rows(0)(0))
        Assert.Equal(1, Rows("SELECT S.NAME, S.ID FROM SYSINDEXES S INNER JOIN SYSOBJECTS O ON S.ID = O.ID WHERE O.TYPE = 'U' AND S.ROWS > 0 AND O.NAME = 'SPECIF_T'").Rows.Count)
        Dim Id As Integer = CInt(Pd.GetDataScalar("SELECT ID FROM dbo.sysobjects WHERE NAME = 'V_SPECIF_T'", False, False, 30000))
        Assert.Contains("CREATE VIEW", CStr(Rows("SELECT DEFINITION FROM sys.sql_modules WHERE OBJECT_ID = " & Id).Rows(0)(0)))
        Assert.Contains("CREATE VIEW", CStr(Rows("SELECT TEXT FROM dbo.syscomments WHERE ID = " & Id & " ORDER BY colid").Rows(0)(0)))
        ' The table list includes views, and its NBL column holds the row count, 2 for SPECIF_T.
        Dim Tables As DataTable = Rows(GlobalFunctions.SQL_GetTable(False, True))
        Assert.Equal(2L, CLng(Tables.Select("NAME = 'SPECIF_T'")(0)("NBL")))
        Assert.Contains(Tables.Rows.Cast(Of DataRow), Function(R) R("NAME") = "V_SPECIF_T")
        Dim Cols As DataTable = Rows(GlobalFunctions.SQL_GetColumn("SPECIF_T"))
        ' Row 1 of the column list is CODE, the second column after ID.
        Assert.Equal("nvarchar(50)", Cols.Rows(1)("DATA_TYPE").ToString.ToLower)
        Assert.Contains("'A'", Cols.Rows(1)("COLUMN_DEFAULT").ToString)
        ' Worked example: ORDER BY 2,1 gives SPECIF_T (0), V_SPECIF_T (1) and NewValue (999), so
        ' row 1 is the view.
        Assert.Equal("V_SPECIF_T", Rows("SELECT TABLE_NAME, IIF(TABLE_TYPE = 'BASE TABLE', 0, 1) __IMG FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE '%SPECIF_T' UNION SELECT 'NewValue', 999 ORDER BY 2,1").Rows(1)(0))
        Assert.Equal("@MOT", Rows("SELECT PARAMETER_NAME FROM INFORMATION_SCHEMA.PARAMETERS WHERE SPECIFIC_NAME = 'QueryGetDepedency' AND ISNULL(PARAMETER_NAME,'') <> ''").Rows(0)(0))
        Dim Dep As DataTable = Rows("EXEC QueryGetDepedency 'SPECIF_T'")
        Assert.Equal("SQL Server", Dep.Rows(0)("Type"))
        ' The dependency list shows the view under its own object ID in __ID.
        Assert.Equal(Id, CInt(Dep.Select("name = 'V_SPECIF_T'").Single()("__ID")))
        Exec("EXEC Sys_Optimisation 'SPECIF_T'")
        Exec("ALTER TABLE [SPECIF_T] DROP CONSTRAINT [SPECIF_T_CODE]")
        Exec("ALTER TABLE SPECIF_T ALTER COLUMN [CODE] Nvarchar(255) NOT NULL")
        ' The trigger and the view are still there after the column is altered.
        Assert.Equal(2, Rows("SELECT NAME FROM dbo.sysobjects WHERE NAME IN ('TG_SPECIF_T', 'V_SPECIF_T')").Rows.Count)
    End Sub
    <Fact>
    Public Sub TypedText_IsColouredAsSql()
        Using Ed = NewEditor("")
            Dim Pq As PolyQuery = Ed.CurrentPolyQuery
            ' The characters come from the string, not the key codes, so Shift+D1 stands for '1'
            ' here.
            TypeKeys(Pq, "SELECT 1", Windows.Forms.Keys.S, Windows.Forms.Keys.E, Windows.Forms.Keys.L, Windows.Forms.Keys.E, Windows.Forms.Keys.C, Windows.Forms.Keys.T, Windows.Forms.Keys.Space, Windows.Forms.Keys.Shift Or Windows.Forms.Keys.D1)
            Assert.Equal("SELECT 1", Pq.Text)
            ' The control is drawn to a bitmap and strongly blue pixels (B > 200, R and G < 80)
            ' are counted; more than 10 shows the keyword is painted blue, and the count is given
            ' as the failure message.
            Using Bmp As New Drawing.Bitmap(Pq.Width, Pq.Height)
                Pq.DrawToBitmap(Bmp, New Drawing.Rectangle(0, 0, Pq.Width, Pq.Height))
                Dim Blue As Integer = 0
                For X = 0 To Bmp.Width - 1
                    For Y = 0 To Bmp.Height - 1
                        Dim C As Drawing.Color = Bmp.GetPixel(X, Y)
                        If C.B > 200 AndAlso C.R < 80 AndAlso C.G < 80 Then Blue += 1
                    Next
                Next
                Assert.True(Blue > 10, Blue.ToString)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TypingAliasDotOrInsertTable_ListsTheTableColumns()
        Using Ed = NewEditor("SELECT * FROM SPECIF_T T WHERE T")
            Dim Pq As PolyQuery = Ed.CurrentPolyQuery
            Pq.SelectionStart = Pq.Text.Length
            ' A dot after the alias T opens the completion list in "COL" mode, filled with
            ' SPECIF_T's columns in table order.
            TypeKeys(Pq, ".", Windows.Forms.Keys.Decimal)
            Assert.True(Pq.LB.Visible)
            Assert.Equal("COL", Pq.LB.Tag)
            Assert.Equal({"ID", "CODE"}, Pq.LB.Pg.CurrentDt.Rows.Cast(Of DataRow).Select(Function(R) CStr(R(0))).ToArray)
        End Using
        ' A space after the table of an INSERT INTO lists that table's columns.
        Using Ed = NewEditor("INSERT INTO SPECIF_T")
            Dim Pq As PolyQuery = Ed.CurrentPolyQuery
            Pq.SelectionStart = Pq.Text.Length
            TypeKeys(Pq, " ", Windows.Forms.Keys.Space)
            Assert.Equal("COL", Pq.LB.Tag)
            Assert.Equal({"ID", "CODE"}, Pq.LB.Pg.CurrentDt.Rows.Cast(Of DataRow).Select(Function(R) CStr(R(0))).ToArray)
        End Using
    End Sub

    ' A table picked in the list is written with the space that follows it.
    <Fact>
    Public Sub ListPick_WritesTheNameAndASpace()
        Using Ed = NewEditor("SELECT * FROM")
            Dim Pq As PolyQuery = Ed.CurrentPolyQuery
            Pq.SelectionStart = Pq.Text.Length
            Dim S As Windows.Forms.Keys = Windows.Forms.Keys.Shift
            ' Keys.D8 stands for '_' here. Typing " SPECIF_" opens the list in table mode, tagged
            ' "T".
            TypeKeys(Pq, " SPECIF_", Windows.Forms.Keys.Space, S Or Windows.Forms.Keys.S, S Or Windows.Forms.Keys.P, S Or Windows.Forms.Keys.E, S Or Windows.Forms.Keys.C, S Or Windows.Forms.Keys.I, S Or Windows.Forms.Keys.F, Windows.Forms.Keys.D8)
            Assert.Equal("T", Pq.LB.Tag)
            ' The private Lb_ValueValidate is called to stand for picking from the list; the typed
            ' prefix is completed to the full table name rather than having the name appended to
            ' it.
            GetType(PolyQuery).GetMethod("Lb_ValueValidate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Pq, {Nothing, ""})
            Assert.Equal("SELECT * FROM SPECIF_T ", Pq.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TypedKeys_GiveTheCharacterOfTheKeyPress()
        Using Ed = NewEditor("SELECT * FROM SPECIF_T WHERE ID ")
            Dim Pq As PolyQuery = Ed.CurrentPolyQuery
            Pq.SelectionStart = Pq.Text.Length
            ' Shift+Z, Shift+X and D0 are given the characters '<', '>' and '@', so the text shows
            ' the editor writes the key-press character rather than one derived from the key code.
            TypeKeys(Pq, "<> @", Windows.Forms.Keys.Shift Or Windows.Forms.Keys.Z, Windows.Forms.Keys.Shift Or Windows.Forms.Keys.X, Windows.Forms.Keys.Space, Windows.Forms.Keys.D0)
            Assert.Equal("SELECT * FROM SPECIF_T WHERE ID <> @", Pq.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CtrlZ_UndoesAndCtrlY_Redoes()
        Using Ed = NewEditor("SELECT 1")
            Dim Pq As PolyQuery = Ed.CurrentPolyQuery
            Pq.SelectionStart = Pq.Text.Length
            ' ChrW(26) and ChrW(25) are the control characters for Ctrl+Z and Ctrl+Y; one undo
            ' removes the single typed "2", and the redo puts it back.
            TypeKeys(Pq, "2" & ChrW(26), Windows.Forms.Keys.Shift Or Windows.Forms.Keys.D2, Windows.Forms.Keys.Control Or Windows.Forms.Keys.Z)
            Assert.Equal("SELECT 1", Pq.Text)
            TypeKeys(Pq, ChrW(25), Windows.Forms.Keys.Control Or Windows.Forms.Keys.Y)
            Assert.Equal("SELECT 12", Pq.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ReplaceArobase_EditorTakesAClick()
        GlobalFunctions.Pold = Pd
        Using Ra As New ReplaceArobase
            Ra.Show()
            Ra.Pqy.Text = "'ABC'"
            ' A left click at x = 400, past the end of the 5-character text, puts the caret at 5,
            ' the end.
            GetType(Windows.Forms.Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ra.Pqy, {New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 400, 5, 0)})
            Assert.Equal(5, Ra.Pqy.SelectionStart)
        End Using
    End Sub

    ' "Remplacer les @" answered 7.25 for @Q and 9 for @QMAX: each name takes its own value.
    <Fact>
    Public Sub ReplaceArobase_NameSharingAStartKeepsItsOwnValue()
        ' While the click below runs, the timer answers each open dialog: a title ending in "@Q"
        ' gets 7.25 and any other gets 9. Because "@QMAX" starts with "@Q", the test checks that
        ' replacing @Q leaves @QMAX whole.
        Using Ed = NewEditor("SELECT CODE FROM SPECIF_T WHERE ID <> @Q AND ID < @QMAX "), T As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler T.Tick, Sub()
                                   Dim Ra As ReplaceArobase = Windows.Forms.Application.OpenForms.OfType(Of ReplaceArobase).FirstOrDefault(Function(F) F.Visible)
                                   If Ra Is Nothing Then Return
                                   Ra.Pqy.Text = If(Ra.Text.EndsWith("@Q"), "7.25", "9")
                                   Ra.BtnOk.PerformClick()
                               End Sub
            T.Start()
            Dim Pq As PolyQuery = Ed.CurrentPolyQuery
            Pq.TsReplaceArobase.PerformClick()
            Assert.Equal("SELECT CODE FROM SPECIF_T WHERE ID <> 7.25 AND ID < 9 ", Pq.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Test_SchemaOnlyUpdateLeavesTheRow()
        Exec("CREATE TABLE SPECIF_T([ID] Int IDENTITY (1,1) NOT NULL PRIMARY KEY, [SOLDE] Decimal(18,2) NULL) INSERT SPECIF_T(SOLDE) SELECT 120.5")
        ' With these arguments the UPDATE returns a non-null table, yet SOLDE stays 120.5, so the
        ' statement is not applied to the row.
        Assert.NotNull(Pd.GetDataQuery("UPDATE SPECIF_T SET SOLDE = SOLDE + 1", Nothing, True, True, False, Nothing, 30000, False, False))
        Assert.Equal(120.5D, CDec(Rows("SELECT SOLDE FROM SPECIF_T").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub SearchBox_FindsNextAndReplaces()
        Using Ed = NewEditor("SELECT CODE FROM SPECIF_T WHERE CODE = 'A'")
            Dim Pq As PolyQuery = Ed.CurrentPolyQuery
            ' The search ignores case. "SELECT " is 7 characters, so the first CODE starts at 7;
            ' the next one, after "FROM SPECIF_T WHERE ", starts at 32.
            Pq.ViewSearch("code")
            Assert.Equal(7, Pq.SelectionStart)
            Pq.SearchForm.BtnNext.PerformClick()
            Assert.Equal(32, Pq.SelectionStart)
            ' Find with a replacement replaces every match and returns their number, 2 here.
            Assert.Equal(2, Pq.Find("CODE", 0, "LIBELLE"))
            Assert.Equal("SELECT LIBELLE FROM SPECIF_T WHERE LIBELLE = 'A'", Pq.Text)
            Pq.SearchForm.Close()
            ' Closing the search form sets the editor's SearchForm back to Nothing.
            Assert.Null(Pq.SearchForm)
        End Using
    End Sub

    <Fact>
    Public Sub Execute_ShowsTheRows()
        Using Ed = NewEditor("SELECT * FROM SPECIF_T")
            Ed.ExecuteQuery("")
            ' The button reads "Annuler" while a query runs and goes back to "Executer" when it
            ' ends, so that text tells when the run is over.
            WaitFor(Function() Ed.TSExecute.Text = "Executer")
            Assert.Equal(2, Ed.CurrentPg.CurrentDt.Rows.Count)
            ' Showing rows expands the result panel.
            Assert.False(Ed.CurrentSp.Panel2Collapsed)
        End Using
    End Sub

    <Fact>
    Public Sub Execute_CreateBecomesAlterOnlyWhenTheScriptStartsWithIt()
        Using Ed = NewEditor("CREATE VIEW V_SPECIF_T AS SELECT 1 A"), Closer = ActionTests.CloseWhenShown(Of PolyMsg)(Sub(F) F.DialogResult = Windows.Forms.DialogResult.OK)
            Ed.ExecuteQuery("")
            WaitFor(Function() Ed.TSExecute.Text = "Executer")
            ' After the view is created, the CREATE at the head of the script is turned into
            ' ALTER, so running it again alters the view.
            Assert.Equal("ALTER VIEW V_SPECIF_T AS SELECT 1 A", Ed.CurrentPolyQuery.Text)
            ' A CREATE after a DROP leaves the script as it is.
            Dim Script As String = "DROP VIEW V_SPECIF_T" & vbCr & "GO" & vbCr & "CREATE VIEW V_SPECIF_T AS SELECT 2 A"
            Ed.CurrentPolyQuery.Text = Script
            ' The closer is started again so the dialog answer also covers the second run.
            Closer.Start()
            Ed.ExecuteQuery("")
            WaitFor(Function() Ed.TSExecute.Text = "Executer")
            Assert.Equal(Script, Ed.CurrentPolyQuery.Text)
            Assert.Equal(2, CInt(Pd.GetDataScalar("SELECT A FROM V_SPECIF_T", False, False, 30000)))
        End Using
    End Sub

    <Fact>
    Public Sub Alter_OpensTheProcedureWithOnlyItsHeaderAltered()
        Using Ed = NewEditor("")
            Exec("CREATE PROCEDURE P_SPECIF_T AS BEGIN CREATE TABLE #T (A INT) END")
            Dim Id As Integer = CInt(Pd.GetDataScalar("SELECT ID FROM dbo.sysobjects WHERE NAME = 'P_SPECIF_T'", False, False, 30000))
            Ed.Alter("ALTER", Id, "P_SPECIF_T", False)
            ' Only the header's CREATE becomes ALTER; the CREATE TABLE inside the body is left
            ' alone.
            Assert.Equal("ALTER PROCEDURE P_SPECIF_T AS BEGIN CREATE TABLE #T (A INT) END", Ed.CurrentPolyQuery.Text)
        End Using
    End Sub

    <Fact>
    Public Sub XmlExport_OfAFailedQueryStopsAfterItsError()
        Using Ed = NewEditor("SELECT * FROM SPECIF_NONE"), Closer = ActionTests.CloseWhenShown(Of PolyMsg)(Sub(F) F.DialogResult = Windows.Forms.DialogResult.No)
            Ed.TsXml.PerformClick()
            ' The export dialog is answered No, and after the failed query no result table is set.
            Assert.Null(Ed.CurrentPg.CurrentDt)
        End Using
    End Sub

    ' In OK/Cancel mode, closing the other tabs from a second tab keeps the first, which holds the query to return.
    <Fact>
    Public Sub CloseOthers_KeepsTheFirstTabInOkCancelMode()
        Using Ed = NewEditor("SELECT 1")
            Ed.ShowOkCancel = True
            ' Each added tab becomes current, so the close is triggered from "Trois".
            Ed.AddRtb("SELECT 2", "Deux", False)
            Ed.AddRtb("SELECT 3", "Trois", False)
            Ed.TSCloseAll.PerformClick()
            ' What remains is the first tab followed by the tab the command came from.
            Assert.Equal({"Requête", "Trois"}, Ed.Tc.TabPages.Cast(Of Windows.Forms.TabPage).Select(Function(T) T.Text).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub Execute_AgainCancelsTheRunningQuery()
        Using Ed = NewEditor("DECLARE @X INT" & vbCr & "WAITFOR DELAY '00:00:30'" & vbCr & "SELECT 1 A")
            Dim Start As Date = Now
            Ed.ExecuteQuery("")
            ' Running a 30-second WAITFOR turns the button into a cancel button; calling
            ' ExecuteQuery again while it runs cancels it.
            Assert.Equal("Annuler", Ed.TSExecute.Text)
            WaitFor(Function() False, 1)
            Ed.ExecuteQuery("")
            Assert.Equal("Requête annulée par l'utilisateur.", Ed.SST_Infos.Text)
            WaitFor(Function() False, 2)
            Assert.True(Ed.CurrentSp.Panel2Collapsed)
            ' The cancel leaves the result panel collapsed and no PolyMsg open, and finishing in
            ' under 20 seconds shows the 30-second wait was interrupted.
            Assert.Empty(Windows.Forms.Application.OpenForms.OfType(Of PolyMsg))
            Assert.True((Now - Start).TotalSeconds < 20)
            ' Cancelled as it starts and run again at once: the cancelled run, ending during the new one, leaves it its own rows.
            Ed.ExecuteQuery("DECLARE @X INT" & vbCr & "WAITFOR DELAY '00:00:01'" & vbCr & "SELECT 1 A")
            ' The 30 ms pause lets the 1-second run start before it is cancelled. The next call
            ' starts a 3-second query, and its 2 SPECIF_T rows must be the ones shown; the ?.
            ' makes a missing table fail the assertion rather than throw.
            Threading.Thread.Sleep(30)
            Ed.ExecuteQuery("")
            Ed.ExecuteQuery("DECLARE @X INT" & vbCr & "WAITFOR DELAY '00:00:03'" & vbCr & "SELECT * FROM SPECIF_T")
            WaitFor(Function() Ed.TSExecute.Text = "Executer")
            Assert.Equal(2, Ed.CurrentPg.CurrentDt?.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TableDesigner_OpensATableAndShapesANewColumn()
        Using Ed = NewEditor("")
            Ed.TSNewTable.PerformClick()
            ' The designer grid lists one row per column definition, with columns such as
            ' FIELDNAME.
            Dim P As PolyGrid = Ed.CurrentPolyQuery
            Assert.Equal("Nouvelle Table", Ed.Tc.SelectedTab.Text)
            Assert.True(P.CurrentDt.Columns.Contains("FIELDNAME"))
            Ed.TableCreateMode("SPECIF_T")
            P = Ed.CurrentPolyQuery
            Assert.Equal("SPECIF_T", P.Tag)
            Dim Id As DataRow = P.CurrentDt.Select("FIELDNAME = 'ID'").Single
            Assert.True(CBool(Id!PRIMARYKEY) AndAlso CBool(Id!IDENTITY))
            ' The default is shown in the form the server stores it, with parentheses, "('A')".
            Assert.Equal("('A')", P.CurrentDt.Select("FIELDNAME = 'CODE'").Single!DEFAULTVALUE)
            P.CurrentDr = P.CurrentDt.Rows.Add()
            P.CurrentDr!FIELDNAME = "code client"
            P.CurrentDr!DATATYPE = "nvarchar(50)"
            P.CurrentDr!IDENTITY = True
            ' On validation the name "code client" becomes "CODE_CLIENT", and the identity flag
            ' forces the type to int and the column to NOT NULL; __Modify__ marks the row as
            ' changed.
            P.EventValueValidate(True)
            Assert.Equal({"CODE_CLIENT", "int", "False", "True"}, {P.CurrentDr!FIELDNAME, P.CurrentDr!DATATYPE, P.CurrentDr!NULLAUTHORIZED.ToString, P.CurrentDr!__Modify__.ToString})
        End Using
    End Sub

    ' A column whose type changes keeps its default, which is dropped before the change and added again after it.
    <Fact>
    Public Sub TableDesigner_ChangesTheTypeOfAColumnWithADefault()
        Dim Closer As Windows.Forms.Timer = Nothing
        ' Closer is declared before it is assigned so the callback can restart it: each PolyMsg is
        ' answered Yes and the timer is started again for the next one.
        Closer = ActionTests.CloseWhenShown(Of PolyMsg)(Sub(F)
                                                             F.DialogResult = Windows.Forms.DialogResult.Yes
                                                             Closer.Start()
                                                         End Sub)
        Using Ed = NewEditor(""), Closing As IDisposable = Closer
            Ed.TableCreateMode("SPECIF_T")
            Dim P As PolyGrid = Ed.CurrentPolyQuery
            ' A current cell is set before the CODE row is selected.
            P.CurrentCell = GlobalPolymorphe.GetCellByRowColum(P, 1, 1)
            P.CurrentDr = P.CurrentDt.Select("FIELDNAME = 'CODE'").Single
            P.CurrentDr!DATATYPE = "varchar(50)"
            P.EventValueValidate("varchar(50)")
            ' Running applies the designer's changes to the table; the checks below show the type
            ' is now varchar(50) and the 'A' default is still there.
            Ed.ExecuteQuery("")
        End Using
        Dim Code As DataRow = Rows(GlobalFunctions.SQL_GetColumn("SPECIF_T")).Rows(1)
        Assert.Equal("varchar(50)", Code("DATA_TYPE").ToString.ToLower)
        Assert.Contains("'A'", Code("COLUMN_DEFAULT").ToString)
    End Sub

    <Fact>
    Public Sub QueryAction_SavesItsParameters()
        Dim Dt As New DataTable
        Dt.Columns.Add("PARAMETERS")
        Dim Dr As DataRow = Dt.Rows.Add("")
        Using Aq As New ActionQuery
            ' The editor reads and writes its settings through the row's PARAMETERS column.
            Aq.LoadData(Dr, Nothing)
            Aq.Pg.CurrentDr("SQL") = "UPDATE SPECIF_T SET CODE = 'C'"
            ' Validating the SQL cell, then disposing the first editor, is enough for the row to
            ' carry the SQL to a second editor, which also shows the TYPE "Exécuter".
            Aq.Pg.EventValueValidate(Aq.Pg.CurrentDr("SQL"))
        End Using
        Using Aq As New ActionQuery
            Aq.LoadData(Dr, Nothing)
            Assert.Equal("UPDATE SPECIF_T SET CODE = 'C'", Aq.Pg.CurrentDr("SQL"))
            Assert.Equal("Exécuter", Aq.Pg.CurrentDr("TYPE"))
        End Using
    End Sub
End Class
