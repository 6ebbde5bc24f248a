' Hosts a tabbed SQL editor in which each query tab pairs a PolyQuery text editor with a read-only
' results PolyGrid, while table-design tabs hold a PolyGrid of column definitions directly on the
' page. A run writes its text to a recovery file and starts a background task on a new PolyData
' connection. One of two 100 ms timers then polls ExecIsOk before the UI thread shows messages or
' loads the grid; the fields ExecIsOk, ResultExec, MsgExec, QueryExec, DtExec and TpsExec carry
' results from the task to the timer. Editor settings live in one parameter row, saved to
' configuration and pushed to every editor. Table tabs turn grid edits into CREATE or ALTER TABLE
' statements and then reload the structure from the database.
Imports SQPZFunctions
Imports SQPZFunctions.Appli

Public Class PolyQueryEditor2
    ''' <summary>
    ''' Editor settings table; the code reads only its first row, filled in New from saved
    ''' configuration or from defaults, and hands that row to each PolyQuery through LoadParameters.
    ''' </summary>
    Private _DtParameters As DataTable
    ''' <summary>
    ''' Grid passed to New, or Nothing; ExecuteQuery checks its table name to restrict what may run.
    ''' </summary>
    Private _CallPg As PolyGrid
    ''' <summary>
    ''' Connection of the run in progress, a new one per run. Background tasks compare their own
    ''' connection with this field to know whether they are still the current run, and because it is
    ''' WithEvents its warnings reach PoldExec_Warning.
    ''' </summary>
    Friend WithEvents PoldExec As PolyData
    ''' <summary>
    ''' Set False before a run starts and True by the background task as its last step; both timers
    ''' poll it.
    ''' </summary>
    Dim ExecIsOk As Boolean
    ''' <summary>
    ''' Row count of the last batch run; -2 is treated as failure and suppresses the summary
    ''' message.
    ''' </summary>
    Dim ResultExec As Integer
    ''' <summary>
    ''' Accumulates one line per successful batch; shown once the batch run ends.
    ''' </summary>
    Dim MsgExec As String
    ''' <summary>
    ''' Text of the last non-empty batch, which TimerExec_Tick checks for a CREATE.
    ''' </summary>
    Dim QueryExec As String
    ''' <summary>
    ''' Table returned by a data run, or Nothing when none came back.
    ''' </summary>
    Dim DtExec As DataTable
    Dim TpsExec As String = ""
    Friend WithEvents TimerExec As New Timer
    Friend WithEvents TimerData As New Timer
    Public LastWindowsState As FormWindowState
    ''' <summary>
    ''' Holds the text of the run in progress. TimerCommon deletes it when a run ends or is
    ''' cancelled, so a file still present at the next load means a run never finished, and its text
    ''' is offered back.
    ''' </summary>
    Dim TempFile As String = Application.StartupPath + "\ExecQuery.SQL"
    ''' <summary>
    ''' Prefixes that, when the text fails as a condition, mark it as an expression to wrap in
    ''' SELECT.
    ''' </summary>
    Dim SQLWordStart() As String = {"DBO.", "#", "(", "{", "'"}
    ''' <summary>
    ''' Reset to True before the clipboard table is created; success is reported only if it is still
    ''' True afterwards.
    ''' </summary>
    Private TableCLipOk As Boolean

    ''' <summary>
    ''' Setting DialogResult before Close lets a caller that showed the form modally tell a confirm
    ''' from a cancel.
    ''' </summary>
    Private Sub TSOk_Click(sender As Object, e As EventArgs) Handles TSOk.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub TSCancel_Click(sender As Object, e As EventArgs) Handles TSCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Keeps the toolbar in step with the active tab: query tabs enable the text tools and take
    ''' undo/redo state from the editor's lists, while table-design tabs, whose page holds a
    ''' PolyGrid directly, disable them.
    ''' </summary>
    Private Sub Tc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Tc.SelectedIndexChanged
        Dim PGT As PolyQuery

        PGT = Nothing

        ' LB of every query tab's editor is hidden on each switch, whichever tab is chosen.
        For Each Tb As TabPage In Tc.TabPages
            If Tb.Controls(0).GetType IsNot GetType(PolyGrid) Then
                PGT = CType(CType(Tb.Controls(0), SplitContainer).Panel1.Controls(0), PolyQuery)
                PGT.LB.Visible = False
            End If
        Next


        ' With no selected tab, only undo and redo are turned off.
        If Not Tc.SelectedTab Is Nothing Then
            If Tc.SelectedTab.Controls(0).GetType IsNot GetType(PolyGrid) Then
                PGT = CType(CType(Tc.SelectedTab.Controls(0), SplitContainer).Panel1.Controls(0), PolyQuery)
                TSUndoT.Enabled = PGT.UndoList.Count > 0
                TSRedoT.Enabled = PGT.RedoList.Count > 0
                TSSaveT.Enabled = True
                TSCutT.Enabled = True
                TSCopyT.Enabled = True
                TSPasteT.Enabled = True
                TSParameters.Enabled = True
                TSSearchT.Enabled = True
                TSMark.Enabled = True
                TSDemark.Enabled = True
                TS_ViewResult.Enabled = True
                TSTest.Enabled = True
                TsXml.Enabled = True
                TSSnippetsT.Enabled = True

            Else
                TSSaveT.Enabled = False
                TSCutT.Enabled = False
                TSCopyT.Enabled = False
                TSPasteT.Enabled = False
                TSParameters.Enabled = False
                TSSearchT.Enabled = False
                TSMark.Enabled = False
                TSDemark.Enabled = False
                TSUndoT.Enabled = False
                TSRedoT.Enabled = False
                TS_ViewResult.Enabled = False
                TSTest.Enabled = False
                TsXml.Enabled = False
                TSSnippetsT.Enabled = False
            End If
        Else
            TSUndoT.Enabled = False
            TSRedoT.Enabled = False
        End If
        ' PGT ends as the selected tab's editor or, when a table tab is selected, as the last
        ' query tab met in the loop; that editor gets focus.
        If Not PGT Is Nothing Then PGT.Focus()

    End Sub


    ''' <summary>
    ''' Runs after an edit in the settings grid: the edited row is loaded into every query tab, then
    ''' the whole parameter table is serialized to XML under the Polyquery2Parameters configuration
    ''' key, which New reads back.
    ''' </summary>
    Private Sub Pg_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg.ValueValidate
        Dim Tb As TabPage, Pq As PolyQuery
        For Each Tb In Tc.TabPages
            ' Table-design tabs hold no editor and are skipped.
            If TypeOf Tb.Controls(0) IsNot SplitContainer Then Continue For
            Pq = CType(CType(Tb.Controls(0), SplitContainer).Panel1.Controls(0), PolyQuery)
            Pq.LoadParameters(P.CurrentDr)

        Next

        Pold.SetConfig("Polyquery2Parameters", XmlUtilities.GetDatatableToXml(_DtParameters, True).OuterXml)
    End Sub

    Private Sub PolyQueryEditor2_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Call CurrentPolyQuery.Focus()
    End Sub

    ''' <summary>
    ''' MouseDown splits the button in two. A press left of its rightmost 20 pixels opens an empty
    ''' tab at once, and the right part is left to the drop-down. With a width of 100, X 80 opens a
    ''' tab and X 81 does not.
    ''' </summary>
    Private Sub TSNewT_MouseDown(sender As Object, e As MouseEventArgs) Handles TSNewT.MouseDown
        If e.X <= TSNewT.Width - 20 Then
            TSNewT.HideDropDown()
            AddRtb("", "Nouvelle Requête", False)
        End If
    End Sub

    ''' <summary>
    ''' Loads a .SQL file into a new tab titled with its path; on a read error the message is shown
    ''' and no tab is added.
    ''' </summary>
    Private Sub TSOpenT_Click(sender As Object, e As EventArgs) Handles TSOpenT.Click
        Dim D As New OpenFileDialog

        D.Filter = "Query(*.SQL)|*.SQL"
        If D.ShowDialog = DialogResult.OK Then
            Try
                AddRtb(My.Computer.FileSystem.ReadAllText(D.FileName), D.FileName, False)
            Catch ex As Exception
                PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
        End If

        D.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the current editor's whole text, not only the selection, to the chosen file,
    ''' replacing its contents.
    ''' </summary>
    Private Sub TSSave_Click(sender As Object, e As EventArgs) Handles TSSaveT.Click
        Dim Fr As IO.StreamWriter
        Dim D As New SaveFileDialog

        D.Filter = "Query(*.SQL)|*.SQL"
        D.DefaultExt = "SQL"
        If D.ShowDialog = DialogResult.OK Then
            Try
                Fr = New IO.StreamWriter(D.FileName)
                Fr.Write(CurrentPolyQuery.Text)
                Fr.Flush()
                Fr.Close()
            Catch ex As Exception
                PolyMessage(ex.Message, "PolyQueryEditor.TSSave_Click", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
        End If

        D.Dispose()
    End Sub

    ''' <summary>
    ''' Toggles the results pane of the current tab and gives focus back to the editor when the pane
    ''' is hidden.
    ''' </summary>
    Private Sub TS_ViewResult_Click(sender As Object, e As EventArgs) Handles TS_ViewResult.Click
        CurrentSp.Panel2Collapsed = Not CurrentSp.Panel2Collapsed
        If CurrentSp.Panel2Collapsed Then CurrentPolyQuery.Focus()
    End Sub

    Private Sub TSCutT_Click(sender As Object, e As EventArgs) Handles TSCutT.Click
        CurrentPolyQuery.Cut()
    End Sub

    Private Sub TSCopyT_Click(sender As Object, e As EventArgs) Handles TSCopyT.Click
        CurrentPolyQuery.Copy()
    End Sub
    Private Sub TSPasteT_Click(sender As Object, e As EventArgs) Handles TSPasteT.Click
        CurrentPolyQuery.Paste()
    End Sub
    Private Sub TSUndoT_Click(sender As Object, e As EventArgs) Handles TSUndoT.Click
        CurrentPolyQuery.Undo()
    End Sub

    Private Sub TSRedoT_Click(sender As Object, e As EventArgs) Handles TSRedoT.Click
        CurrentPolyQuery.Redo()
    End Sub

    Private Sub TSExecute_Click(sender As Object, e As EventArgs) Handles TSExecute.Click
        ' An empty argument makes ExecuteQuery take the selection or else the whole text.
        ExecuteQuery("")
    End Sub

    ''' <summary>
    ''' Like the Test of PolyQueryProperty: the selection, or else the text, is run and only the verdict is shown.
    ''' </summary>
    Private Sub TSTest_Click(sender As Object, e As EventArgs) Handles TSTest.Click
        Dim SQL As String = If(CurrentPolyQuery.SelectedText <> "", CurrentPolyQuery.SelectedText, CurrentPolyQuery.Text)
        ' The verdict depends only on whether GetDataQuery returns a table; any non-Nothing result
        ' counts as correct.
        If Pold.GetDataQuery(SQL, Nothing, True, True, False, Nothing, 30000, False, False) IsNot Nothing Then
            PolyMessage("Votre requête est correcte", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Else
            PolyMessage("Vous avez une erreur dans votre requête", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If
    End Sub


    ''' <summary>
    ''' Builds a database table from clipboard text. It asks for a name (upper-cased), offers to
    ''' drop an existing object with that name, creates the table and offers to open it with a
    ''' SELECT.
    ''' </summary>
    Private Sub TSTableClip_Click(sender As Object, e As EventArgs) Handles TSTableClip.Click
        If My.Computer.Clipboard.ContainsText Then
            Dim T = My.Computer.Clipboard.GetText
            Dim L() As String = T.Split(vbCrLf)
            If L.Length >= 1 Then
                Dim F = PolyInputBox("Nom pour votre Table", "Polymorphe 3.0", Nothing, "", False).ToUpper
                If F <> "" Then
                    ' The name found in sysobjects, upper-cased, is compared with the requested
                    ' one; the empty Isnull default means no match. Declining the overwrite ends
                    ' the command with nothing created.
                    If Isnull(Pold.GetDataScalar("SELECT NAME FROM dbo.sysobjects WHERE NAME = '" & F.Replace("'", "''") & "'", False, False, 30000), "").ToString.ToUpper = F Then
                        If PolyMessage(App.Traduction("Attention, une table ou une vue porte déjà ce nom (") & F & ")." & vbCr & App.Traduction("Voulez-vous l'écraser?"), "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            ' The name is bracketed with any ] doubled before the DROP.
                            Pold.ExecuteQuery("DROP TABLE " + "[" + F.Replace("]", "]]") + "]", False, 0)
                        Else
                            Exit Sub
                        End If
                    End If
                    TableCLipOk = True
                    ' Rows are split on vbCrLf and fields on vbTab.
                    Pold.CreateTableFromDatas(F, T, vbCrLf, vbTab)
                    If TableCLipOk Then
                        SST_Progress.Value = 100
                        SST_Infos.Text = "Traitement Terminé - Table " + F + " créé"
                        If PolyMessage("Intégration Terminée, voulez-vous ouvrir la table ?", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                            ExecuteQuery("SELECT * FROM " & F)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Permet de sauvegrader le texte sélectionné dans le code Snippets
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub TSSnippets_Click(sender As Object, e As EventArgs) Handles TSSnippetsT.Click
        ' Stores the selection as a snippet row in SYS_LISTE under the 'PolyQueryEditor_Snippets'
        ' list, keyed by the name the user gives. The PolyGrid test excludes table-design tabs,
        ' where CurrentPolyQuery is a grid.
        If CurrentPolyQuery IsNot Nothing AndAlso CurrentPolyQuery.GetType IsNot GetType(PolyGrid) Then
            If CurrentPolyQuery.SelectedText <> "" Then
                Dim L As String = PolyInputBox("Désignation pour votre Code ?", "Polymorphe 2.0", Nothing, "", False)
                If L <> "" Then
                    ' A count of 1 means the name is taken, and nothing is written; both the name
                    ' and the code have quotes doubled before being placed in the SQL.
                    If Pold.GetDataScalar("SELECT COUNT(*) FROM SYS_LISTE WHERE SYS_LISTE = 'PolyQueryEditor_Snippets' AND VALEUR = '" & L.Replace("'", "''") & "'", False, False, 30000) = 1 Then
                        PolyMessage(App.Traduction("Ce Code existe déjà, vous devez le modifier"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Else
                        Pold.ExecuteQuery(
                            "INSERT SYS_LISTE(SYS_LISTE, VALEUR, OBSERVATION) " &
                             "SELECT 'PolyQueryEditor_Snippets','" + L.Replace("'", "''") + "','" + CurrentPolyQuery.SelectedText.Replace("'", "''") + "'", False, 0)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub TSSearchT_Click(sender As Object, e As EventArgs) Handles TSSearchT.Click
        ' Opens the editor's search with the selection as its starting text.
        CurrentPolyQuery.ViewSearch(CurrentPolyQuery.SelectedText)

    End Sub

    Private Sub TSMark_Click(sender As Object, e As EventArgs) Handles TSMark.Click
        MarkDemark(True)
    End Sub

    Private Sub TSDemark_Click(sender As Object, e As EventArgs) Handles TSDemark.Click
        MarkDemark(False)
    End Sub

    Private Sub MarkDemark(Mark As Boolean)
        Dim TempS As String, Marque As String = ""
        Dim M As PolyQuery = CType(CurrentPolyQuery, PolyQuery)
        TempS = M.SelectedText

        If My.Computer.Keyboard.CtrlKeyDown Then
            If Mark Then
                M.Text = M.Text.Substring(0, M.SelectionStart) + "/*" + M.SelectedText + "*/" + M.Text.Substring(M.SelectionStart + M.SelectionLength)
                M.SelectionLength += 4
            Else
                M.Text = M.Text.Substring(0, M.SelectionStart) + M.SelectedText.Replace("/*", "").Replace("*/", "") + M.Text.Substring(M.SelectionStart + M.SelectionLength)
                M.SelectionLength -= 4
            End If
        Else
            ' With no selection, '--' is inserted at the caret for both mark and unmark.
            If TempS = "" Then
                Marque = "--"
            Else
                If Mark Then
                    ' Each line split on vbCr gets '--' unless it already starts with one: 'a' &
                    ' vbCr & '--b' becomes '--a' & vbCr & '--b' & vbCr, and the last vbCr is
                    ' trimmed below. Unmarking removes every '--' in the selection, including any
                    ' in mid-line.
                    For Each T As String In TempS.Split(vbCr)
                        If Not T.StartsWith("--") Then T = "--" & T
                        Marque &= T & vbCr
                    Next
                Else
                    Marque = TempS.Replace("--", "")
                End If
            End If
            If Marque.EndsWith(vbCr) Then Marque = Marque.Substring(0, Marque.Length - 1)
            M.Text = M.Text.Substring(0, M.SelectionStart) + Marque + M.Text.Substring(M.SelectionStart + M.SelectionLength)
            M.SelectionLength = Marque.Length
        End If
        M.Refresh()
    End Sub


    Private Sub TSHelp_Click(sender As Object, e As EventArgs) Handles TSHelp.Click
        FollowHyperLink("http://msdn.microsoft.com/fr-fr/library/ms174318.aspx")
    End Sub

    ''' <summary>
    ''' Runs the selection or text, waits for the result and copies it to the clipboard as XML
    ''' without schema; when both selection and text are empty nothing happens.
    ''' </summary>
    Private Sub TsXml_Click(sender As Object, e As EventArgs) Handles TsXml.Click
        If CurrentPolyQuery.SelectedText = "" And CurrentPolyQuery.Text = "" Then

        Else
            Dim Fs As String
            ExecuteQuery("")
            ' The query runs on another thread: wait until TimerData has loaded its result.
            Do While TSExecute.Text = "Annuler" : Application.DoEvents() : Loop
            ' A failed query leaves no result, and its error has been shown.
            If CurrentPg.CurrentDt Is Nothing Then Exit Sub
            Dim Ds As New DataSet

            ' The table is added to a DataSet only to use WriteXml, then Tables.Clear removes it,
            ' so the grid's table does not stay attached to that DataSet. The temporary Query.xml
            ' file in the startup folder is deleted once its text is copied.
            Ds.Tables.Add(CurrentPg.CurrentDt)
            Fs = Application.StartupPath + "\Query.xml"
            Ds.WriteXml(Fs, XmlWriteMode.IgnoreSchema)

            CopyToClipboard(My.Computer.FileSystem.ReadAllText(Fs))

            Ds.Tables.Clear()
            IO.File.Delete(Fs)
            PolyMessage(App.Traduction("Les données ont été copiées dans votre presse-papier"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub


    ''' <summary>
    ''' Toggles the settings pane. Opening it loads the parameter table into Pg as editable and
    ''' applies the first row to the current editor. Tag is emptied and IsReadOnly cleared, so
    ''' Pg_DoubleClick ignores double clicks while settings are shown.
    ''' </summary>
    Private Sub TSParameters_Click(sender As Object, e As EventArgs) Handles TSParameters.Click
        Sp.Panel2Collapsed = Not Sp.Panel2Collapsed
        Lbl_Pg.Text = App.Traduction("Paramètres de l'éditeur de requête")
        Pg.Tag = ""
        Pg.IsReadOnly = False
        Pg.Vs.Value = 0

        If Not Sp.Panel2Collapsed Then
            Pg.LoadData(App.Xelt("xPolyQuery2Par"), _DtParameters, False, False, False)
            CurrentPolyQuery.LoadParameters(_DtParameters.Rows(0))
        End If

    End Sub

    ''' <summary>
    ''' Opens a table-design tab: a PolyGrid placed straight on the page, loaded with the empty
    ''' structure table, one row per column, and hooked so that edits are normalized, deletions
    ''' recorded and F5 reaches CreateModifyTable through ExecuteQuery.
    ''' </summary>
    Private Sub TSNewTable_Click(sender As Object, e As EventArgs) Handles TSNewTable.Click
        Dim P As New PolyGrid
        AddHandler P.ValueValidate, AddressOf NewTableValueValidate
        AddHandler P.DeleteDatarow, AddressOf NewTableDeleteDatarow
        AddHandler P.KeyUp, AddressOf Pg_KeyUp
        P.LoadData(App.Xelt("xTable"), TablesDefinition.GetTableStructure(), True, True, True)
        P.Dock = DockStyle.Fill
        Dim TP As New TabPage("Nouvelle Table")
        TP.Controls.Add(P)
        Tc.TabPages.Add(TP)
        Tc.SelectedTab = TP
    End Sub


    ''' <summary>
    ''' Permet de transformer une table en ModeModify
    ''' </summary>
    ''' <param name="TableName"></param>
    Public Sub TableCreateMode(TableName As String)
        ' Opens a design tab for an existing table. A new table tab is made, its rows are cleared
        ' and refilled from INFORMATION_SCHEMA.COLUMNS, and the table name goes into Tag, which
        ' makes CreateModifyTable alter rather than create.
        TSNewTable_Click(Nothing, Nothing)

        Dim P As PolyGrid = CType(Tc.SelectedTab.Controls(0), PolyGrid),
M As DataTable = P.CurrentDt, TSchema, TContraint As DataTable, Dr, Drc As DataRow
        P.Tag = TableName
        M.Rows.Clear()


        ' DATATYPE is rebuilt as a declaration: a character length gives e.g. nvarchar(50), a
        ' length of -1 gives varchar(MAX), and otherwise a precision gives e.g. decimal(18,2).
        ' NULLABLE becomes a bit.
        TSchema = Pold.GetDataQuery("SELECT  COLUMN_NAME, DATA_TYPE + IIF(CHARACTER_MAXIMUM_LENGTH IS NOT NULL, '(' + IIF(CHARACTER_MAXIMUM_LENGTH = -1, 'MAX', CONVERT(Nvarchar(50), CHARACTER_MAXIMUM_LENGTH)) + ')', 
                                                IIF(NUMERIC_PRECISION Is NOT NULL, '(' + CONVERT(Nvarchar(50), NUMERIC_PRECISION) + ',' + CONVERT(Nvarchar(50), NUMERIC_SCALE) + ')', '')) DATATYPE, 
                                                CONVERT(Bit, IIf(IS_NULLABLE = 'YES', 1, 0)) NULLABLE, COLUMN_DEFAULT
                                                FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '" & TableName.Replace("'", "''") & "'", "", False, False, False, Nothing, 30000, False, False)

        ' AcceptChanges after each Add leaves the loaded rows Unchanged, so only later edits reach
        ' the Added or Modified states that CreateModifyTable acts on.
        For Each Drc In TSchema.Rows
            Dr = M.NewRow
            Dr!FIELDNAME = Drc!COLUMN_NAME
            Dr!DATATYPE = Drc!DATATYPE.ToString.Replace("image(2147483647)", "image")
            Dr!NULLAUTHORIZED = Drc!NULLABLE
            Dr!DEFAULTVALUE = Drc!COLUMN_DEFAULT
            ' For tables not named SPECIF_..., only SPECIF_ columns stay editable, and
            ' __ReadOnly__All locks the others, which also keeps their default constraints from
            ' being rebuilt in CreateModifyTable. In SPECIF_ tables the flag stays unset.
            If Not TableName.ToUpper.StartsWith("SPECIF_") Then Dr!__ReadOnly__All = Not (Dr!FIELDNAME.ToString.ToUpper.StartsWith("SPECIF_"))
            M.Rows.Add(Dr)
            Dr.AcceptChanges()
        Next

        ' Primary key and identity come from the schema of the DataTable returned for a SELECT *
        ' on the table; each key or auto-increment column's design row is found by name and
        ' flagged.
        TContraint = Pold.GetDataQuery("SELECT * FROM " + TableName, TableName, False, True, False, Nothing, 30000, False, False)
        For Each Cl As DataColumn In TContraint.PrimaryKey
            Dr = M.Select("FIELDNAME = '" + Cl.ColumnName + "'")(0)
            Dr!PRIMARYKEY = True
            Dr.AcceptChanges()
        Next
        For Each C As DataColumn In TContraint.Columns
            If C.AutoIncrement Then
                Dr = M.Select("FIELDNAME = '" + C.ColumnName + "'")(0)
                Dr!IDENTITY = True
                Dr.AcceptChanges()
            End If
        Next

        Tc.SelectedTab.Text = "Table " + TableName
        PolyGridInitPaint(P)
        AdjustVerticalScrollBar(P)
    End Sub

    ''' <summary>
    ''' Normalizes a design row after each edit. A primary key or identity column becomes NOT NULL,
    ''' an identity keeps bigint or int and any other type becomes int, and the name is upper-cased
    ''' with spaces as underscores. In a tab for an existing non-SPECIF_ table (Tag set), 'code
    ''' client' becomes 'SPECIF_CODE_CLIENT'. __Modify__ marks the row for CreateModifyTable.
    ''' </summary>
    Private Sub NewTableValueValidate(P As PolyGrid, NewValue As Object)
        Dim Dr As DataRow = P.CurrentDr
        If Isnull(Dr!PRIMARYKEY, False) Then Dr!NULLAUTHORIZED = False
        If Isnull(Dr!IDENTITY, False) Then
            Dr!NULLAUTHORIZED = False
            If Not (New String() {"bigint", "int"}.Contains(CStr(Isnull(Dr!DATATYPE, "")))) Then Dr!DATATYPE = "int"
        End If

        If Not IsDBNull(Dr!FIELDNAME) Then
            Dr!FIELDNAME = Dr!FIELDNAME.ToString.Replace(" ", "_").ToUpper
            If Isnull(P.Tag, "") <> "" And Not Dr!FIELDNAME.ToString.StartsWith("SPECIF_") And Not Isnull(P.Tag, "").ToString.ToUpper.StartsWith("SPECIF_") Then
                Dr!FIELDNAME = "SPECIF_" + Dr!FIELDNAME
            End If
        End If
        Dr!__Modify__ = True
    End Sub

    ''' <summary>
    ''' Remembers the deleted column's name; CreateModifyTable drops each recorded column and then
    ''' empties the list.
    ''' </summary>
    Private Sub NewTableDeleteDatarow(P As PolyGrid, Dr As DataRow)
        P.DeleteColumns.Add(CStr(Dr.Item("FIELDNAME")))
    End Sub

    Private Sub TSNewView_Click(sender As Object, e As EventArgs) Handles TSNewView.Click
        ' The view template is written inline; the procedure, trigger and function templates below
        ' are read from the snippet list under the keys PROC, TG, FUNC and FUNCT.
        AddRtb("CREATE VIEW Nom_De_Votre_VUE " + vbCr + "AS", "Nouvelle Vue", False)
    End Sub

    Private Sub TSNewProc_Click(sender As Object, e As EventArgs) Handles TSNewProc.Click
        AddRtb(CStr(Pold.GetDataScalar("SELECT OBSERVATION FROM SYS_LISTE WHERE SYS_LISTE = 'PolyQueryEditor_Snippets' AND VALEUR = 'PROC'", False, False, 30000)), "Nouvelle Procédure", False)
    End Sub

    Private Sub TSNewTrigger_Click(sender As Object, e As EventArgs) Handles TSNewTrigger.Click
        AddRtb(CStr(Pold.GetDataScalar("SELECT OBSERVATION FROM SYS_LISTE WHERE SYS_LISTE = 'PolyQueryEditor_Snippets' AND VALEUR = 'TG'", False, False, 30000)), "Nouveau Trigger", False)
    End Sub

    Private Sub TSNewFunc_Click(sender As Object, e As EventArgs) Handles TSNewFunc.Click
        AddRtb(CStr(Pold.GetDataScalar("SELECT OBSERVATION FROM SYS_LISTE WHERE SYS_LISTE = 'PolyQueryEditor_Snippets' AND VALEUR = 'FUNC'", False, False, 30000)), "Nouvelle Fonction", False)
    End Sub

    Private Sub TSNewTableFunc_Click(sender As Object, e As EventArgs) Handles TSNewTableFunc.Click
        AddRtb(CStr(Pold.GetDataScalar("SELECT OBSERVATION FROM SYS_LISTE WHERE SYS_LISTE = 'PolyQueryEditor_Snippets' AND VALEUR = 'FUNCT'", False, False, 30000)), "Nouvelle Fonction Table", False)
    End Sub

    Private Sub BtnRecupQuery_Click(sender As Object, e As EventArgs) Handles BtnRecupQuery.Click
        ' Reopens the text of an unfinished run, read from TempFile at load, in a new tab; the
        ' button then hides, since the file is already deleted.
        AddRtb(CStr(BtnRecupQuery.Tag), "Récupération requête non exécutée", False)
        BtnRecupQuery.Visible = False
    End Sub

    Private Sub Pg_DoubleClick(sender As Object, e As EventArgs) Handles Pg.DoubleClick
        Dim P As PolyQuery, ObjectType As Object

        ' Acts only when Pg is read-only and its Tag is non-empty, the opposite of the state
        ' TSParameters sets. A row of type 'SQL Server' opens that object's definition as ALTER in
        ' a new tab and searches it for the Tag text, after closing open search forms. The two
        ' other types load through Pols.
        If Not (Not Pg.IsReadOnly Or Pg.Tag = "") Then
            If Not IsDBNull(Pg.CurrentDr!Type) Then
                ObjectType = Pg.CurrentDr!Type
                If ObjectType = "SQL Server" Then
                    For Each Tb As TabPage In Tc.TabPages
                        Try
                            ' On table-design tabs the cast fails, and the empty Catch skips them.
                            P = CType(CType(Tb.Controls(0), SplitContainer).Panel1.Controls(0), PolyQuery)
                            If P.SearchForm IsNot Nothing Then
                                P.SearchForm.Close()
                                P.SearchForm = Nothing
                            End If
                        Catch
                        End Try
                    Next

                    Alter("ALTER", CInt(Pg.CurrentDr!__ID), CStr(Pg.CurrentDr!name), False)
                    CurrentPolyQuery.ViewSearch(Pg.Tag)
                ElseIf ObjectType = "Polymorphe SQL Source" OrElse ObjectType = "Polymorphe FieldList" Then
                    Pols.LoadPolymorphe(CStr(Pg.CurrentDr!__ID), "", "", "", "")
                    Pols.InitCreate(True) ' on charge les champs
                End If
            End If
        End If
    End Sub

    Public Sub SelectionChanged(Row As Integer, Column As Integer, SelectionStart As Integer)
        ' Row arrives zero-based and is shown one-based; Column and SelectionStart are shown as
        ' received.
        SSt_Operation.Text = "L:" + (Row + 1).ToString + " - C:" + Column.ToString + " - Start : " + SelectionStart.ToString
    End Sub

    ''' <summary>
    ''' Shortcuts of every editor tab: F5 runs, F6 tests and F12 toggles the results pane.
    ''' </summary>
    Public Sub Rq_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.F5 Then
            ExecuteQuery("")
        End If
        If e.KeyCode = Keys.F6 Then TSTest_Click(TSTest, EventArgs.Empty)
        If e.KeyCode = Keys.F12 Then TS_ViewResult_Click(TS_ViewResult, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Table-design grids have only F5, which reaches CreateModifyTable through ExecuteQuery.
    ''' </summary>
    Public Sub Pg_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.F5 Then
            ExecuteQuery("")
        End If
    End Sub

    ''' <summary>
    ''' Loads a module's definition by object id into a tab, a new one or, with InCurrentRtb, the
    ''' current one. sys.sql_modules is tried first; when that returns no table, the rows of
    ''' dbo.syscomments are joined in colid order. With Type 'ALTER', the CREATE header is rewritten
    ''' as ALTER.
    ''' </summary>
    Public Sub Alter(Type As String, Id As Integer, Title As String, InCurrentRtb As Boolean)
        Dim DtSql As DataTable, Sql As String = Nothing

        DtSql = Pold.GetDataQuery("SELECT DEFINITION FROM sys.sql_modules WHERE OBJECT_ID = " & Id.ToString, Nothing, False, False, True, Nothing, 30000, False, False)
        If DtSql Is Nothing Then
            DtSql = Pold.GetDataQuery("SELECT TEXT FROM dbo.syscomments WHERE ID = " & Id.ToString & " ORDER BY colid", Nothing, False, False, True, Nothing, 30000, False, False)
        End If
        If Not DtSql Is Nothing Then
            ' Sql starts as Nothing, which VB concatenation treats as empty; when no row has text,
            ' Sql stays empty and no tab opens.
            For i As Integer = 0 To DtSql.Rows.Count - 1
                Sql += DtSql.Rows(i)(0)
            Next i
            If Sql <> Nothing Then
                If Type = "ALTER" Then
                    Dim Definition As String = Sql
                    ' The four fixed replacements match only the upper-case header with a single
                    ' space, so a header such as 'Create Procedure' is left to the fallback below.
                    Sql = Sql.Replace("CREATE FUNCTION", "ALTER FUNCTION").Replace("CREATE VIEW", "ALTER VIEW").Replace("CREATE PROCEDURE", "ALTER PROCEDURE").Replace("CREATE TRIGGER", "ALTER TRIGGER")
                    Dim S As Integer
                    ' When no fixed replacement gave the header, the first remaining "CREATE ", in
                    ' any letter case, is turned into "ALTER ". S + 7 skips the original keyword.
                    ' Otherwise a CREATE in the body, such as a CREATE TABLE, stays.
                    S = Sql.ToUpper.IndexOf("CREATE ")
                    If S >= 0 AndAlso Sql = Definition Then Sql = Sql.Substring(0, S) & "ALTER " & Sql.Substring(S + 7)
                End If
                AddRtb(Sql, Isnull(Title, ""), InCurrentRtb)
            End If
        End If
    End Sub


    Public Sub StInfos(Msg As String)
        SST_Infos.Text = Msg
    End Sub

    ''' <summary>
    ''' Owner-draws each tab header: a background fill, the title centred and trimmed with an
    ''' ellipsis in a box 8 pixels narrower than the tab, blue for the selected tab, and a close
    ''' image 12 pixels from the right edge, the area Tc_MouseClick tests.
    ''' </summary>
    Private Sub Tc_DrawItem(sender As Object, e As DrawItemEventArgs) Handles Tc.DrawItem
        e.Graphics.FillRectangle(New SolidBrush(Tc.TabPages(0).BackColor), e.Bounds)
        Dim S As New StringFormat With {.LineAlignment = StringAlignment.Center, .Alignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit, .Trimming = StringTrimming.EllipsisCharacter}
        e.Graphics.DrawString(Tc.TabPages(e.Index).Text, Me.Tc.Font, New SolidBrush(If(e.Index = Tc.SelectedIndex, Color.Blue, Color.Black)), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width - 8, e.Bounds.Height), S)
        e.Graphics.DrawImage(My.Resources.Close_8x8, New PointF(e.Bounds.X + e.Bounds.Width - 12, 7))
    End Sub

    Private Sub Tc_MouseClick(sender As Object, e As MouseEventArgs) Handles Tc.MouseClick
        ' Only the selected tab's close image is tested: a click within its rightmost 12 pixels
        ' and from 7 to 17 pixels below its top closes it. For a tab at X 0 with width 180, X 168
        ' to 180 hits.
        Dim R As Rectangle = Tc.GetTabRect(Tc.SelectedIndex)
        If R.X + R.Width - 12 <= e.X And R.X + R.Width >= e.X And e.Y >= R.Y + 7 And e.Y <= (R.Y + 17) Then
            TSClose_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub Lbl_Pg_MouseClick(sender As Object, e As MouseEventArgs) Handles Lbl_Pg.MouseClick
        ' A click on the label's rightmost 16 pixels collapses the pane.
        If (e.X >= Lbl_Pg.Width - 16) Then Sp.Panel2Collapsed = True
    End Sub

    Private Sub CmnuTc_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles CmnuTc.Opening
        ' Close is disabled on the first tab in OK/Cancel mode. 'Close to the right' needs a tab
        ' after the selected one, found through TabIndex, which ReindexTabPage keeps equal to
        ' position.
        If TSOk.Visible Then TSClose.Enabled = Not Tc.SelectedTab Is Tc.TabPages(0)
        TCCloseRight.Enabled = Tc.SelectedTab.TabIndex < Tc.TabPages.Count - 1
    End Sub

    ''' Fermer un onglet
    Private Sub TSClose_Click(sender As Object, e As EventArgs) Handles TSClose.Click, BtnClose.Click
        ' After the close, the tab before the closed one is selected (index 2 gives 1, index 0
        ' stays 0); closing the last tab opens an empty one, so a tab remains to focus.
        Dim Ind As Int16

        'Ne peut pas fermer la 1ére fenétre pour mode sélection
        If TSOk.Visible Then
            If Tc.SelectedTab Is Tc.TabPages(0) Then Exit Sub
        End If

        Ind = Tc.SelectedIndex

        CloseTab(Tc.SelectedTab)

        If Tc.TabPages.Count = 0 Then
            AddRtb("", "Nouvelle Requête", False)
        Else
            Tc.SelectedTab = Tc.TabPages(Ind - If(Ind = 0, 0, 1))
        End If

        ReindexTabPage()

        CurrentPolyQuery.Focus()
    End Sub

    Private Sub TSCloseAll_Click(sender As Object, e As EventArgs) Handles TSCloseAll.Click
        ' Every tab except the selected one goes through CloseTab, then indexes are renumbered.
        Dim CT As TabPage = Tc.SelectedTab

        For Each T As TabPage In Tc.TabPages
            ' In OK/Cancel mode the first tab, which holds the query to return, stays.
            If Not T Is CT And Not (TSOk.Visible And T Is Tc.TabPages(0)) Then CloseTab(T)
        Next

        ReindexTabPage()

        CurrentPolyQuery.Focus()
    End Sub

    ''' <summary>
    ''' Closes the editor's search form before removing the page; for table-design tabs the cast
    ''' fails and the empty Catch lets the page be removed anyway.
    ''' </summary>
    Private Sub CloseTab(Tb As TabPage)
        Dim Rtb As PolyQuery

        Try
            Rtb = CType(CType(Tb.Controls(0), SplitContainer).Panel1.Controls(0), PolyQuery)

            If Rtb.SearchForm IsNot Nothing Then
                Rtb.SearchForm.Close()
                Rtb.SearchForm = Nothing
            End If
        Catch

        End Try

        Tc.TabPages.Remove(Tb)
    End Sub

    ''' <summary>
    ''' Renumbers TabIndex to match position; TCCloseRight_Click and CmnuTc_Opening read TabIndex as
    ''' a position, so this runs after each close.
    ''' </summary>
    Private Sub ReindexTabPage()
        Dim I As Int16 = 0

        For Each T As Object In Tc.TabPages
            T.TabIndex = I
            I = I + 1
        Next

    End Sub

    Private Sub TCCloseRight_Click(sender As Object, e As EventArgs) Handles TCCloseRight.Click
        Dim I As Int16

        ' Walks from the last tab down to the one after the selected tab, so each removal leaves
        ' the indexes still to visit in place. With 5 tabs and the second selected (TabIndex 1),
        ' tabs 4, 3 and 2 close.
        For I = Tc.TabPages.Count - 1 To Tc.SelectedTab.TabIndex + 1 Step -1
            CloseTab(Tc.TabPages(I))
        Next

        ReindexTabPage()
    End Sub


    Private Sub TSClosedAll_Click(sender As Object, e As EventArgs) Handles TSClosedAll.Click
        ' Ends with one tab: a new empty one or, in OK/Cancel mode, the first tab, which both
        ' steps keep.
        TSCloseAll_Click(Nothing, Nothing)
        TSClose_Click(Nothing, Nothing)
        CurrentPolyQuery.Focus()
    End Sub

    ''' <summary>
    ''' creation d'une requete en SqlEditor2
    ''' </summary>
    ''' <param name="SQLString">requete SQL</param>
    ''' <param name="Title">titre du controle</param>
    ''' <param name="CallPRB">soit le niveau supérieur PolyReportBuilder</param>
    ''' <param name="CallPg">soit utilisé dans un grid pour stocker le résultat de la requete</param>
    ''' <remarks></remarks>
    Public Sub New(SQLString As String, Title As String, Optional CallPRB As PolyReportBuild = Nothing, Optional CallPg As PolyGrid = Nothing)
        InitializeComponent()

        ' Ici vous pouvez modifier Windows Form Designer généré. 
        TimerExec.Interval = 100
        ' Both timers poll every 100 ms for the end of a background run.
        TimerData.Interval = 100

        ' Fixed 180 by 25 headers leave room for the close image drawn in Tc_DrawItem.
        Tc.SizeMode = TabSizeMode.Fixed
        Tc.ItemSize = New Size(180, 25)
        IdSave = "PolyQueryEditor"
        _CallPg = CallPg
        _DtParameters = TablesDefinition.GetPolyQuery2Parameters
        If Title = "" Then Title = "Nouvelle requête"
        ' The first tab is built before the saved settings are read, so AddRtb applies them only
        ' if the table already has exactly one row; the LoadParameters call below covers that tab
        ' either way.
        AddRtb(SQLString, Title, False, CallPRB)
        ' Saved settings are read as XML from the Polyquery2Parameters key that Pg_ValueValidate
        ' writes.
        XmlUtilities.FillDataTableWithXml(GetXmlElementFromString(Pold.GetConfig("Polyquery2Parameters")), _DtParameters)
        ' With nothing saved, a default row is built: Courier New, tab size 2, margin 30, and
        ' named colours for the background, six text styles and the selection.
        If _DtParameters.Rows.Count = 0 Then
            Dim Dr As DataRow = _DtParameters.NewRow
            With CurrentPolyQuery
                Dr!POLICE = "Courier New"
                Dr!TAILLE_TAB = 2
                Dr!TAILLE_MARGE = 30
                Dr!COULEUR_MARGE = New SolidBrush(Color.DarkGray)
                Dr!COULEUR_POLICE_MARGE = New SolidBrush(Color.Black)
                Dr!COULEUR_FOND = "White"
                Dr!COULEUR_POLICE1 = "Black"
                Dr!COULEUR_POLICE2 = "Blue"
                Dr!COULEUR_POLICE3 = "Magenta"
                Dr!COULEUR_POLICE4 = "Gray"
                Dr!COULEUR_POLICE5 = "Orange"
                Dr!COULEUR_POLICE6 = "Red"
                Dr!COULEUR_SELECTION = "LightSkyBlue"
                _DtParameters.Rows.Add(Dr)
            End With
        End If
        CurrentPolyQuery.LoadParameters(_DtParameters.Rows(0))

        ' Status texts raised by Pols are mirrored in this form's status strip.
        If Pols IsNot Nothing Then
            AddHandler Pols.StInfosTextChanged, AddressOf StInfosTextChanged
            AddHandler Pols.StOperationsTextChanged, AddressOf StOperationsTextChanged
        End If

    End Sub

    ''' <summary>
    ''' With InCurrentRtb the selected tab is reused and its title and text replaced. Otherwise a
    ''' new tab gets the layout the rest of the form assumes: a horizontal SplitContainer with the
    ''' PolyQuery in Panel1 and a read-only results PolyGrid in Panel2, collapsed until a result
    ''' arrives. The editor's events are wired to this form, and zoom comes from configuration with
    ''' 1 as default.
    ''' </summary>
    Public Sub AddRtb(SQLString As String, Title As String, InCurrentRtb As Boolean, Optional CallPRB As PolyReportBuild = Nothing)
        Dim TP As TabPage, Pq As PolyQuery
        If InCurrentRtb Then
            TP = Tc.SelectedTab
            TP.Text = Title
            Pq = CType(CType(TP.Controls(0), SplitContainer).Panel1.Controls(0), PolyQuery)

            Pq.Text = SQLString
        Else

            TP = New TabPage(Title)
            Pq = New PolyQuery(Me, CallPRB)
            ' Settings apply only when exactly one parameter row exists; New applies them to the
            ' first tab later.
            If _DtParameters.Rows.Count = 1 Then Pq.LoadParameters(_DtParameters.Rows(0))
            Pq.Dock = DockStyle.Fill
            Pq.Text = SQLString
            Dim Pg As New PolyGrid With {.Dock = DockStyle.Fill, .AutoResizeRow = False, .IsReadOnly = True, .NotInsertedRow = True, .NotDeletedRow = True}
            AddHandler Pq.ALTER, AddressOf Alter
            AddHandler Pq.SelectionChanged, AddressOf SelectionChanged
            AddHandler Pq.KeyUp, AddressOf Rq_KeyUp
            AddHandler Pq.StInfos, AddressOf StInfos
            Dim Cnt As New SplitContainer
            Cnt.Panel1.Controls.Add(Pq)
            Cnt.Panel2.Controls.Add(Pg)
            Cnt.Orientation = Orientation.Horizontal
            Cnt.Dock = DockStyle.Fill
            Cnt.Panel2Collapsed = True
            TP.Controls.Add(Cnt)
            Tc.TabPages.Add(TP)
            TP.ToolTipText = Title
            Tc.SelectedTab = TP
            Pq.Focus()
            Pq.Zoom = App.GetConfigElement("PolyQueryEditor2/Zoom", 1)
        End If

        Pq.SelectionStart = 0
        Pq.SelectionLength = 0

    End Sub

    ''' <summary>
    ''' exécuter une requete
    ''' </summary>
    ''' <param name="SQL">requete</param>
    ''' <remarks></remarks>
    Public Sub ExecuteQuery(SQL As String)
        ' The Execute button doubles as Cancel while a run is active: its 'Annuler' caption is the
        ' running flag, set below and reset by TimerCommon.
        If TSExecute.Text = "Annuler" Then
            ' Detached first: the cancelled query's error is no warning to show, and its task no
            ' longer reports, so the run ends here.
            Dim Running As PolyData = PoldExec : PoldExec = Nothing
            Running?.CancelQuery()
            TimerExec.Stop() : TimerData.Stop()
            TimerCommon()
            SST_Infos.Text = "Requête annulée par l'utilisateur."
            Exit Sub
        End If

        ' On a table-design tab, F5 or Execute applies the design instead of running text.
        If Tc.SelectedTab.Controls(0).GetType Is GetType(PolyGrid) Then
            CreateModifyTable()
            Exit Sub
        End If
        Dim Rqs As PolyQuery = CurrentPolyQuery
        Dim SqlTemp As String, StartTime As DateTime

        ' An empty argument takes the selection; an empty selection, a lone vbCr or a single space
        ' falls back to the whole text.
        If SQL = "" Then SQL = Rqs.SelectedText
        If SQL = "" Or SQL = vbCr Or SQL = " " Then SQL = Rqs.Text


        If SQL <> "" Then
            ' From a grid on SYS_SYNCHRO_BASE, only text starting with 'SELECT ' runs, and INSERT,
            ' UPDATE or DELETE anywhere in the upper-cased text also blocks it.
            If Not _CallPg Is Nothing Then
                If _CallPg.CurrentDt IsNot Nothing Then
                    If _CallPg.CurrentDt.TableName.ToUpper = "SYS_SYNCHRO_BASE" And (Not SQL.ToUpper.StartsWith("SELECT ") Or SQL.ToUpper.Contains("INSERT") Or SQL.ToUpper.Contains("UPDATE") Or SQL.ToUpper.Contains("DELETE")) Then
                        PolyMessage("Seules les requêtes SELECT sont autorisées à partir du polymorphe basé sur SYS_SYNCHRO_BASE", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                End If
            End If

            ' Written before any rewriting, so the recovery file holds the user's own text;
            ' TimerCommon deletes it when the run ends.
            My.Computer.FileSystem.WriteAllText(TempFile, SQL, False)

            SQL = Trim(SQL)
            ' Text not starting with a listed statement keyword is treated as an expression. It is
            ' first tried as a condition through GetSQLStringCondition; if that scalar query
            ' succeeds, the True form is run. If it throws, SELECT is prefixed when the text
            ' starts with a SQLWordStart entry or a word of the editor's blue or magenta lists;
            ' otherwise it runs as written.
            If Not SQL.ToUpper.StartsWith("SELECT ") And Not SQL.ToUpper.StartsWith("SET ") And Not SQL.ToUpper.StartsWith("EXEC ") And Not SQL.ToUpper.StartsWith("INSERT ") And Not SQL.ToUpper.StartsWith("UPDATE ") And Not SQL.ToUpper.StartsWith("DELETE ") _
 And Not SQL.ToUpper.StartsWith("ALTER ") And Not SQL.ToUpper.StartsWith("CREATE ") And Not SQL.ToUpper.StartsWith("DECLARE ") And Not SQL.ToUpper.StartsWith("DROP ") And Not SQL.ToUpper.StartsWith("TRUNCATE ") _
 And Not SQL.ToUpper.StartsWith("IF ") And Not SQL.ToUpper.StartsWith("WITH ") Then
                Try
                    Pold.GetDataScalar(GetSQLStringCondition(SQL, False), False, True, 30000)
                    SQL = GetSQLStringCondition(SQL, True)
                Catch
                    For Each W As String In SQLWordStart
                        If SQL.ToUpper.StartsWith(W) And W <> "" Then
                            SQL = "SELECT " & SQL
                            GoTo Exec
                        End If
                    Next W
                    For Each W As String In Rqs._BlueList.Split("|")
                        If SQL.ToUpper.StartsWith(W) And W <> "" Then
                            SQL = "SELECT " & SQL
                            GoTo Exec
                        End If
                    Next W

                    For Each W As String In Rqs._MagentaList.Split("|")
                        If SQL.ToUpper.StartsWith(W) And W <> "" Then
                            SQL = "SELECT " & SQL
                            Exit For
                        End If
                    Next W

                End Try
            End If
' The keyword path and the expression path both continue here.
Exec:
            If SQL <> Nothing Then
                MsgExec = ""
                ' Text starting with a digit is evaluated as decimal: '7/2' becomes 'SELECT 1.0 *
                ' 7/2', which SQL Server returns as 3.5 rather than the integer 3.
                If IsNumeric(SQL.Substring(0, 1)) Then
                    SQL = "SELECT 1.0 * " & SQL
                End If
                ' The trailing vbCr GO vbCr gives the batch loop below at least one separator; the
                ' data path strips these four characters again.
                SQL += vbCr & "GO" & vbCr

                ' Braces or # bring the offer to substitute formulas and values, except in text
                ' that alters a trigger, procedure, view or function, where they are left as
                ' written.
                If (SQL.IndexOf("{") >= 0 Or SQL.IndexOf("#") >= 0) And SQL.IndexOf("ALTER TRIGGER", StringComparison.CurrentCultureIgnoreCase) = -1 And SQL.IndexOf("ALTER PROCEDURE", StringComparison.CurrentCultureIgnoreCase) = -1 And SQL.IndexOf("ALTER VIEW", StringComparison.CurrentCultureIgnoreCase) = -1 And SQL.IndexOf("ALTER FUNCTION", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                    If PolyMessage(App.Traduction("Voulez-vous remplacer les variables et les formules."), "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                        SQL = ReplaceFormule(SQL)

                        ' ReplaceFormule may produce a leading digit again, so the decimal wrap is
                        ' repeated.
                        If IsNumeric(SQL.Substring(0, 1)) Then
                            SQL = "SELECT 1.0 * " & SQL
                        End If

                        ' Values are replaced from the current row first, and Nothing stops the
                        ' run with nothing executed. Braces still left are tried against the
                        ' current row of each tab in Pols.PTab.Lp, then a last pass with other
                        ' flags runs on the current row.
                        SQL = ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, SQL, False, False, Nothing, Nothing, True, False, True, Nothing)
                        If SQL = Nothing Then GoTo Fin
                        If SQL.IndexOf("{") >= 0 Then

                            For Each Pt As PolyTab In Pols.PTab.Lp
                                If Not Pt.CurrentPol Is Nothing Then
                                    SQL = ReplaceAccodance(Pt.CurrentPol, Pt.CurrentPol.CurrentDr, SQL, False, False, Nothing, Nothing, True, False, True, Nothing)
                                End If
                            Next
                            SQL = ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, SQL, True, True, Nothing, Nothing, True, False, False, Nothing)
                        End If


                    End If
                End If

                If SQL <> "" Then
                    Cursor.Current = Cursors.WaitCursor
                    PoldExec = New PolyData(Pold.ConnectionString)
                    ' Each run keeps its own connection. Once cancelled (PoldExec no longer this
                    ' one), its task runs no further batch and leaves the shared fields to the
                    ' next run.
                    Dim RunPold As PolyData = PoldExec
                    StartTime = Now()


                    ' The caption switch marks the run as active; ExecIsOk goes False before the
                    ' task starts, so a timer cannot read the previous run's True.
                    TSExecute.Text = "Annuler"
                    TSExecute.Image = My.Resources.Cancel
                    ExecIsOk = False
                    ' Text starting with these keywords or with a comment takes the batch path:
                    ' ExecuteQuery on each GO-separated batch, counts gathered in MsgExec,
                    ' TimerExec polling. Everything else, such as SELECT, WITH, DECLARE, IF or a
                    ' wrapped expression, takes the data path through GetDataQuery and TimerData.
                    If SQL.StartsWith("EXEC ", StringComparison.CurrentCultureIgnoreCase) Or SQL.ToUpper.StartsWith("SET ") Or
                        SQL.ToUpper.StartsWith("DROP") Or
                          SQL.ToUpper.StartsWith("UPDATE ") Or SQL.ToUpper.StartsWith("INSERT ") Or SQL.ToUpper.StartsWith("DELETE ") Or SQL.ToUpper.StartsWith("ALTER ") Or SQL.ToUpper.StartsWith("CREATE ") _
                     Or SQL.ToUpper.StartsWith("--") Or SQL.ToUpper.StartsWith("/*") _
                           Or SQL.ToUpper.StartsWith("TRUNCATE ") Then
                        Task.Run(
                          Sub()
                              Dim SqlEx As DateTime = Now()
                              ' Splits on vbCr GO vbCr: 'A' & vbCr & 'GO' & vbCr & 'B' plus the
                              ' appended separator gives the batches 'A' then 'B'. Each batch's
                              ' vbCr become vbCrLf before it runs, and the +4 below skips vbCr, G,
                              ' O and the last vbCr.
                              While SQL.IndexOf(vbCr & "GO" & vbCr) > 0
                                  If PoldExec IsNot RunPold Then Exit Sub
                                  SqlTemp = SQL.Substring(0, SQL.IndexOf(vbCr & "GO" & vbCr)).Trim
                                  If SqlTemp <> "" Then
                                      QueryExec = SqlTemp
                                      Dim Result As Integer = RunPold.ExecuteQuery(SqlTemp.Replace(vbCr, vbCrLf), True, 0)
                                      ' Checked again after the call, so a run cancelled during a
                                      ' batch leaves ResultExec and MsgExec untouched.
                                      If PoldExec IsNot RunPold Then Exit Sub
                                      ResultExec = Result
                                      ' A result of -2 counts as a failed batch and adds no line.
                                      If ResultExec > -2 Then
                                          MsgExec &= "Traitement de requête terminé, " + ResultExec.ToString + " enregistrement(s) affecté(s)" + vbCrLf
                                      End If
                                  End If
                                  SQL = SQL.Substring(SQL.IndexOf(vbCr & "GO" & vbCr) + 4)
                              End While
                              TpsExec = "Exec :  " & GetDifTimeSecond(SqlEx, Now())
                              ' Set last, after TpsExec, so the timer reads complete results.
                              ExecIsOk = True
                          End Sub
                         )

                        TimerExec.Start()
                    Else
                        ' Removes the vbCr GO vbCr appended above, since the data path sends the
                        ' text as one command.
                        SQL = SQL.Substring(0, SQL.Length - 4)
                        Task.Run(
                           Sub()
                               Dim SqlEx As DateTime = Now()
                               Dim Dt As DataTable = RunPold.GetDataQuery(SQL, "", True, False, False, Nothing, 30000, False, False)
                               If PoldExec IsNot RunPold Then Exit Sub
                               ' DtExec may be Nothing when no table came back; TimerData then
                               ' collapses the results pane.
                               DtExec = Dt
                               TpsExec = "Exec :  " & GetDifTimeSecond(SqlEx, Now())
                               ExecIsOk = True
                           End Sub
                          )

                        TimerData.Start()
                    End If
                End If
            End If
        End If
' Reached directly when formula replacement returns Nothing.
Fin:
    End Sub

    ''' <summary>
    ''' Applies the current tab's design grid to the database. With no name in Tag it asks for one
    ''' and creates the table; with a name it asks for confirmation and alters the table from
    ''' flagged rows and recorded deletions. Both paths then rebuild default constraints and reopen
    ''' the tab through TableCreateMode, keeping the scroll position and current cell.
    ''' </summary>
    Private Sub CreateModifyTable()
        Dim P As PolyGrid = CType(Tc.SelectedTab.Controls(0), PolyGrid), TName As String = Isnull(P.Tag, "").ToString, S As String,
    Dr As DataRow, StartVS, StartRowIndex, StartCellIndex As Integer

        ' New tables skip the confirmation; for existing ones only an explicit No stops.
        If TName = "" OrElse PolyMessage("Etes-vous certain de vouloir modifier la structure de la table", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) <> DialogResult.No Then

            If TName = "" Then
                Do
                    ' Loops until a free name is found or the input is left empty. 'my table'
                    ' becomes 'SPECIF_MY_TABLE', and quotes also become underscores.
                    TName = PolyInputBox("Nom de Votre Table (Espace remplacer par _)" + vbCrLf + "Attention le mot SPECIF_ sera automatiquement ajouté si il le nom de votre table ne commence pas par SPECIF_.", "Création d'une nouvelle table", CStr(P.Tag), "", False)
                    If TName = "" Then Exit Sub
                    TName = TName.ToUpper.Replace(" ", "_").Replace("'", "_")
                    TName = If(TName.StartsWith("SPECIF_"), "", "SPECIF_") + TName
                    Tc.SelectedTab.Text = "Création Table " & TName
                    ' Only user tables (XTYPE 'U') with that name block creation; the result is
                    ' compared upper-cased.
                    If Pold.GetDataScalar("SELECT UPPER(NAME) FROM sysobjects WHERE NAME = '" & TName & "' AND XTYPE = 'U' ", False, False, 30000) = TName Then
                        PolyMessage("Nom de Table déjà existante, vous devez le modifier", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Else
                        ' Rows ID int identity key and NOM nvarchar(50) nullable give 'CREATE
                        ' TABLE SPECIF_T([ID] int IDENTITY (1,1) NOT NULL,[NOM] nvarchar(50)
                        ' NULL,CONSTRAINT [PK_SPECIF_T] PRIMARY KEY CLUSTERED (ID) WITH (...) ON
                        ' [PRIMARY]) ON [PRIMARY]'. The comma after the last column separates it
                        ' from CONSTRAINT and is cut when there is no key.
                        S = "CREATE TABLE " + TName + "("
                        For Each Dr In P.CurrentDt.Rows
                            S += "[" + Dr!FIELDNAME + "] " + Dr!DATATYPE
                            If CBool(Isnull(Dr!IDENTITY, False)) Then S &= " IDENTITY (1,1)"
                            S &= If(Isnull(Dr!NULLAUTHORIZED, False), " NULL", " NOT NULL") & ","
                            Dr.AcceptChanges()
                        Next
                        Dim Drcs() As DataRow = P.CurrentDt.Select("PRIMARYKEY = 1")
                        If Drcs.Length > 0 Then
                            S &= "CONSTRAINT " & "[PK_" & TName & "]" & " PRIMARY KEY CLUSTERED ("
                            For Each Drc As DataRow In Drcs
                                S += Drc!FIELDNAME + ","
                            Next
                            S = S.Substring(0, S.Length - 1)
                            S += ") WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, " +
                                "IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]"
                        Else
                            S = S.Substring(0, S.Length - 1) + ")"
                        End If

                        ' On -2 the method stops before Tag is set, so the tab stays open as a new
                        ' table and the next run asks for a name again.
                        If Pold.ExecuteQuery(S, True, 0) = -2 Then Exit Sub

                        P.Tag = TName
                        Exit Do
                    End If
                Loop
            Else
                '' Modifie la table
                For Each Dr In P.CurrentDt.Select("__Modify__ = 1")
                    ' Only rows edited since the load, flagged __Modify__ by
                    ' NewTableValueValidate, are visited; RowState separates new columns from
                    ' changed ones.
                    Select Case Dr.RowState
                        Case DataRowState.Added
                            'Modification de la structure

                            Pold.ExecuteQuery("ALTER TABLE " + TName + " ADD [" + Dr!FIELDNAME + "] " + Dr!DATATYPE + If(Isnull(Dr!IDENTITY, False), " IDENTITY(1,1) ", "") + If(Isnull(Dr!NULLAUTHORIZED, False), " NULL", " NOT NULL"), True, 0)
                        Case DataRowState.Modified
                            ' Default constraints are named Table_Field, the same name built in
                            ' the loop below, which re-adds them. The server refuses to change a
                            ' column that still has its default, so it is dropped first.
                            Pold.ExecuteQuery("ALTER TABLE [" + TName + "] DROP CONSTRAINT [" + TName + "_" + Dr!FIELDNAME + "]", False, 0)
                            Pold.ExecuteQuery("ALTER TABLE " + TName + " ALTER COLUMN [" + Dr!FIELDNAME + "] " + Dr!DATATYPE + If(Isnull(Dr!NULLAUTHORIZED, False), " NULL", " NOT NULL"), True, 0)
                    End Select
                    Dr.AcceptChanges()
                Next
                ' Columns deleted in the grid are dropped after the adds and changes; the list is
                ' then emptied so they are not dropped twice.
                For Each T As String In P.DeleteColumns
                    Pold.ExecuteQuery("ALTER TABLE " & TName & " DROP COLUMN [" & T & "] ", False, 0)
                Next
                P.DeleteColumns.Clear()
            End If

            ' Runs for both new and existing tables, for every editable row that has a default,
            ' changed or not: its Table_Field constraint is dropped and added again with the
            ' grid's expression.
            For Each Dr In P.CurrentDt.Select("DEFAULTVALUE IS NOT NULL AND ISNULL(__ReadOnly__All,0) = 0")
                S = "[" + TName + "_" + Dr!FIELDNAME + "]"
                Pold.ExecuteQuery("ALTER TABLE [" & TName & "] DROP CONSTRAINT " & S, False, 0)
                Pold.ExecuteQuery("ALTER TABLE [" + TName + "] ADD  CONSTRAINT " + S + " DEFAULT (" + Dr!DEFAULTVALUE + ") FOR [" + Dr!FIELDNAME + "]", True, 0)
            Next
            ' Scroll value and current cell are read before the tab is rebuilt, then set on the
            ' new grid so the user stays on the same row and column.
            StartVS = P.Vs.Value
            StartRowIndex = P.CurrentCell.Row
            StartCellIndex = P.CurrentCell.Column
            CloseTab(Tc.SelectedTab)
            TableCreateMode(TName)
            P = CType(Tc.SelectedTab.Controls(0), PolyGrid)
            P.Vs.Value = StartVS
            P.CurrentCell = GetCellByRowColum(P, StartRowIndex, StartCellIndex)
            BuildSelectedZoneByCurrentCell(P)
            P.Refresh()
            PolyMessage("Traitement Terminé.", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub


    Private Sub PolyQueryEditor_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Keeps the last state that was not Minimized.
        If WindowState <> FormWindowState.Minimized Then LastWindowsState = WindowState

    End Sub

    Private Sub PolyQueryEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A TempFile left by a run that never ended is offered back through BtnRecupQuery: its
        ' text moves into the button's Tag and the file is deleted at once.
        BtnRecupQuery.Visible = IO.File.Exists(TempFile)
        If BtnRecupQuery.Visible Then
            BtnRecupQuery.Tag = My.Computer.FileSystem.ReadAllText(TempFile)
            IO.File.Delete(TempFile)
        End If

    End Sub

    Private Sub StInfosTextChanged(Text As String)
        SST_Infos.Text = Text
    End Sub

    Private Sub StOperationsTextChanged(Text As String)
        SSt_Operation.Text = Text
    End Sub

    Private Sub TimerExec_Tick(sender As Object, e As EventArgs) Handles TimerExec.Tick
        ' Polls for the end of a batch run: each tick stops the timer and restarts it only while
        ' ExecIsOk is False, so no further tick fires while the summary message is open.
        TimerExec.Stop()
        If Not ExecIsOk Then
            TimerExec.Start()
        Else
            TimerCommon()
            ' A failed last batch (-2) shows no summary and skips the CREATE-to-ALTER rewrite.
            If ResultExec > -2 Then
                St_Tps.Text = TpsExec
                PolyMessage(MsgExec, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                ' QueryExec holds the last non-empty batch run. After a successful CREATE, when the
                ' editor text also starts with CREATE, the text becomes ALTER, so the next run
                ' modifies the object. Substring(7) drops the seven characters of "CREATE ".
                If QueryExec.StartsWith("CREATE ", StringComparison.CurrentCultureIgnoreCase) And CurrentPolyQuery.Text.StartsWith("CREATE ", StringComparison.CurrentCultureIgnoreCase) And CurrentPolyQuery.SelectionLength = 0 Then
                    CurrentPolyQuery.Text = "ALTER " + CurrentPolyQuery.Text.Substring(7)
                End If
            End If
        End If
    End Sub

    Private Sub PoldExec_Warning(sender As Object, e As PolyDataWarning) Handles PoldExec.Warning
        ' Warnings of the per-run connection go to the shared Pold_Warning handler; because
        ' PoldExec is WithEvents, setting it to Nothing on cancel unhooks this handler.
        Pold_Warning(sender, e)
    End Sub

    Private Sub TimerData_Tick(sender As Object, e As EventArgs) Handles TimerData.Tick
        ' Polls for the end of a data run, then loads DtExec read-only into the current tab's
        ' results grid and sizes the columns when a table came back.
        TimerData.Stop()
        If Not ExecIsOk Then
            TimerData.Start()
        Else
            TimerCommon()
            CurrentPg.CurrentDt = DtExec
            CurrentPg.IsReadOnly = True
            CurrentPg.LoadData(DtExec, True, True, True, 0)
            If DtExec IsNot Nothing Then CurrentPg.AdjustAllColumnsWidth(100)
            ' With no table the results pane is collapsed; otherwise columns wider than 250 are
            ' narrowed to 250.
            If CurrentPg.CurrentDt Is Nothing Then
                CurrentSp.Panel2Collapsed = True
            Else
                For Each Cels As PolyCellStructure In CurrentPg.Columns
                    ' A column name starting with XML_F52E2B61 is handled as XML: the first cell
                    ' is wrapped in a root element, because XML allows only one top-level element,
                    ' then parsed and opened in an XML viewer. Parse errors are ignored and the
                    ' grid result stays.
                    If Cels.FieldNameWithoutAccodance.StartsWith("XML_F52E2B61") Then
                        Try
                            Dim Xmldoc As New System.Xml.XmlDocument, XmlStr As String
                            XmlStr = CurrentPg.CurrentDt.Rows(0).Item(0)
                            XmlStr = "<root>" + XmlStr + "</root>"
                            Xmldoc.LoadXml(XmlStr)
                            EditXml(XmlUtilities.GetXmlFormatToString(Xmldoc), "Résultat de la requête", False, True)
                        Catch
                        End Try
                    Else
                        If Cels.Width > 250 Then Cels.Xml.SetAttribute("width", 250)
                    End If
                Next
                ' The row count is shown, and the pane opened, only when a table exists.
                St_Tps.Text = TpsExec
                If CurrentPg.CurrentDt IsNot Nothing Then
                    SST_Infos.Text = CurrentPg.CurrentDt.Rows.Count.ToString + " enregistrements"
                    If CurrentSp.Panel2Collapsed Then CurrentSp.Panel2Collapsed = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared end of a run or a cancel: it restores the Execute caption and icon, which
    ''' ExecuteQuery reads as the idle state, and deletes the recovery file.
    ''' </summary>
    Private Sub TimerCommon()
        TSExecute.Text = "Executer"
        TSExecute.Image = My.Resources.Execute
        Try
            IO.File.Delete(TempFile)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' envoi le splitecontrainer courant
    ''' </summary>
    ''' <returns>splitcontainer</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CurrentSp() As SplitContainer
        Get
            ' Meant for query tabs, whose first control is the SplitContainer built by AddRtb.
            If Tc.TabCount = 0 Then
                Return Nothing
            Else
                Return CType(Tc.SelectedTab.Controls(0), SplitContainer)
            End If
        End Get
    End Property

    ''' <summary>
    ''' envoi le polyquery courant
    ''' </summary>
    ''' <returns>polyquery</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CurrentPolyQuery() As Object
        Get
            ' Returns the PolyGrid itself on a table-design tab, hence the Object type; editor
            ' members are reached only on query tabs.
            If Tc.TabCount = 0 Then
                Return Nothing
            ElseIf Tc.SelectedTab.Controls(0).GetType Is GetType(PolyGrid) Then
                Return Tc.SelectedTab.Controls(0)
            Else
                Return CType(CType(Tc.SelectedTab.Controls(0), SplitContainer).Panel1.Controls(0), PolyQuery)
            End If
        End Get
    End Property
    ''' <summary>
    ''' envoi le premier polyquery
    ''' </summary>
    ''' <returns>polyquery</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FirstPolyQuery() As PolyQuery
        Get
            ' The first tab is the one OK/Cancel mode keeps from closing.
            If Tc.TabCount = 0 Then
                Return Nothing
            Else
                Return CType(CType(Tc.TabPages(0).Controls(0), SplitContainer).Panel1.Controls(0), PolyQuery)
            End If
        End Get
    End Property
    ''' <summary>
    ''' permet de récupérer le PolyGrid courant
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property CurrentPg() As PolyGrid
        Get
            If Tc.TabCount = 0 Then
                Return Nothing
            Else
                ' Results grid of the current query tab, the Panel2 child added by AddRtb.
                Return CType(CType(Tc.SelectedTab.Controls(0), SplitContainer).Panel2.Controls(0), PolyGrid)
            End If
        End Get
    End Property
    ''' <summary>
    ''' montre le signe Validation/Annulation
    ''' </summary>
    ''' <value>true or false</value>
    ''' <returns>true or false</returns>
    ''' <remarks></remarks>
    Public Property ShowOkCancel() As Boolean
        Set(value As Boolean)
            ' Showing OK/Cancel also keeps the first tab from closing in TSClose_Click,
            ' TSCloseAll_Click and CmnuTc_Opening.
            TSOk.Visible = value
            TSCancel.Visible = value
        End Set
        Get
            Return TSOk.Visible
        End Get
    End Property

End Class
