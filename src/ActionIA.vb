' Edits the settings of an AI action as a single grid row and stores them, serialized, in the
' PARAMETERS column of the caller's row. LoadData fills the table from that string and enables the
' handlers. After that, each validated edit or API key entry rewrites the whole string through
' SaveDr.
Imports SQPZFunctions

Public Class ActionIA
    Private _Dr As DataRow
    ''' <summary>
    ''' Stays True until LoadData finishes, so grid events raised while loading don't overwrite
    ''' PARAMETERS.
    ''' </summary>
    Private StopEvt As Boolean = True
    Private DtIA As DataTable

    Public Sub LoadData(ByVal Dr As DataRow, P As PolyGrid)
        _Dr = Dr
        DtIA = Appli.TablesDefinition.GetActionIA
        Pg.NotInsertedRow = True
        Pg.NotDeletedRow = True
        Pg.LoadData(Appli.App.Xelt("xIA"), DtIA, False, True, True)
        If General.Isnull(Dr("PARAMETERS"), "") <> "" Then LoadDatatableWithStringValue(DtIA, Dr("PARAMETERS"), "¦", "¶")
        If DtIA.Rows.Count = 0 Then DtIA.Rows.Add(DtIA.NewRow())
        If IsDBNull(DtIA.Rows(0).Item("IA")) Then DtIA.Rows(0).Item("IA") = "Mistral IA"
        Pg.CurrentDr = DtIA.Rows(0)
        StopEvt = False
    End Sub

    Private Sub Pg_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg.ValueValidate
        SaveDr()
    End Sub
    Private Sub SaveDr()
        If StopEvt Then Exit Sub
        Dim St As String = GetStringWithDatatable(DtIA, "¦", "¶")
        _Dr("PARAMETERS") = St
    End Sub

    Private Sub BtnAPI_Click(sender As Object, e As EventArgs) Handles BtnAPI.Click
        Dim S As String = PolyInputBox("Veuillez saisir la clé de l'API IA" & vbCrLf &
                                       "Celle-ci sera cryptée et uniquement valable pour la base de données en cours." & vbCrLf &
                                       "Veuillez ne pas divulguer cette clé", "Clé API IA", Nothing, "", False)
        ' An empty answer keeps the stored key. Any other answer is encrypted with the upper-cased
        ' database name.
        If S <> "" Then
            Pg.CurrentDr.Item("API_KEY") = General.Crypt(S, Pold.Database.ToUpper)
        End If
        SaveDr()
        Pg.Refresh()
    End Sub
End Class
