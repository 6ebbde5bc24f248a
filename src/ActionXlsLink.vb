' Edits two tables, a single-row parameter set and a list of links, and stores both in the row's
' PARAMETERS column as the parameter string, "¥", then the link string. LoadData restores both
' halves and then enables saving. Leaving either grid triggers SaveDr.
Imports SQPZFunctions

Public Class ActionXlsLink
    Private _Dr As DataRow 'data row to save
    Private DtParam As DataTable
    Private DtLink As DataTable
    Private StopEvt As Boolean = True
    Public Sub LoadData(ByVal Dr As DataRow, ByVal P As PolyGrid)
        _Dr = Dr
        DtParam = Appli.TablesDefinition.GetXlsFusionParams
        DtLink = Appli.TablesDefinition.GetXlsFusionLinks
        PgParam.LoadData(Appli.App.Xelt("xXlsFusionParam"), DtParam, False, True, False)
        PgLink.LoadData(Appli.App.Xelt("xXlsFusionLink"), DtLink, False, True, True)


        Dim _Values() = General.Isnull(Dr("PARAMETERS"), "").ToString.Split("¥")
        ' Both halves are restored only when exactly one "¥" is present. Otherwise the tables stay
        ' as GetXlsFusionParams and GetXlsFusionLinks returned them.
        If _Values.Length = 2 Then
            GlobalPolymorphe.LoadDatatableWithStringValue(DtParam, _Values(0), "¦", "¶")
            GlobalPolymorphe.LoadDatatableWithStringValue(DtLink, _Values(1), "¦", "¶")
        End If
        ' Guarantees a row 0 for CurrentDr when nothing was restored.
        If DtParam.Rows.Count = 0 Then
            DtParam.Rows.Add(DtParam.NewRow)
        End If
        PgParam.CurrentDr = DtParam.Rows(0)
        PgLink.AutoResizeRow = False
        StopEvt = False
    End Sub

    ''' <summary>
    ''' Saving happens on focus loss rather than on each value, so an edit is written only once the
    ''' user leaves a grid.
    ''' </summary>
    Private Sub PgLink_LostFocus(sender As Object, e As EventArgs) Handles PgParam.LostFocus, PgLink.LostFocus
        SaveDr()
    End Sub

    Private Sub SaveDr()
        If Not StopEvt Then
            Dim _Str As String = GlobalPolymorphe.GetStringWithDatatable(DtParam, "¦", "¶")
            ' The order must match LoadData, which reads parameters from the first part and links
            ' from the second.
            _Str &= "¥"
            _Str &= GlobalPolymorphe.GetStringWithDatatable(DtLink, "¦", "¶")
            _Dr("PARAMETERS") = _Str
        End If
    End Sub
End Class
