' Loads pivot settings into two grids from one packed string, split on "¥" into a pivot part and a
' definition part. Each part is unpacked into its table, both grids are then bound, and FieldList
' supplies the choices for their field columns.
Imports SQPZFunctions

Public Class PolyPivot
    Inherits BaseForm

    Friend DtP As DataTable
    Friend DtPDef As DataTable


    Public Sub LoadData(ByVal Cf As String, ByVal FieldList As String)

        DtP = Appli.TablesDefinition.GetPivot
        DtPDef = Appli.TablesDefinition.GetPivotDef

        PgP.NotDeletedRow = True
        PgP.NotInsertedRow = True

        Dim parts As String() = Isnull(Cf, "").ToString.Split({"¥"}, StringSplitOptions.None)
        ' With fewer than two parts, neither table is loaded from Cf.
        If parts.Length >= 2 Then
            LoadDatatableWithStringValue(DtP, parts(0), "¦", "¶")
            LoadDatatableWithStringValue(DtPDef, parts(1), "¦", "¶")
        End If

        ' A blank row gives PgP a current row to edit.
        If DtP.Rows.Count = 0 Then
            DtP.Rows.Add(DtP.NewRow)
        End If
        PgP.CurrentDr = DtP.Rows(0)

        PgP.LoadData(Appli.App.Xelt("xPivot"), DtP, False, True, False)
        PgPDef.LoadData(Appli.App.Xelt("xPivotDef"), DtPDef, False, True, False)

        LoadComboList(PgP, "CHAMP", FieldList, True, False, 0, 0, "")
        LoadComboList(PgP, "DESCRIPTION", FieldList, True, False, 0, 0, "")
        LoadComboList(PgPDef, "CHAMP", FieldList, True, False, 0, 0, "")

    End Sub

End Class
