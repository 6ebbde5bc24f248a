' Shows a read-only grid of rows for the user to pick from, either as a standalone dialog or as a
' reusable search popup attached to a Polymorphe. For search use, InitSearch gathers the
' searchable fields of the Polymorphe and all its ancestors, restores the user's saved field
' choice, and builds both a column XML and a SELECT that joins each ancestor level as R1, R2 and
' so on. LoadData then fills the grid from that SQL, reusing the built XML. Typed text goes
' through ApplyFilter, which builds a LIKE filter that two 100 ms timers apply on a background
' task and then redraw. Picking a row raises ValueValidate with the Result property, which reads
' the FieldResult column of the selected rows.
Imports System.Text
Imports SQPZFunctions

Public Class PolyList
    Inherits BaseForm
    Private Xml As Xml.XmlDocument
    Private _ConnectionString As String
    ''' <summary>
    ''' Set only by InitSearch; when it is Nothing the form behaves as a modal dialog closed with OK
    ''' or Cancel instead of being hidden and reused.
    ''' </summary>
    Private _P As Polymorphe
    Private _IsComboBox As Boolean = False
    Private DtFieldSearch As DataTable
    Private DtSelectFieldSearch As DataTable
    Public FieldResult As String
    Public MultiSelect As Boolean = False
    Public ParentPolygrid As PolyGrid
    Private _CallObject As Object
    Public SQLSearch As String
    Public LoadDataComplete As Boolean
    ''' <summary>
    ''' Becomes True once InitSearch has built its own column XML, after which both LoadData
    ''' overloads ignore the XML passed in and keep Pg.Xml.
    ''' </summary>
    Private NotLoadXml As Boolean = False
    Event ValueValidate(P As PolyGrid, Result As String)
    Private _Focus As Boolean = False
    ''' <summary>
    ''' False while a background task is applying a filter, so TpsSearchTap starts no second task
    ''' and TpsSearch waits before redrawing.
    ''' </summary>
    Dim FilterIsOk As Boolean = True
    Public FilterIsDrawing As Boolean = False
    Friend WithEvents TpsSearch As Timer
    Friend WithEvents TpsSearchTap As Timer
    Friend SearchPattern As String
    Friend LastSearchPattern As String

    Private Sub Pg_KeyUp(sender As Object, e As KeyEventArgs) Handles Pg.KeyUp
        ' Enter applies only a real row; the seeded zone "-2,..." from LoadData has a negative row
        ' and is ignored.
        If e.KeyData = Keys.Enter Then
            If Pg.SelectedZones Is Nothing OrElse Pg.SelectedZones.Count = 0 Then Exit Sub
            If CInt(Pg.SelectedZones.Item(0).Split(",")(0)) >= 0 Then Apply_Click(Nothing, Nothing)
        End If
        ' Escape cancels only when the grid reports that the last Escape was handled by the grid
        ' itself.
        If e.KeyData = Keys.Escape And Pg.LastEscape = "Grid" Then
            Btn_Cancel.PerformClick()
        End If
    End Sub

    Private Sub Pg_DoubleClick(sender As Object, e As EventArgs) Handles Pg.DoubleClick
        If Pg.SelectedZones Is Nothing Then Exit Sub
        If Pg.SelectedZones.Count = 0 Then Exit Sub
        If CInt(Pg.SelectedZones.Item(0).Split(",")(0)) >= 0 Then Apply_Click(Nothing, Nothing)
    End Sub

    Private Sub TS_SelectField_Click(sender As Object, e As EventArgs) Handles TS_SelectField.Click
        Sp.Panel1Collapsed = Not Sp.Panel1Collapsed
    End Sub
    Private Sub TS_Calcul_Click(sender As Object, e As EventArgs) Handles TS_Calcul.Click
        Dim Cel As PolyCell = Pg.CurrentCell
        Pg.SelectedZones.Clear()
        ' Toggles between row and cell selection; the selection is cleared and re-seeded with the
        ' current cell so the new mode starts on the same cell, and the button text names the mode
        ' that the next click switches to.
        If Pg.SelectionMode = PolyGridSelectionMode.RowSelect Then
            Pg.SelectionMode = PolyGridSelectionMode.CellSelect
            TS_Calcul.Text = "Mode Sélection"
            If Not Cel Is Nothing Then Pg.SelectedZones.Add(Cel.Row.ToString & "," & Cel.Column.ToString & "," & Cel.Row.ToString & "," & Cel.Column.ToString & ",false,false")
        Else
            Pg.SelectionMode = PolyGridSelectionMode.RowSelect
            TS_Calcul.Text = "Mode Calcul"
            If Not Cel Is Nothing Then Pg.SelectedZones.Add(Cel.Row.ToString & "," & Cel.Column.ToString & "," & Cel.Row.ToString & "," & Cel.Column.ToString & ",true,false")
        End If
        Pg.Refresh()
    End Sub
    ''' <summary>
    ''' Selects the first cell and validates it at once, so the first row becomes the result without
    ''' user input.
    ''' </summary>
    Public Sub ShowFirstRecord()
        If Not Pg.CurrentDt Is Nothing Then
            If Pg.CurrentDt.Rows.Count > 0 Then
                Pg.SelectFirstCell()
                Apply_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    Public Sub Apply_Click(sender As Object, e As EventArgs) Handles Btn_Apply.Click
        ' Only the first selected zone's start row is checked; a negative row such as the -2
        ' seeded by LoadData means nothing is picked yet.
        If CInt(Me.Pg.SelectedZones(0).Split(",")(0)) >= 0 Then
            ' A standalone dialog (no Polymorphe and not a combo) returns OK to its caller; a
            ' search popup or combo validates and is hidden so the same instance can be shown
            ' again.
            If _P Is Nothing And Not IsComboBox Then
                Me.DialogResult = DialogResult.OK
                Close()
                Exit Sub
            End If
            Me.Valid()
            Hide()
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        If _P Is Nothing Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Else
            Hide()
        End If

        ' After closing, focus goes back to the caller object passed to the constructor
        ' (late-bound call), otherwise to the parent grid after reactivating the owner form; any
        ' failure here is ignored.
        Try
            If Not _CallObject Is Nothing Then
                _CallObject.focus()
            ElseIf Not ParentPolygrid Is Nothing Then
                Pols.ParentForm.Activate()
                ParentPolygrid.Focus()
            Else
                Pols.ParentForm.Activate()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub Btn_Apply_FieldSearch_Click(sender As Object, e As EventArgs) Handles Btn_Apply_FieldSearch.Click
        ' Nothing is saved when no field is ticked, so the stored configuration never becomes
        ' empty from this button.
        If DtFieldSearch.Select("SELECTED = 1").Length = 0 Then Exit Sub
        DtSelectFieldSearch.Clear()
        For Each Dr As DataRow In DtFieldSearch.Select("SELECTED = 1")
            DtSelectFieldSearch.ImportRow(Dr)
        Next
        ' The ticked rows are serialized with the same separators and config key that InitSearch
        ' reads back, then the SQL is rebuilt and reloaded and the field panel is closed.
        Dim tmp As String = GetStringWithDatatable(DtSelectFieldSearch, "¦", "¶")
        App.SetConfigElement("polymorphe/" + _P.Id + "/" + If(_P.ParentPolymorphe Is Nothing, "", "multi") + "searchfield", tmp)
        InitSearch(_P)
        LoadData(SQLSearch)
        Sp.Panel1Collapsed = True
    End Sub
    Private Sub TS_MouseMoveClick(sender As Object, e As MouseEventArgs) Handles Btn_Cancel.MouseMove, Btn_Apply.MouseMove, TS_SelectField.MouseMove,
                                                TS_Calcul.MouseMove
        ' Dragging over a toolbar button with the left button pressed clicks it once; _Focus
        ' blocks further clicks until the form is deactivated.
        If _Focus Then Exit Sub
        If e.Button <> MouseButtons.Left Then Exit Sub
        sender.Performclick()
        _Focus = True
    End Sub
    Private Sub PolyList_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        Me._Focus = False
    End Sub
    Public Sub New(CallObject As Object)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _CallObject = CallObject
        NewInit()
    End Sub
    ''' <summary>
    ''' Both timers tick every 100 ms; they drive the filter pipeline started by ApplyFilter.
    ''' </summary>
    Private Sub NewInit()
        IdSave = "PolyList"
        Pg.ParentPolyList = Me
        Pg.ContextMenuStrip = Pg.Cmnu
        Pg.SimpleMenu = True
        Pg.SelectionMode = PolyGridSelectionMode.RowSelect
        Pg.IsReadOnly = True
        ShowInTaskbar = False
        TpsSearchTap = New Timer() With {.Interval = 100}
        TpsSearch = New Timer() With {.Interval = 100}
        Pg_FieldSearch.NoDragDropCells = True
    End Sub
    ''' <summary>
    ''' Clears FieldResult so Result falls back to the first column unless the caller sets it again
    ''' after loading.
    ''' </summary>
    Public Sub LoadData(Xml As Xml.XmlElement, SQLString As String)
        LoadDataComplete = False
        FieldResult = ""
        LblAtt.Visible = False
        If NotLoadXml Then Xml = Pg.Xml
        Pg.LoadData(Xml, SQLString, Not IsComboBox, Not IsComboBox, Not IsComboBox, 0)
        Pg.SelectedZones.Clear()
        ' Seeds a placeholder zone with row -2 so SelectedZones(0) exists while Apply_Click and
        ' Valid still treat it as no selection.
        Pg.SelectedZones.Add("-2,0,-2,0,false,false")

        Pg.CurrentCell = GetCellByPosition(Pg, 0, 0)
        If Pg.CurrentDt Is Nothing = False Then
            ' The attachment label is shown when any column holds binary data.
            For Each Col As DataColumn In Pg.CurrentDt.Columns
                If Col.DataType Is GetType(Byte()) Then
                    LblAtt.Visible = True
                    Exit For
                End If
            Next
        End If
        LoadDataComplete = True
    End Sub
    Public Sub LoadData(SQLString As String)
        LoadData(Nothing, SQLString)
    End Sub
    Public Sub LoadData(Xml As Xml.XmlElement, Dt As DataTable)
        LoadDataComplete = False
        If NotLoadXml Then Xml = Pg.Xml
        Pg.LoadData(Xml, Dt, Not IsComboBox, Not IsComboBox, Not IsComboBox)
        LoadDataComplete = True
    End Sub

    ''' <summary>
    ''' Raises ValueValidate for outside listeners and, when attached to a parent grid, also passes
    ''' the result to Pols.Polymorphe_ValueValidate.
    ''' </summary>
    Public Sub Valid()
        If CInt(Pg.SelectedZones(0).Split(",")(0)) >= 0 Then
            RaiseEvent ValueValidate(ParentPolygrid, Result)
            If Not ParentPolygrid Is Nothing Then Pols.Polymorphe_ValueValidate(ParentPolygrid, Result)
        End If
    End Sub
    Public Sub InitSearch(P As Polymorphe)
        _P = P
        FormBorderStyle = FormBorderStyle.None
        Pg.IsReadOnly = True
        Pg.Id = P.Id + "__PolySearch"
        ' A title ending in "." is shown without the dot plus "(Histo)", so "Orders." becomes
        ' "Orders(Histo)".
        If _P._Title <> Nothing Then LblTitle.Text = "Recherche à partir de " + If(P._Title.EndsWith("."), P._Title.Substring(0, P._Title.Length - 1) + "(Histo)", P._Title)
        Pg.SelectionMode = PolyGridSelectionMode.RowSelect
        TS_SelectField.Visible = True
        TS_Calcul.Visible = True
        LblTitle.Visible = True
        ' Two tables with the same layout: DtFieldSearch lists every candidate field,
        ' DtSelectFieldSearch holds the saved choice loaded from configuration.
        DtFieldSearch = Appli.TablesDefinition.GetFieldSearch()
        DtSelectFieldSearch = Appli.TablesDefinition.GetFieldSearch()
        Pg.ViewTotal = True
        Dim RowIsMulti As Boolean = Not P.ParentPolymorphe Is Nothing
        ' Multi-level searches save their choice under a separate "multi" key, so the same
        ' Polymorphe keeps distinct choices for single and joined searches.
        Dim strSavedField = App.GetConfigElement("polymorphe/" + P.Id + "/" + If(RowIsMulti, "multi", "") + "searchfield", Nothing)
        Dim Ordre As Integer = 0
        LoadDatatableWithStringValue(DtSelectFieldSearch, strSavedField, "¦", "¶")

        AddDrsSelect(P, RowIsMulti, Ordre)

        ' Each ancestor gets its own block of 1000 ORDRE values (parent 1000, grandparent 2000);
        ' the SELECT later turns ORDRE back into the join alias level.
        If RowIsMulti Then
            Dim P1 As Polymorphe = P.ParentPolymorphe
            Ordre += 1000
            Do Until P1 Is Nothing
                AddDrsSelect(P1, True, Ordre)
                P1 = P1.ParentPolymorphe
                Ordre += 1000
            Loop
        End If

        For Each Dr As DataRow In DtFieldSearch.Rows ' Traduction si possible
            Dr("TITLE") = App.Traduction(Dr("Title"))
        Next

        Pg_FieldSearch.NotDeletedRow = True
        Pg_FieldSearch.NotInsertedRow = True
        Pg_FieldSearch.LoadData(General.GetXmlElementFromXElement(App.Xelt("xSearch")), DtFieldSearch, True, True, False)

        Dim SelectStringPart As New StringBuilder
        ' With no saved field the left panel opens for the user to choose and SQLSearch keeps its
        ' previous value.
        If DtFieldSearch.Select("SELECTED = 1").Length = 0 Then
            ' L'utilisateur n'a pas encore défini de recherche on montre le volet de gauche
            Sp.Panel1Collapsed = False
            Exit Sub
        End If
        ' L'utilisateur a défini une recherche , on lance la construction du XML et des champs de sélection
        SelectStringPart.Append("SELECT ")
        Dim Xml As Xml.XmlElement = General.GetXmlElementFromString("<polygrid><columns></columns></polygrid>")
        Dim FieldColor As String = ""
        For Each Dr As DataRow In DtFieldSearch.Rows
            ' An "Orange" row is the header row added per Polymorphe in multi mode; its title is
            ' kept and appended to the following field titles so equal names from different levels
            ' get distinct aliases.
            If General.Isnull(Dr("__BackColor__All"), "") = "Orange" Then FieldColor = Dr("TITLE")
            If General.Isnull(Dr("SELECTED"), False) Then
                ' Alias level is Floor(ORDRE / 1000) + 1, so a field with ORDRE 1003 is read as
                ' "R2.[field]" from the parent level.
                SelectStringPart.Append("R" & (Math.Floor(Dr("ORDRE") / 1000) + 1).ToString & ".[" + Dr("FIELD") + "] [" + Dr("TITLE") + IIf(FieldColor = "", "", " " + FieldColor) + "], ")
                ' Construction du Xml
                If Not IsDBNull(Dr("XML")) Then
                    Dim ColXml As Xml.XmlElement = Xml.OwnerDocument.CreateElement("column")

                    For Each attr As Xml.XmlAttribute In CType(Dr("XML"), Xml.XmlElement).Attributes
                        Dim NewAttr As Xml.XmlAttribute = Xml.OwnerDocument.ImportNode(attr, False)
                        ' Only display-related attributes are copied into the new column element.
                        If {"format", "backcolor", "forecolor", "field", "cellcolor"}.Contains(NewAttr.Name.ToLower) Then ColXml.Attributes.Append(NewAttr) ' Colonnes utiles pour la recherche
                        ' The copied field attribute is rewritten to the SELECT alias, so the grid
                        ' column binds to the renamed result column.
                        If NewAttr.Name = "field" Then NewAttr.Value = "{" + Dr("TITLE") + IIf(FieldColor = "", "", " " + FieldColor) + "}"
                    Next
                    Xml.ChildNodes(0).AppendChild(ColXml)
                End If

            End If
        Next
        Pg.Xml = Xml
        NotLoadXml = True
        ' Primary keys come from the top-most ancestor, at the deepest alias level; their "__PK__"
        ' aliases let UpdateDataRowInPolymorphe find rows later.
        If RowIsMulti Then
            Dim P1 As Polymorphe = P
            Dim Level As Int16 = 1

            Do Until P1.ParentPolymorphe Is Nothing
                P1 = P1.ParentPolymorphe
                Level += 1
            Loop

            For Each Dc As DataColumn In P1.CurrentDt.PrimaryKey
                SelectStringPart.Append("R" & Level.ToString & ".[" + Dc.ColumnName + "] [__PK__" + Dc.ColumnName + "], ")
            Next
        Else
            For Each Dc As DataColumn In P.CurrentDt.PrimaryKey
                SelectStringPart.Append("R1.[" + Dc.ColumnName + "] [__PK__" + Dc.ColumnName + "], ")
            Next
        End If

        ' Columns named like "__BackColor__Name" are split at the last "__" into "__BackColor__"
        ' and "Name"; when Name is a listed field the prefixed column is also selected, renamed
        ' with the field's title.
        For Each Col As DataColumn In P.CurrentDt.Columns
            If Col.ColumnName.StartsWith("__") And Not Col.ColumnName.StartsWith("__system") Then
                Dim Ori As String = Col.ColumnName.Substring(0, Col.ColumnName.LastIndexOf("__") + 2)
                Dim Field As String = Col.ColumnName.Substring(Col.ColumnName.LastIndexOf("__") + 2)
                Dim DrTmp As DataRow() = DtFieldSearch.Select("FIELD = '" & Field.Replace("'", "''") & "'")
                If DrTmp.Length > 0 Then
                    SelectStringPart.Append("R1.[" + Ori + DrTmp(0)("FIELD") + "] [" + Ori + DrTmp(0)("TITLE") + "], ")
                End If
            End If
        Next


        ' Drops the trailing ", " left by the last appended column.
        SelectStringPart.Remove(SelectStringPart.Length - 2, 2)
        Dim WHERESTRING As String = ""
        BuildSQLString(P, WHERESTRING, "", 1, RowIsMulti)
        SelectStringPart.Append(" FROM " + WHERESTRING)
        If P.PolySearch Is Nothing Then
            ' The combo-style popup is created only once per Polymorphe; IsComboBox hides the
            ' header and filter, so they are switched back on afterwards.
            P.PolySearch = New PolyList(P) With {.IsComboBox = True}

            P.PolySearch.Pg.ViewColumnHeader = True
            P.PolySearch.Pg.ViewFilter = True
            P.PolySearch.Pg.ViewRowHeader = True
            P.PolySearch.Pg.IsReadOnly = True
        End If
        SQLSearch = SelectStringPart.ToString
    End Sub
    ''' <summary>
    ''' Appends one level as "(sql) R&lt;Level&gt;" and recurses up the parent chain, so a child and
    ''' its parent give "(childSQL) R1 INNER JOIN (parentSQL) R2 ON ...".
    ''' </summary>
    Private Sub BuildSQLString(P As Polymorphe, ByRef SQLString As String, Link As String, Level As Int16, MultiSearch As Boolean)
        Dim MultirowTmp As Boolean = False
        If SQLString <> "" Then
            SQLString += " INNER JOIN "
            MultirowTmp = True
        End If

        ' Only the top Polymorphe is queried through GetSQL with its Where clause; ancestors use
        ' their SQL as stored.
        Dim str As String = If(P.ParentPolymorphe Is Nothing, P.GetSQL(P.Where, True), P.SQL)
        Dim STOrder As String = ""
        ' A trailing ORDER BY is cut off, together with the character before it, so the query can
        ' be wrapped in parentheses; it is put back after the alias only for a single-level
        ' search.
        If str.LastIndexOf("ORDER BY ", StringComparison.CurrentCultureIgnoreCase) > 0 Then
            STOrder = str.Substring(str.LastIndexOf("ORDER BY ", StringComparison.InvariantCultureIgnoreCase))
            str = str.Substring(0, str.LastIndexOf("ORDER BY ", StringComparison.InvariantCultureIgnoreCase) - 1)
        End If
        If MultiSearch Then
            STOrder = ""
        End If
        SQLString += "(" + str + ") R" + Level.ToString + " "

        If MultirowTmp Then
            SQLString += "ON "
            ' Link holds pairs "a¶b" separated by "¦"; the second part is the column of the
            ' previous (child) level and the first of this level, so "ID¶PARENT_ID" gives
            ' "R1.PARENT_ID = R2.ID AND ".
            For Each param As String In Link.Split("¦")
                If param <> "" Then
                    Dim Champs() As String = param.Split("¶")
                    SQLString += "R" + (Level - 1).ToString + "." + Champs(1) + " = R" + Level.ToString + "." + Champs(0) + " AND "
                End If
            Next
            ' Removes the final "AND " left after the last pair.
            SQLString = SQLString.Substring(0, SQLString.Length - 4)
        End If

        SQLString += STOrder

        If Not P.ParentPolymorphe Is Nothing Then
            ' The child's Link is passed, since it describes how this level joins the next one up.
            BuildSQLString(P.ParentPolymorphe, SQLString, P.Link, Level + 1, MultiSearch)
        End If
    End Sub
    ''' <summary>
    ''' Ordre is passed by value, so the increments here only number this Polymorphe's own rows; the
    ''' caller moves on by steps of 1000.
    ''' </summary>
    Private Sub AddDrsSelect(P As Polymorphe, MultiSearch As Boolean, Ordre As Integer)
        If MultiSearch Then
            Dim DrsTmp As DataRow() = DtFieldSearch.Select("POLYMORPHE_ID='" & P.Id.Replace("'", "''") + "' AND __BackColor__All IS NOT NULL")
            If DrsTmp.Length = 0 Then
                ' Adds the orange header row that titles this Polymorphe in the field list; an
                ' existing one only gets its new ORDRE.
                DtFieldSearch.Rows.Add(Nothing, P._Title, False, Nothing, P.Id, "Orange", True, Ordre)
            Else
                DrsTmp(0)("ORDRE") = Ordre
            End If
            Ordre += 1
        End If

        For Each Ch As Xml.XmlElement In P.Xml.SelectNodes("descendant::cell")
            AddDrsSelect(P, Ch, Ordre, MultiSearch)
            Ordre += 1
        Next
        If MultiSearch Then
            ' Column elements are listed only in multi mode; single mode lists cell elements
            ' alone.
            For Each Ch As Xml.XmlElement In P.Xml.SelectNodes("descendant::column")
                AddDrsSelect(P, Ch, Ordre, MultiSearch)
                Ordre += 1
            Next
        End If
    End Sub

    Private Sub AddDrsSelect(P As Polymorphe, Elt As Xml.XmlElement, Ordre As Integer, MultiSearch As Boolean)
        Dim Field As String = Elt.GetAttribute("field")
        ' Only visible elements bound as "{field}" to a column that exists in the Polymorphe's
        ' current data are offered.
        If Field.StartsWith("{") And Field.EndsWith("}") And Elt.GetAttribute("hidden") <> "true" Then

            Field = Field.Replace("{", "").Replace("}", "")
            If Field <> "" Then
                Dim Title As String = Elt.GetAttribute("title")
                If Title = "" Then Title = Field
                If P.CurrentDt?.Columns.Contains(Field) = True Then
                    Dim Sel As Boolean
                    Dim DrTmp As DataRow() = DtFieldSearch.Select("FIELD='" & Field & "' AND POLYMORPHE_ID = '" & P.Id.Replace("'", "''") & "'")
                    ' The saved selection is matched on field name alone in single mode, and on
                    ' field plus Polymorphe id in multi mode.
                    Dim DrSelected() As DataRow = DtSelectFieldSearch.Select("FIELD='" & Field & "'" + If(MultiSearch, " AND POLYMORPHE_ID = '" & P.Id.Replace("'", "''") & "'", ""))

                    If DrSelected.Length > 0 Then
                        Sel = DrSelected(0)("SELECTED")
                    Else
                        Sel = False
                    End If
                    ' An existing row is updated rather than added, so running InitSearch again
                    ' does not duplicate fields.
                    If DrTmp.Length = 0 Then
                        DtFieldSearch.Rows.Add(Field, Title, Sel, Elt, P.Id, DBNull.Value, False, Ordre)
                    Else
                        DrTmp(0)("TITLE") = Title
                        DrTmp(0)("SELECTED") = Sel
                        DrTmp(0)("XML") = Elt
                        DrTmp(0)("POLYMORPHE_ID") = P.Id
                        DrTmp(0)("ORDRE") = Ordre
                    End If
                End If
            End If
        End If
    End Sub
    Public Sub ApplyFilter(Filter As String)
        Try
            Pg.CurrentFilter.Clear()
            Pg.FilterFromPols = True

            If Filter <> "" Then
                SearchPattern = ""
                ' A leading "%" is added and "*" acts as a wildcard: "ab*cd" becomes "%ab%cd" and
                ' splits into "", "ab", "cd".
                Filter = "%" + Filter.Replace("*", "%")
                ' The search fields come from the Polymorphe's SQLSearch list, one per ";", mapped
                ' to the column title the search grid uses.
                Dim SQLs() As String = _P.SQLSearch.Split(";")

                Dim Ojoin As String = ""
                For Each SQL As String In SQLs
                    Dim F As String = SQL.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                    For Each Col As PolyCellStructure In _P.Un.Columns
                        If Col.FieldNameWithoutAccodance = F Then
                            F = If(Col.Title = "", F, Col.Title)
                            Exit For
                        End If
                    Next
                    If Pg.CurrentDt.Columns.Contains(F) Then
                        Ojoin = ""
                        Dim FlagNotFirst As Boolean = False
                        ' The first part is always empty because of the added "%", so each
                        ' fragment becomes "[F] LIKE '%frag%'"; fragments are ANDed within a
                        ' column and columns are ORed together.
                        For Each PAT As String In Filter.ToString.Split("%")
                            If FlagNotFirst Or PAT.Length > 0 Then
                                If FlagNotFirst Then PAT = "%" + PAT
                                Ojoin += If(Ojoin = "", "", " AND ") + "[" + F + "] LIKE '" + PAT.Replace("'", "''") + "%'"
                            End If
                            FlagNotFirst = True
                        Next
                        SearchPattern += "(" + Ojoin + ") OR "
                    End If
                Next

                ' When no listed field exists in the grid, a message is shown and the timer is not
                ' started.
                If SearchPattern = "" Then
                    SendViewMessage(Pg, "Vous n'avez pas défini de critères de filtre sur votre recherche automatique")
                    Exit Sub
                Else
                    ' Removes the trailing " OR ".
                    SearchPattern = SearchPattern.Substring(0, SearchPattern.Length - 4)
                End If
            Else
                SearchPattern = ""
            End If
            ' Controler si des SQL Filter sont à appliquer 
            TpsSearchTap.Start()
        Catch ex As Exception
            SendViewMessage(Pg, ex.Message)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Once started this timer keeps ticking; it returns early until the pattern changes, then
    ''' applies it on a background task while TpsSearch waits to redraw.
    ''' </summary>
    Private Sub TpsSearchTap_Tick(sender As Object, e As EventArgs) Handles TpsSearchTap.Tick
        If LastSearchPattern = SearchPattern Then Exit Sub
        If Not FilterIsOk Then Exit Sub
        If FilterIsDrawing Then Exit Sub
        FilterIsOk = False
        TpsSearch.Start()
        LastSearchPattern = SearchPattern
        Task.Run(Sub()
                     Try
                         Pg.Bs.Filter = SearchPattern
                     Catch ex As Exception

                     End Try
                     FilterIsOk = True
                 End Sub)

    End Sub

    ''' <summary>
    ''' Runs after the background filter finishes: refreshes scrollbar and totals, clears the
    ''' message and selects the first row, with FilterIsDrawing blocking a new filter meanwhile.
    ''' </summary>
    Private Sub TpsSearch_Tick(sender As Object, e As EventArgs) Handles TpsSearch.Tick
        If FilterIsOk = False Then Exit Sub
        FilterIsDrawing = True
        TpsSearch.Stop()
        AdjustVerticalScrollBar(Pg)
        CalculatePolygridTotal(Pg)
        SendViewMessage(Pg, "")
        Pg.SelectedRow(0)
        FilterIsDrawing = False
    End Sub
    ''' <summary>
    ''' Mirrors an edited source row into the search results, matching on the "__PK__" alias of its
    ''' first primary key column; a new result row is created when none matches.
    ''' </summary>
    Public Sub UpdateDataRowInPolymorphe(Dr As DataRow, P As PolyGrid)
        Try
            Dim Filter As String = "[__PK__" + P.CurrentDt.PrimaryKey(0).ColumnName + "] = '" + Dr(P.CurrentDt.PrimaryKey(0).ColumnName).ToString + "'"
            Dim DrM As DataRow
            If Pg.CurrentDt Is Nothing Then Exit Sub
            Dim DrsM As DataRow() = Pg.CurrentDt.Select(Filter)
            If DrsM.Length = 0 Then
                DrM = Pg.CurrentDt.NewRow()
                DrM("__PK__" + P.CurrentDt.PrimaryKey(0).ColumnName) = Dr(P.CurrentDt.PrimaryKey(0).ColumnName)
            Else
                DrM = DrsM(0)
            End If
            For Each Dc As DataColumn In Dr.Table.Columns
                Dim NewFieldName As String = Dc.ColumnName
                ' Source columns are renamed to their titles, as the search SELECT aliased them;
                ' columns absent from the results are skipped.
                For Each FieldStr As PolyCellStructure In P.Columns
                    If FieldStr.FieldNameWithoutAccodance = NewFieldName Then
                        NewFieldName = FieldStr.Title
                        Exit For
                    End If
                Next

                If DrM.Table.Columns.Contains(NewFieldName) Then DrM(NewFieldName) = Dr(Dc.ColumnName)
            Next

            If DrsM.Length = 0 Then DrM.Table.Rows.Add(DrM)
            ' AcceptChanges leaves the mirrored row unchanged in state so it is not treated as a
            ' pending edit.
            Pg.CurrentDt.AcceptChanges()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub DeleteDataRowInPolymorhe(Filter As String)
        Try

            Dim DrsM As DataRow() = Pg.CurrentDt.Select(Filter)
            If DrsM.Length > 0 Then
                ' Only the first match is removed; AcceptChanges after Delete takes the row out of
                ' the table instead of leaving it marked deleted.
                DrsM(0).Delete()
                DrsM(0).AcceptChanges()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Property IsComboBox As Boolean
        Set(value As Boolean)
            ' Combo mode is borderless with no toolbar and an empty IdSave; the grid header and
            ' filter row follow the opposite of the value.
            If value Then
                FormBorderStyle = FormBorderStyle.None
                TS.Visible = False
                IdSave = ""
            Else
                FormBorderStyle = FormBorderStyle.SizableToolWindow
                TS.Visible = True
            End If
            Pg.ViewColumnHeader = Not value
            Pg.ViewFilter = Not value
            _IsComboBox = value
        End Set
        Get
            Return _IsComboBox
        End Get
    End Property


    Public Property Id As String
        Get
            Return Pg.Id
        End Get
        Set(value As String)
            Pg.Id = value
        End Set
    End Property
    Public ReadOnly Property Result As String
        Get
            If Pg.SelectedRows.Count > 0 Then
                If General.Isnull(FieldResult, "") <> "" Then
                    ' A FieldResult naming a missing column is reset, so the first column of the
                    ' data is used instead.
                    If Not Pg.CurrentDt.Columns.Contains(FieldResult) Then FieldResult = ""
                End If

                If FieldResult = "" Then FieldResult = Pg.SelectedRows(0).Table.Columns(0).ColumnName

                If Not MultiSelect Then
                    Result = General.Isnull(Pg.SelectedRows.Item(0).Item(FieldResult), "").ToString
                Else
                    ' Multi-select joins every selected row's value with "|"; "A|B|" is trimmed to
                    ' "A|B".
                    Result = ""
                    For Each Dr As DataRow In Pg.SelectedRows
                        Result += General.Isnull(Dr.Item(FieldResult), "").ToString + "|"
                    Next
                    Result = Result.Substring(0, Result.Length - 1).Substring(0, Result.Length - 1)
                End If
                Return Result
            Else
                Return ""
            End If
        End Get
    End Property

End Class
