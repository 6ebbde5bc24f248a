' Lets a user edit one row's PARAMETERS string through the grid Pg, which is bound to a parameter
' table. LoadData decodes the string into DtParam, and each validated edit re-encodes the table
' back into the row through SaveDr.
Imports SQPZFunctions
Public Class ActionPolyReport
    Private _Dr As DataRow
    ''' <summary>
    ''' Stays True until LoadData finishes, so SaveDr does nothing while the grid is being filled.
    ''' </summary>
    Private StopEvt As Boolean = True
    Dim DtParam As DataTable
    Private _DataPrintsUser As String

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Ouvre cet usercontrol
    ''' </summary>
    ''' <param name="Dr"></param>
    ''' <param name="P">Polygrid de la page d'engragement que l'on utilise pour remonter la structure</param>
    Public Sub LoadData(Dr As DataRow, P As PolyGrid)
        _Dr = Dr
        DtParam = Appli.TablesDefinition.GetPolyReportParams()
        Pg.NotInsertedRow = True
        Pg.NotDeletedRow = True
        Pg.LoadData(Appli.Xelt("xPolyReportAction"), DtParam, False, True, False)
        If Isnull(Dr("PARAMETERS"), "") <> "" Then
            ' The first ¥ segment holds the table rows. An optional second segment is kept as is
            ' in _DataPrintsUser and appended again on save.
            Dim ListParam() As String = Isnull(Dr("PARAMETERS"), "").ToString.Split("¥")
            LoadDatatableWithStringValue(DtParam, ListParam(0), "¦", "¶")
            If ListParam.Length = 2 Then
                _DataPrintsUser = ListParam(1)
            End If
        End If
        ' Makes sure a row exists so Pg.CurrentDr can always point at row 0.
        If DtParam.Rows.Count = 0 Then
            DtParam.Rows.Add(DtParam.NewRow)
        End If


        Pg.CurrentDr = DtParam.Rows(0)
        StopEvt = False
        ' Runs right after StopEvt is cleared, so the re-encoded string is written to the row even
        ' if the user edits nothing.
        SaveDr()


    End Sub
    Private Sub Pg_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg.ValueValidate
        SaveDr()
    End Sub

    Private Sub SaveDr()
        If StopEvt Then
            Exit Sub
        End If
        Dim ChaineSave As String = GetStringWithDatatable(DtParam, "¦", "¶")
        ' The ¥ separator and second segment are added only when that segment is non-empty.
        If _DataPrintsUser <> "" Then
            ChaineSave &= "¥" & _DataPrintsUser
        End If

        _Dr("PARAMETERS") = ChaineSave
    End Sub


End Class
