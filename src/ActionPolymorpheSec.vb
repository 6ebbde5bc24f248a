' Edits a row's PARAMETERS string, which bundles polymorphe settings, a PERE/FILS column mapping
' and three per-user tables for read-only, insert and delete. LoadData splits the stored
' ¥-separated string into those tables and binds the first two to the grids Pg and PgLink. It
' fills PgLink's PERE choices from the SQL in the calling page's XML, and its FILS choices from
' the SQL in the XML of the polymorphe selected in Pg. Grid edits, row deletes and confirmed
' dialogs all go through SaveDr, which rebuilds the whole string in a fixed segment order. StopEvt
' keeps SaveDr silent until loading completes.
Imports SQPZFunctions

Public Class ActionPolymorpheSec
    Dim DtPolymorphe As DataTable
    Dim DtReadOnly As DataTable
    Dim DtInsert As DataTable
    Dim DtDelete As DataTable

    Private _Dr As DataRow
    ''' <summary>
    ''' Stays True until the end of LoadData, so grid events raised during loading do not overwrite
    ''' PARAMETERS.
    ''' </summary>
    Private StopEvt As Boolean = True
    Private ReadOnly DtLink As New DataTable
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
        DtPolymorphe = Appli.TablesDefinition.GetPolymorpheParams()

        DtReadOnly = Appli.TablesDefinition.GetMenuVisibility
        DtInsert = Appli.TablesDefinition.GetMenuVisibility
        DtDelete = Appli.TablesDefinition.GetMenuVisibility
        Pg.NotInsertedRow = True
        Pg.NotDeletedRow = True
        Pg.LoadData(Appli.Xelt("xPol"), DtPolymorphe, False, True, True)
        DtLink.Columns.Add("PERE")
        DtLink.Columns.Add("FILS")
        PgLink.ViewFilter = False
        PgLink.LoadData(Appli.Xelt("xMap"), DtLink, False, True, True)
        ' Segment 0 is polymorphe, 1 is link, and 2 to 4 are read-only, insert and delete. For
        ' example, "a¥b¥c" loads polymorphe, link and read-only, and leaves insert and delete as
        ' freshly loaded. A string with fewer than two segments loads nothing.
        Dim ListParam() As String = Isnull(Dr("PARAMETERS"), "").ToString.Split("¥")
        If ListParam.Length >= 2 Then
            LoadDatatableWithStringValue(DtPolymorphe, ListParam(0), "¦", "¶")
            If DtPolymorphe.Rows.Count = 0 Then
                DtPolymorphe.Rows.Add(DtPolymorphe.NewRow)
            End If
            Pg.CurrentDr = DtPolymorphe.Rows(0)

            LoadDatatableWithStringValue(DtLink, ListParam(1), "¦", "¶")
            If ListParam.Length > 2 Then
                LoadDatatableWithStringValue(DtReadOnly, ListParam(2), "¦", "¶")
            End If
            If ListParam.Length > 3 Then
                LoadDatatableWithStringValue(DtInsert, ListParam(3), "¦", "¶")
            End If
            If ListParam.Length > 4 Then
                LoadDatatableWithStringValue(DtDelete, ListParam(4), "¦", "¶")
            End If
        End If
        ' Covers the case where the stored string had no link segment, so the block above was
        ' skipped.
        If DtPolymorphe.Rows.Count = 0 Then
            DtPolymorphe.Rows.Add(DtPolymorphe.NewRow)
        End If
        WashDtUser(DtReadOnly)
        WashDtUser(DtInsert)
        WashDtUser(DtDelete)

        Pg.CurrentDr = DtPolymorphe.Rows(0)
        ' PERE choices come from the XML of the caller's grid P. FILS choices depend on the
        ' POLYMORPHEID currently in Pg.
        LoadlistPg(P.Pol.Xml.DocumentElement, "PERE")
        LoadListPgPolFils()
        RedrawBtn()
        StopEvt = False
    End Sub

    Private Sub Pg_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg.ValueValidate, PgLink.ValueValidate
        SaveDr()
        ' Only Pg holds POLYMORPHEID, so the FILS list is rebuilt only when Pg changes, not
        ' PgLink.
        If P Is Pg Then
            LoadListPgPolFils()
        End If
    End Sub
    Private Sub Pg_DeleteDatarow(P As PolyGrid, dr As DataRow) Handles Pg.DeleteDatarow, PgLink.DeleteDatarow
        SaveDr()
    End Sub
    Private Sub LoadListPgPolFils()
        ' Single quotes in the ID are doubled so it can be embedded in the SQL literal. An empty
        ' result leaves the FILS choices unchanged.
        Dim CurrentXml As String = Pold.GetDataScalar("SELECT XML FROM POLYMORPHE3 WHERE ID = '" & Pg.CurrentDr.Item("POLYMORPHEID").ToString.Replace("'", "''") & "'")
        If CurrentXml <> "" Then

            Dim PolyXmlElement As Xml.XmlElement = GetXmlElementFromString(CurrentXml)
            LoadlistPg(PolyXmlElement, "FILS")
        End If
    End Sub
    Private Sub LoadlistPg(Xml As Xml.XmlElement, Field As String)
        ' Builds a combo list from the query's column names. For example, columns ID and NOM give
        ' "LIST:ID|NOM|", and the trailing bar is trimmed to "LIST:ID|NOM".
        Dim ColList As String = "LIST:"
        Dim Xsql As Xml.XmlElement = Xml.SelectSingleNode("head/sql")
        If Xsql IsNot Nothing Then
            ' The SQL under head/sql is executed, but only its result columns are used, not its
            ' rows.
            Dim Dt As DataTable = Pold.GetDataQuery(XmlUtilities.GetValidXml(Xsql.InnerXml))
            If Dt IsNot Nothing Then
                For Each Col As DataColumn In Dt.Columns
                    ColList &= Col.ColumnName & "|"
                Next
                LoadComboList(PgLink, Field, If(ColList = "", "", ColList.Substring(0, ColList.Length - 1)), True, False, 0, 0, "")
            End If
        End If
    End Sub
    Private Sub SaveDr()
        If StopEvt Then
            Exit Sub
        End If

        ClearDtNonVisible(DtReadOnly)
        ClearDtNonVisible(DtInsert)
        ClearDtNonVisible(DtDelete)

        ' Segment order must match the indexes LoadData reads. The link segment is taken from
        ' PgLink's grid values rather than read straight from DtLink.
        Dim ChaineSave As String = GetStringWithDatatable(DtPolymorphe, "¦", "¶") & "¥" & GetStringPolygridValue(PgLink, "¦", "¶", True)
        ChaineSave &= "¥" & GetStringWithDatatable(DtReadOnly, "¦", "¶")
        ChaineSave &= "¥" & GetStringWithDatatable(DtInsert, "¦", "¶")
        ChaineSave &= "¥" & GetStringWithDatatable(DtDelete, "¦", "¶")

        _Dr("PARAMETERS") = ChaineSave
    End Sub

    Private Sub Btn_ReadOnly_Click(sender As Object, e As EventArgs) Handles Btn_ReadOnly.Click, Btn_Insert.Click, Btn_Delete.Click
        ' One handler serves the three buttons. The late-bound sender.Name chooses the table and
        ' labels, and sender.Text feeds the title.
        Using Menu As New MenuVisibility With {.Text = "Définition de la propriété " + sender.text}
        Dim LaDt As DataTable = Nothing
        With Menu
            Dim Xcols As XElement = Appli.Xelt("xUserList")
            Select Case sender.Name
                Case "Btn_ReadOnly"
                    ' The dialog works on a copy, so cancelling leaves the stored table untouched.
                    ' Only OK swaps the copy in.
                    LaDt = DtReadOnly.Copy
                    .RBNV.Text = "Lecture Seule"
                    .RBV.Text = "Lecture écriture"

                Case "Btn_Insert"
                    LaDt = DtInsert.Copy
                    .RBNV.Text = "Insertion Interdite"
                    .RBV.Text = "Insertion Autorisée"

                Case "Btn_Delete"
                    LaDt = DtDelete.Copy
                    .RBNV.Text = "Suppression Interdite"
                    .RBV.Text = "Suppresion Autorisée"

            End Select
            Menu.LoadData(LaDt, Xcols)
            If Menu.ShowDialog() = DialogResult.OK Then
                Select Case sender.Name
                    Case "Btn_ReadOnly"
                        DtReadOnly = LaDt

                    Case "Btn_Insert"
                        DtInsert = LaDt

                    Case "Btn_Delete"
                        DtDelete = LaDt

                End Select
                ' After OK, button colours are refreshed and the new table is serialized at once.
                RedrawBtn()
                SaveDr()
            End If
        End With
        End Using
    End Sub
    Private Sub RedrawBtn()
        ' A button turns red when its table has at least one row with NON_VISIBLE = 1, and black
        ' otherwise.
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
    End Sub

End Class
