' Edits a graph definition kept in the row's PARAMETERS field as two serialised tables, graph
' settings and series, joined by ¥. LoadData parses that text into DtGraph and DtSeries, binds
' them to PgGraph and PgSeries, then clears StopEvt so later saves are allowed. Each validated
' edit in either grid rewrites the whole field and reloads PGr with both tables.
Imports SQPZFunctions

Public Class ActionGraph
    Private _Dr As DataRow
    Private StopEvt As Boolean = True
    Private DtGraph As DataTable
    Private DtSeries As DataTable

    Public Sub LoadData(Dr As DataRow, P As PolyGrid)
        _Dr = Dr
        DtGraph = Appli.TablesDefinition.GetGraph
        DtSeries = Appli.TablesDefinition.GetGraphSeries

        PgGraph.NotInsertedRow = True
        PgGraph.NotDeletedRow = True

        ' Without both ¥-separated parts, a single default graph row titled "Titre" is created
        ' instead.
        Dim A() As String = isNull(Dr("PARAMETERS"), "").ToString.Split("¥")
        If A.Length >= 2 Then
            LoadDatatableWithStringValue(DtGraph, A(0), "¦", "¶")
            LoadDatatableWithStringValue(DtSeries, A(1), "¦", "¶")
        Else
            DtGraph.Rows.Add(DtGraph.NewRow)
            DtGraph.Rows(0).Item("TITRE") = "Titre"
        End If
        PgGraph.LoadData(Appli.App.Xelt("xGraph"), DtGraph, False, True, False)
        PgSeries.LoadData(Appli.App.Xelt("xGraphSeries"), DtSeries, False, True, True)
        PgGraph.CurrentDr = DtGraph.Rows(0)
        ' StopEvt is cleared first so this call stores the loaded or defaulted tables back into
        ' the row and draws PGr.
        StopEvt = False
        Pg_ValueValidate(P, Nothing)
        LoadListPgSeries()
    End Sub
    Private Sub SaveDr()
        If Not StopEvt Then
            Dim St As String = GetStringWithDatatable(DtGraph, "¦", "¶") & "¥" & GetStringWithDatatable(DtSeries, "¦", "¶")
            _Dr("PARAMETERS") = St
        End If
    End Sub

    Private Sub Pg_ValueValidate(P As PolyGrid, NewValue As Object) Handles PgGraph.ValueValidate, PgSeries.ValueValidate
        SaveDr()
        PGr.LoadData(DtGraph, DtSeries, False, Nothing)
        ' Only the graph grid holds the SQL, so only its edits refresh the series column lists.
        If P Is PgGraph Then
            LoadListPgSeries()
        End If
    End Sub
    Private Sub LoadListPgSeries()
        'On Verifie si la requete génère des variables
        If isNull(DtGraph.Rows(0).Item("SQL"), "") <> "" Then
            Dim Dt As DataTable = Pold.GetDataQuery(CStr(DtGraph.Rows(0).Item("SQL")), "", False, True, False, Nothing, 30000, False, False)
            If Not Dt Is Nothing Then
                ' Columns A and B give "LIST:A;B;", trimmed to "LIST:A;B" for both combos; a
                ' Nothing result leaves the lists unchanged.
                Dim St As String = "LIST:"
                For Each Dc As DataColumn In Dt.Columns
                    St &= Dc.ColumnName & ";"
                Next
                LoadComboList(PgSeries, "COLONNE", St.Substring(0, St.Length - 1), True, False, 0, 0, "")
                LoadComboList(PgSeries, "VALEUR", St.Substring(0, St.Length - 1), True, False, 0, 0, "")
            End If
        End If
    End Sub
End Class
