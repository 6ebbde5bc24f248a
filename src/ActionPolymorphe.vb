' Edits the PARAMETERS column of one DataRow as five tables packed into a single string. LoadData
' splits the stored text on "¥" into a general parameter table followed by read-only, insert,
' delete and export tables, and each section is parsed with "¦" and "¶" separators. The four
' buttons edit those last four tables in MenuVisibility dialogs. SaveDr packs all five back in the
' same order after every validated grid value or accepted dialog, and StopEvt blocks those writes
' until LoadData has finished.
Imports SQPZFunctions

Public Class ActionPolymorphe
  Private _Dr As DataRow
  Private DtPolymorphe As DataTable
  Private DtReadOnly As DataTable
  Private DtInsert As DataTable
  Private DtDelete As DataTable
  Private DtExport As DataTable
  ''' <summary>
  ''' Starts True so validation events raised while LoadData fills the grid do not write half-loaded
  ''' tables back into the row; LoadData clears it as its last step.
  ''' </summary>
  Private StopEvt As Boolean = True


  ''' <summary>
  ''' Must run before any button or validation event, because RedrawBtn and SaveDr read the tables
  ''' assigned here.
  ''' </summary>
  Public Sub LoadData(Dr As DataRow, P As PolyGrid)
    _Dr = Dr
    DtPolymorphe = Appli.TablesDefinition.GetPolymorpheParams
    DtReadOnly = Appli.TablesDefinition.GetMenuVisibility() 'Table de zone non visible
    DtInsert = Appli.TablesDefinition.GetMenuVisibility() 'Table de zone non visible
    DtDelete = Appli.TablesDefinition.GetMenuVisibility() 'Table de zone non visible
    DtExport = Appli.TablesDefinition.GetMenuVisibility() 'Table de zone non visible
    Pg.NotInsertedRow = True
    Pg.NotDeletedRow = True

    Pg.LoadData(Appli.App.Xelt("xPol"), DtPolymorphe, False, True, True)

    ' A DBNull or empty value skips parsing. Missing trailing sections are tolerated: for example,
    ' "a¥b" gives a two-element array, so only DtPolymorphe and DtReadOnly are parsed and the
    ' other three keep the freshly fetched tables.
    If General.Isnull(Dr("PARAMETERS"), "") <> "" Then
      Dim S() As String = Dr("PARAMETERS").ToString.Split({"¥"}, StringSplitOptions.None)
      GlobalPolymorphe.LoadDatatableWithStringValue(DtPolymorphe, S(0), "¦", "¶")
      If S.Length > 1 Then GlobalPolymorphe.LoadDatatableWithStringValue(DtReadOnly, S(1), "¦", "¶")
      If S.Length > 2 Then GlobalPolymorphe.LoadDatatableWithStringValue(DtInsert, S(2), "¦", "¶")
      If S.Length > 3 Then GlobalPolymorphe.LoadDatatableWithStringValue(DtDelete, S(3), "¦", "¶")
      If S.Length > 4 Then GlobalPolymorphe.LoadDatatableWithStringValue(DtExport, S(4), "¦", "¶")
    End If
    ' Guarantees that row 0 exists for the CurrentDr assignment below, even when nothing was
    ' stored.
    If DtPolymorphe.Rows.Count = 0 Then DtPolymorphe.Rows.Add(DtPolymorphe.NewRow)

    GlobalPolymorphe.WashDtUser(DtReadOnly)
    GlobalPolymorphe.WashDtUser(DtInsert)
    GlobalPolymorphe.WashDtUser(DtDelete)
    GlobalPolymorphe.WashDtUser(DtExport)
    Pg.CurrentDr = DtPolymorphe.Rows(0)
    RedrawBtn()
    StopEvt = False
  End Sub
  Private Sub Pg_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg.ValueValidate
    SaveDr()
  End Sub
  Private Sub SaveDr()
    If StopEvt = False Then
      GlobalPolymorphe.ClearDtNonVisible(DtReadOnly)
      GlobalPolymorphe.ClearDtNonVisible(DtInsert)
      GlobalPolymorphe.ClearDtNonVisible(DtDelete)
      ' Sections are written in the same order LoadData reads them by index (0 to 4), so the two
      ' lists must change together.
      Dim StrString As String = GlobalPolymorphe.GetStringWithDatatable(DtPolymorphe, "¦", "¶")
      StrString &= "¥"
      StrString &= GlobalPolymorphe.GetStringWithDatatable(DtReadOnly, "¦", "¶")
      StrString &= "¥"
      StrString &= GlobalPolymorphe.GetStringWithDatatable(DtInsert, "¦", "¶")
      StrString &= "¥"
      StrString &= GlobalPolymorphe.GetStringWithDatatable(DtDelete, "¦", "¶")
      StrString &= "¥"
      StrString &= GlobalPolymorphe.GetStringWithDatatable(DtExport, "¦", "¶")
      _Dr("PARAMETERS") = StrString
    End If
  End Sub
  ''' <summary>
  ''' One handler serves all four buttons and dispatches on sender.Name, so each button name must
  ''' match one of the Case labels.
  ''' </summary>
  Private Sub Btn_ReadOnly_Click(sender As Object, e As EventArgs) Handles Btn_ReadOnly.Click, Btn_Delete.Click, Btn_Insert.Click, Btn_Export.Click
    Dim F As New MenuVisibility
    F.Text = "Définition de la propriété " + sender.text
    Dim DtT As DataTable = Nothing
    Dim xUserList As XElement = Appli.App.Xelt("xUserList")
    Select Case sender.Name
      Case "Btn_ReadOnly"
        ' The dialog works on a copy, so cancelling leaves the field untouched.
        DtT = DtReadOnly.Copy
        F.RBNV.Text = "Lecture Seule"
        F.RBV.Text = "Lecture écriture"
      Case "Btn_Insert"
        DtT = DtInsert.Copy
        F.RBNV.Text = "Insertion Interdite"
        F.RBV.Text = "Insertion Autorisée"
      Case "Btn_Delete"
        DtT = DtDelete.Copy
        F.RBNV.Text = "Suppression Interdite"
        F.RBV.Text = "Suppresion Autorisée"
      Case "Btn_Export"
        DtT = DtExport.Copy
        F.RBNV.Text = "Export Interdit"
        F.RBV.Text = "Export Autorisé"
    End Select
    F.LoadData(DtT, xUserList)
    ' Only on OK is the edited copy swapped in, the button recoloured and the row rewritten.
    If F.ShowDialog() = DialogResult.OK Then
      Select Case sender.Name
        Case "Btn_ReadOnly"
          DtReadOnly = DtT
        Case "Btn_Insert"
          DtInsert = DtT
        Case "Btn_Delete"
          DtDelete = DtT
        Case "Btn_Export"
          DtExport = DtT
      End Select
      RedrawBtn()
      SaveDr()
    End If
    ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
    F.Dispose()
  End Sub
  ''' <summary>
  ''' A button turns red when its table has at least one row with NON_VISIBLE = 1 and black
  ''' otherwise; for example, a table with no flagged rows leaves the button black.
  ''' </summary>
  Private Sub RedrawBtn()
    If DtReadOnly.Select("NON_VISIBLE = 1").Length > 0 Then
      Btn_ReadOnly.ForeColor = Color.Red
    Else
      Btn_ReadOnly.ForeColor = Color.Black
    End If
    If DtInsert.Select("NON_VISIBLE = 1").Length > 0 Then
      Btn_Insert.ForeColor = Color.Red
    Else
      Btn_Insert.ForeColor = Color.Black
    End If
    If DtDelete.Select("NON_VISIBLE = 1").Length > 0 Then
      Btn_Delete.ForeColor = Color.Red
    Else
      Btn_Delete.ForeColor = Color.Black
    End If
    If DtExport.Select("NON_VISIBLE = 1").Length > 0 Then
      Btn_Export.ForeColor = Color.Red
    Else
      Btn_Export.ForeColor = Color.Black
    End If
  End Sub
End Class
