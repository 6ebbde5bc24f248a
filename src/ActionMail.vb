' Edits mail settings the same way: LoadData parses PARAMETERS into a one-row table shown in the
' grid, and each validated edit serializes that table back into the caller's row.
Imports SQPZFunctions

Public Class ActionMail
    Private _Dr As DataRow
    Private StopEvt As Boolean = True
    Private DtMail As DataTable

    Public Sub LoadData(ByVal Dr As DataRow, P As PolyGrid)
        _Dr = Dr
        DtMail = Appli.TablesDefinition.GetMailParams
        Pg.NotInsertedRow = True
        Pg.NotDeletedRow = True
        Pg.LoadData(Appli.App.Xelt("xMail"), DtMail, False, True, True)
        If General.Isnull(Dr("PARAMETERS"), "") <> "" Then LoadDatatableWithStringValue(DtMail, Dr("PARAMETERS"), "¦", "¶")
        If DtMail.Rows.Count = 0 Then DtMail.Rows.Add(DtMail.NewRow())
        Pg.CurrentDr = DtMail.Rows(0)
        StopEvt = False
    End Sub

    Private Sub Pg_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg.ValueValidate
        SaveDr()
    End Sub
    Private Sub SaveDr()
        If StopEvt Then Exit Sub
        ' Rebuilds the full string from every row, not just the edited value.
        _Dr("PARAMETERS") = GetStringWithDatatable(DtMail, "¦", "¶")
    End Sub

End Class
