' Edits an action's query settings as a single-row table in the Pg grid and writes them back into
' the action row's PARAMETERS column as one string. LoadData must run first: it keeps a reference
' to the row, builds the table, restores any saved string and only then enables saving. Each
' validated grid value calls SaveDr, which can infer the TYPE column from the SQL text before
' serializing the whole table again.
Imports Microsoft.Data.SqlClient
Imports SQPZFunctions

Public Class ActionQuery
    Private _Dr As DataRow 'data row to save
    ''' <summary>
    ''' Starts True so validation events raised while LoadData fills the grid cannot overwrite
    ''' PARAMETERS with a half-loaded table; LoadData clears it as its last step.
    ''' </summary>
    Private StopEvt As Boolean = True
    Private DtQuery As DataTable
    Public Sub LoadData(ByVal Dr As DataRow, ByVal P As PolyGrid)
        _Dr = Dr
        DtQuery = Appli.TablesDefinition.GetQueryParams
        Pg.NotInsertedRow = True
        Pg.NotDeletedRow = True
        Pg.LoadData(Appli.App.Xelt("xQuery"), DtQuery, False, True, True)
        If General.Isnull(Dr("PARAMETERS"), "") <> "" Then
            GlobalPolymorphe.LoadDatatableWithStringValue(DtQuery, Dr("PARAMETERS"), "¦", "¶")
        End If
        ' When PARAMETERS was empty nothing was restored, so a blank row is added to give
        ' CurrentDr and SaveDr a row 0 to edit.
        If DtQuery.Rows.Count = 0 Then
            DtQuery.Rows.Add(DtQuery.NewRow)
        End If
        Pg.CurrentDr = DtQuery.Rows(0)
        StopEvt = False
    End Sub

    Private Sub Pg_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg.ValueValidate
        SaveDr()
    End Sub

    Private Sub SaveDr()
        If Not StopEvt Then
            If DtQuery.Rows.Count > 0 Then
                With DtQuery.Rows(0)
                    ' TYPE is inferred only while it is still null, so a type the user chose is
                    ' never replaced. Example: "  UPDATE t SET a=1" becomes "update t set a=1" and
                    ' gives "Exécuter", "select ..." gives "Prévisualiser", and any other text
                    ' leaves TYPE null.
                    If IsDBNull(.Item("TYPE")) Then
                        Dim _Sql As String = General.Isnull(.Item("SQL"), "").ToString.ToLower.Trim
                        If _Sql.StartsWith("exec") Or _Sql.StartsWith("update") Or _Sql.StartsWith("delete") Then
                            .Item("TYPE") = "Exécuter"
                        ElseIf _Sql.StartsWith("select") Or _Sql.StartsWith("declare") Then
                            .Item("TYPE") = "Prévisualiser"
                        End If
                    End If
                End With
            End If
            ' The same two separators as in LoadData are used, so the saved string can be read
            ' back there.
            Dim _Str As String = GlobalPolymorphe.GetStringWithDatatable(DtQuery, "¦", "¶")
            _Dr("PARAMETERS") = _Str
        End If
    End Sub
End Class
