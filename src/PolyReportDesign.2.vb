' Fills the designer's property grids from a selected report XML element and writes nothing back
' to the element. LoadProperty sets the toolbar buttons and font boxes, either from the rich text
' selection or from the element's attributes, then copies attributes into a property DataRow and
' loads Pg with a layout picked by element name. For a chart it also fills the series grid
' PgPolyreports, whose combos come from LoadListPgPolyreportsSeries. LoadPropertyDocument does the
' same for the document element, first adding any missing printer and page child nodes. _StopEvt
' stays true while LoadProperty fills the controls.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml
Imports Microsoft.VisualBasic.ApplicationServices
Imports SQPZFunctions
Imports SQPZFunctions.Constantes
Imports SQPZFunctions.General
Imports SQPZFunctions.GlobalFunctions
Imports SQPZFunctions.GlobalPolymorphe

Partial Public Class PolyReportDesign
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised at the start of LoadProperty and lowered at its end, so it is true only while the
    ''' controls are being filled from an element.
    ''' </summary>
    Private _StopEvt As Boolean

    ''' <summary>
    ''' Shows the properties of one report element: toolbar state first, then a property row, then
    ''' the grid layout for that element kind; any exception in the body is swallowed, so a bad
    ''' element leaves the grids partly loaded.
    ''' </summary>
    Private Sub LoadProperty(ByVal Elt As XmlElement)
        If Elt Is Nothing Then Exit Sub
        ' Collapsing the series panel and locking PgPolyreports is the default; only the chart
        ' branch opens and unlocks them again.
        _StopEvt = True
        SpRight.Panel2Collapsed = True
        PgPolyreports.IsReadOnly = True
        Try
            Dim DtProp As DataTable
            Dim DrProp As DataRow

            ' When the rich text box is shown, the buttons follow the font of the current text
            ' selection; a null SelectionFont (mixed fonts) leaves them as they were.
            If Prb.RTB.Visible Then
                Dim Fntrtb As Drawing.Font = Prb.RTB.SelectionFont
                If Fntrtb IsNot Nothing Then
                    CheckedButton(Btn_Bold, Fntrtb.Bold)
                    CheckedButton(Btn_Italic, Fntrtb.Italic)
                    CheckedButton(Btn_Underline, Fntrtb.Underline)
                    Cb_Font.SelectedItem = Fntrtb.Name
                    Cb_Size.Text = Fntrtb.Size
                End If
                Fntrtb = Nothing
            Else
                ' XmlElement.GetAttribute returns an empty string for a missing attribute, so an
                ' absent style simply shows the button as off.
                CheckedButton(Btn_Bold, Elt.GetAttribute("font-weight").ToString.ToLower = "bold")
                CheckedButton(Btn_Italic, Elt.GetAttribute("font-style").ToString.ToLower = "italic")
                CheckedButton(Btn_Underline, Elt.GetAttribute("text-decoration").ToString.ToLower = "underline")
                ' An element without font-family shows the report's default font family.
                Cb_Font.SelectedItem = If(Elt.GetAttribute("font-family") = "", Prb._Ft.FontFamily.Name, Elt.GetAttribute("font-family"))
                ' Three cases for the size box: no attribute shows the default size; a listed size
                ' is selected; any other value is only typed into the text, e.g. "11" when the
                ' list holds only "10" and "12".
                If Elt.GetAttribute("font-size") = "" Then
                    Cb_Size.Text = Prb._Ft.Size
                ElseIf Cb_Size.Items.Contains(Elt.GetAttribute("font-size")) Then
                    Cb_Size.SelectedItem = Elt.GetAttribute("font-size")
                    Cb_Size.Text = Elt.GetAttribute("font-size")
                Else
                    Cb_Size.Text = Elt.GetAttribute("font-size")
                End If
                CheckedButton(Btn_AlignLeft, Elt.GetAttribute("text-align") = "left")
                CheckedButton(Btn_AlignCenter, Elt.GetAttribute("text-align") = "center")
                CheckedButton(Btn_AlignRight, Elt.GetAttribute("text-align") = "right")
                CheckedButton(Btn_Justify, Elt.GetAttribute("text-align") = "justify")
                CheckedButton(Btn_AlignTop, Elt.GetAttribute("vertical-align") = "top")
                CheckedButton(Btn_AlignMiddle, Elt.GetAttribute("vertical-align") = "middle")
                CheckedButton(Btn_AlignBottom, Elt.GetAttribute("vertical-align") = "bottom")
                CheckedButton(Btn_BackColor, Elt.GetAttribute("backcolor").ToString.ToLower = "true")
                CheckedButton(Btn_ForeColor, Elt.GetAttribute("forecolor").ToString.ToLower = "true")
                ' The format button is on for any non-empty format attribute, whatever its
                ' content.
                CheckedButton(Btn_Format, Elt.GetAttribute("format").ToString.ToLower <> "")
            End If

            ' Reselecting the cell already shown reuses the grid's current row and table instead
            ' of building a new one; with a reused table the non-chart branch below only refreshes
            ' Pg. Both sides of the And are evaluated.
            If Pg.Tag Is Elt And Elt.Name.ToLower = "cell" Then
                DrProp = Pg.CurrentDr
                DtProp = DrProp.Table
            Else
                ' For every other case a fresh single-row property table is built and the new row
                ' is not yet added to it.
                DtProp = PolyReportTableDefinition.GetPolyReportPropertyCell()
                DrProp = DtProp.NewRow()
            End If

            With DrProp
                .Item("ELT") = Elt
                .Item("VALUE") = Elt.InnerText
                .Item("ID_SOUS_ETAT") = GetAttribute(Elt, "reportname", False)
                .Item("FILTRE") = GetAttribute(Elt, "filter", False)
                .Item("MASQUE") = GetAttribute(Elt, "hidden", False)
                .Item("CONSERVER_UNITE") = GetAttribute(Elt, "keepunit", False).ToString.ToLower = "true"
                .Item("COULEUR") = GetAttribute(Elt, "backcolor", False)
                .Item("COULEUR2") = GetAttribute(Elt, "backcolor2", False)
                .Item("COULEUR3") = GetAttribute(Elt, "backcolor3", False)
                .Item("COULEUR_POLICE") = GetAttribute(Elt, "forecolor", False)
                .Item("ALIGNEMENT_HORIZONTAL") = TradProperty(GetAttribute(Elt, "text-align", False))
                .Item("ALIGNEMENT_VERTICAL") = TradProperty(GetAttribute(Elt, "vertical-align", False))
                .Item("GAUCHE") = GetAttribute(Elt, "left", True)
                .Item("HAUT") = GetAttribute(Elt, "top", True)
                .Item("LARGEUR") = GetAttribute(Elt, "width", True)
                .Item("HAUTEUR") = GetAttribute(Elt, "height", True)
                .Item("MAX_LARGEUR") = GetAttribute(Elt, "maxwidth", True)
                .Item("MAX_HAUTEUR") = GetAttribute(Elt, "maxheight", True)
                .Item("TABLEAU") = GetAttribute(Elt, "istable", False).ToString.ToLower = "true"
                .Item("TAILLE_FIXE") = GetAttribute(Elt, "fixedsize", False).ToString.ToLower = "true"
                .Item("SUPP_SI_DOUBLE") = GetAttribute(Elt, "deleteifdouble", False).ToString.ToLower = "true"
                .Item("SUP_SECTION_VIDE") = GetAttribute(Elt, "deleteemptysection", False).ToString.ToLower = "true"
                ' Each border is stored as "style;thickness;colour" with an optional fourth radius
                ' part; e.g. "solid;1;Black;" fills style, thickness and colour and leaves the
                ' radius DBNull. Fewer than three parts leave all four columns unset.
                Dim Prop() As String = GetAttribute(Elt, "border-left", False).Split(";")
                If Prop.Length >= 3 Then
                    .Item("BORDURE_STYLE1") = TradProperty(Prop(0))
                    .Item("BORDURE_EP1") = Prop(1)
                    .Item("BORDURE_COULEUR1") = Prop(2)
                    If Prop.Length = 4 Then .Item("BORDURE_ARRONDI1") = If(Prop(3) <> "", Prop(3), DBNull.Value)
                End If
                Prop = GetAttribute(Elt, "border-top", False).Split(";")
                If Prop.Length >= 3 Then
                    .Item("BORDURE_STYLE2") = TradProperty(Prop(0))
                    .Item("BORDURE_EP2") = Prop(1)
                    .Item("BORDURE_COULEUR2") = Prop(2)
                    If Prop.Length = 4 Then .Item("BORDURE_ARRONDI2") = If(Prop(3) <> "", Prop(3), DBNull.Value)
                End If
                Prop = GetAttribute(Elt, "border-right", False).Split(";")
                If Prop.Length >= 3 Then
                    .Item("BORDURE_STYLE3") = TradProperty(Prop(0))
                    .Item("BORDURE_EP3") = Prop(1)
                    .Item("BORDURE_COULEUR3") = Prop(2)
                    If Prop.Length = 4 Then .Item("BORDURE_ARRONDI3") = If(Prop(3) <> "", Prop(3), DBNull.Value)
                End If
                Prop = GetAttribute(Elt, "border-bottom", False).Split(";")
                If Prop.Length >= 3 Then
                    .Item("BORDURE_STYLE4") = TradProperty(Prop(0))
                    .Item("BORDURE_EP4") = Prop(1)
                    .Item("BORDURE_COULEUR4") = Prop(2)
                    If Prop.Length = 4 Then .Item("BORDURE_ARRONDI4") = If(Prop(3) <> "", Prop(3), DBNull.Value)
                End If

                .Item("PARENT") = GetAttribute(Elt, "linkparent", False)
                .Item("ENFANT") = GetAttribute(Elt, "linkchild", False)
                ' A plan of 0, as read for a missing attribute, is stored as DBNull so the grid
                ' shows it blank.
                .Item("PLAN") = If(GetAttribute(Elt, "plan", True) = 0, DBNull.Value, GetAttribute(Elt, "plan", True))
                .Item("ZERO_NON_VISIBLE") = If(GetAttribute(Elt, "zeronovisible", False) = "true", True, False)
                ' A missing zoom defaults to 1.
                .Item("ZOOM") = If(GetAttribute(Elt, "zoom", False) = "", 1, GetAttribute(Elt, "zoom", False))
                .Item("TAILLE_COLONNES") = GetAttribute(Elt, "columnswidth", False)
                ' The zero test uses the numeric read, but the stored value is the raw attribute
                ' text.
                .Item("ROTATION") = If(GetAttribute(Elt, "rotation", True) = 0, DBNull.Value, GetAttribute(Elt, "rotation", False))
                .Item("FORME") = GetAttribute(Elt, "forme", False)
                .Item("ADAPTATION_IMAGE") = GetAttribute(Elt, "adaptation_img", False)
                .Item("POLYGRID_HEADER") = If(GetAttribute(Elt, "polygrid_header_hidden", False) = "true", True, False)
                .Item("POLYGRID_TOTAL") = If(GetAttribute(Elt, "polygrid_total", False) = "true", True, False)
                .Item("TOTAL_COLUMNS") = GetAttribute(Elt, "polygrid_total_columns", False)
                .Item("LIEN_HYPERTEXTE") = GetAttribute(Elt, "hypertext", False)
                .Item("SUPP_SI_ACCOLADES_VIDES") = If(GetAttribute(Elt, "emptyaccodances", False) = "true", True, False)
                .Item("PADDING") = GetAttribute(Elt, "padding", False)


            End With

            ' Pg receives the report view before either grid is loaded.
            Pg.PRB = Prb

            If Elt.Name = "chart" Then
                Dim DtGraphSeries As DataTable = Appli.TablesDefinition.GetGraphSeries

                ' A chart keeps its settings in its inner text as two parts split on "¥": the
                ' chart properties, then the series. Each part is loaded into its table with "¦"
                ' and "¶" as the separators.
                Dim Dataxml() As String = Elt.InnerXml.ToString.Split("¥")
                If Dataxml.Length >= 2 Then
                    LoadDatatableWithStringValue(DtProp, Dataxml(0), "¦", "¶")
                    LoadDatatableWithStringValue(DtGraphSeries, Dataxml(1), "¦", "¶")
                Else
                    ' A chart with no saved data gets the attribute-filled row and a default
                    ' title.
                    DtProp.Rows.Add(DrProp)
                    DtProp.Rows(0)("TITRE") = "Titre"
                End If
                ' The series grid always gets at least one row so that the ELT assignment below
                ' has a row to write to.
                If DtGraphSeries.Rows.Count = 0 Then DtGraphSeries.Rows.Add(DtGraphSeries.NewRow)
                ' Rows loaded from the saved string carry no element reference, so row 0 of each
                ' table is pointed back at the chart element here.
                DtProp.Rows(0)("ELT") = Elt
                DtGraphSeries.Rows(0)("ELT") = Elt
                Pg.Tag = Elt
                PgPolyreports.Tag = Elt
                ' Both grids are loaded from layout templates held by the application. The series
                ' grid is then opened for adding and deleting rows and for editing, before its
                ' column combos are filled from the chart SQL.
                Pg.LoadData(XElement.Parse(Appli.App.Xelt("xPolyReportGraph").ToString), DtProp, False, False, False)
                PgPolyreports.LoadData(XElement.Parse(Appli.App.Xelt("xGraphSeries").ToString), DtGraphSeries, False, True, True)
                PgPolyreports.NotInsertedRow = False
                PgPolyreports.NotDeletedRow = False
                PgPolyreports.IsReadOnly = False
                LoadListPgPolyreportsSeries()
                SpRight.Panel2Collapsed = False
            Else
                ' Only a new table is empty here; a reused cell table skips the layout reload and
                ' is just repainted.
                If DtProp.Rows.Count = 0 Then
                    DtProp.Rows.Add(DrProp)
                    Dim XEltPrp As String = ""
                    Select Case Elt.Name
                        ' The cell layout gets the report id appended to its caption after a tab.
                        ' An element name not listed leaves XEltPrp empty.
                        Case "cell" : XEltPrp = Appli.App.Xelt("xPolyReportPropCell").ToString.Replace("Propriété de la cellule", "Propriété de la cellule" & vbTab & Prb.Id)
                        Case "rectangle" : XEltPrp = Appli.App.Xelt("xPolyReportPropRectangle").ToString
                        Case "line" : XEltPrp = Appli.App.Xelt("xPolyReportPropLine").ToString
                        Case "subreport" : XEltPrp = Appli.App.Xelt("xPolyReportPropSR").ToString
                        Case "image" : XEltPrp = Appli.App.Xelt("xPolyReportPropImg").ToString
                        Case "polygrid" : XEltPrp = Appli.App.Xelt("xPolyReportPropPolyGrid").ToString
                        Case "drawing" : XEltPrp = Appli.App.Xelt("xPolyReportDrawing").ToString
                    End Select

                    Pg.Tag = Elt
                    Pg.LoadData(XmlUtilities.GetXElementFromString(XEltPrp), DtProp, False, False, False)
                    ' For a subreport, PARENT lists the fields of this report and ENFANT lists the
                    ' columns returned by the subreport's own SQL.
                    If Elt.Name = "subreport" Then
                        LoadComboList(Pg, "PARENT", Prb.GetListOfField(True, True), True, False, 0, 0, "")
                        ' The report name is quoted by doubling single quotes. An empty result
                        ' skips the ENFANT list.
                        Dim qry As String = Pold.GetDataScalar("SELECT XML FROM POLYREPORT WHERE ID = '" & Elt.GetAttribute("reportname").Replace("'", "''") & "'", False, False, 30000)
                        If qry <> "" Then
                            Dim XmlSR As New XmlDocument
                            XmlSR.LoadXml(qry)
                            Dim dtSR As DataTable = Pold.GetDataQuery(XmlSR.SelectSingleNode("polyreport/params/sql").InnerText, "", False, True, False, Nothing, 30000, False, False)
                            If dtSR IsNot Nothing Then
                                qry = "LIST:"
                                For Each Col As DataColumn In dtSR.Columns : qry &= Col.ColumnName & "|" : Next
                                ' The trailing separator is dropped, e.g. columns A and B give
                                ' "LIST:A|B|" then "LIST:A|B".
                                If qry <> "" Then qry = qry.Substring(0, qry.Length - 1)
                                LoadComboList(Pg, "ENFANT", qry, True, False, 0, 0, "")

                            End If
                        End If
                    End If
                Else
                    Pg.Refresh()
                End If

            End If
        Catch
        End Try
        ' Reached even after an error, because the empty Catch lets execution continue here.
        _StopEvt = False
    End Sub

    ''' <summary>
    ''' Fills the COLONNE and VALEUR combos of the series grid. It reads the SQL in row 0 of Pg's
    ''' current table, so Pg must already hold the chart properties.
    ''' </summary>
    Private Sub LoadListPgPolyreportsSeries()
        Dim List As String = "LIST:"
        ' With chart SQL, the choices are the column names of that query's result. Without SQL,
        ' they are the report's own field list.
        If Isnull(Pg.CurrentDt.Rows(0).Item("SQL"), "") <> "" Then
            Dim Dt As DataTable = Pold.GetDataQuery(Pg.CurrentDt.Rows(0).Item("SQL"), "", False, True, False, Nothing, 30000, False, False)
            If Dt IsNot Nothing Then
                For Each Col As DataColumn In Dt.Columns : List &= Col.ColumnName & ";" : Next
            End If
        Else
            List = Prb.GetListOfField(True, True)
        End If

        ' Nothing is loaded when the query returned no table or no columns, so the combos keep
        ' their previous lists.
        If List <> "LIST:" Then
            ' A trailing ";" is dropped, which removes the one added in the query
            ' branch. For example, "LIST:A;B;" becomes "LIST:A;B".
            LoadComboList(PgPolyreports, "COLONNE", List.TrimEnd(";"c), True, False, 0, 0, "")
            LoadComboList(PgPolyreports, "VALEUR", List.TrimEnd(";"c), True, False, 0, 0, "")
        End If


    End Sub

    ''' <summary>
    ''' A gray background marks a toolbar button as on and white marks it as off.
    ''' </summary>
    Private Sub CheckedButton(ByVal Btn As Button, ByVal Checked As Boolean)
        If Checked Then
            Btn.BackColor = Color.Gray
        Else
            Btn.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Shows the document-level properties (SQL, default font, printer, page and margins) of the
    ''' report root element in Pg. It does nothing unless the report view exists and its Create flag
    ''' is set.
    ''' </summary>
    Private Sub LoadPropertyDocument(ByVal Elt As XmlElement)

        If Elt Is Nothing OrElse Prb Is Nothing OrElse Not Prb.Create Then Exit Sub

        Dim DtProp As DataTable = PolyReportTableDefinition.GetPolyReportPropertyDoc()
        Dim DrProp As DataRow = DtProp.NewRow

        With DrProp
            .Item("ELT") = Elt
            ' The element must have a sql child; unlike the printer nodes, none is added when it
            ' is missing.
            .Item("SQL") = Elt.SelectSingleNode("sql").InnerText
            .Item("ZERO_NON_VISIBLE") = If(GetAttribute(Elt, "zeronovisible", False) = "true", True, False)
            ' Missing children are appended through InnerXml. This changes the element itself, so
            ' the later SelectSingleNode calls always find a node.
            If Elt.SelectSingleNode("printersetting") Is Nothing Then Elt.InnerXml &= "<printersetting/>"
            If Elt.SelectSingleNode("defaultfont") Is Nothing Then Elt.InnerXml &= "<defaultfont/>"
            .Item("POLICE_DEFAUT") = GetAttribute(Elt, "defaultfont", False)
            ' From here Elt is the printersetting node, which is why Pg.Tag later uses its parent.
            Elt = Elt.SelectSingleNode("printersetting")

            If Elt.SelectSingleNode("printername") Is Nothing Then Elt.InnerXml &= "<printername/>"
            If Elt.SelectSingleNode("printerconfig") Is Nothing Then Elt.InnerXml &= "<printerconfig/>"
            If Elt.SelectSingleNode("page") Is Nothing Then Elt.InnerXml &= "<page/>"
            If Elt.SelectSingleNode("marge") Is Nothing Then Elt.InnerXml &= "<marge/>"
            ' Printer name and settings are optional. A failure, such as a bad hex string, leaves
            ' those columns as they stood and does not stop loading the page data.
            Try
                .Item("IMP") = Elt.SelectSingleNode("printername").InnerXml
                .Item("PRINTER_SETTINGS") = GetBytesFromHexString(Elt.SelectSingleNode("printerconfig").InnerXml)
            Catch ex As Exception
            End Try

            .Item("TAILLE_PAPIER") = GetAttribute(Elt.SelectSingleNode("page"), "paper-size", False)
            .Item("ORIENTATION") = GetAttribute(Elt.SelectSingleNode("page"), "orientation", False)
            .Item("ROTATION") = GetAttribute(Elt.SelectSingleNode("page"), "rotation", True)
            ' Fixed page and margin values are set first so that any read that throws in the next
            ' block leaves the remaining ones at these defaults.
            .Item("PAGE_LARGEUR") = 210
            .Item("PAGE_HAUTEUR") = 297
            .Item("MARGE_GAUCHE") = 5
            .Item("MARGE_DROITE") = 5
            .Item("MARGE_HAUT") = 5
            .Item("MARGE_BAS") = 5
            Try
                .Item("PAGE_LARGEUR") = GetAttribute(Elt.SelectSingleNode("page"), "width", True)
                .Item("PAGE_HAUTEUR") = GetAttribute(Elt.SelectSingleNode("page"), "height", True)
                .Item("MARGE_GAUCHE") = GetAttribute(Elt.SelectSingleNode("marge"), "left", True)
                .Item("MARGE_DROITE") = GetAttribute(Elt.SelectSingleNode("marge"), "right", True)
                .Item("MARGE_HAUT") = GetAttribute(Elt.SelectSingleNode("marge"), "top", True)
                .Item("MARGE_BAS") = GetAttribute(Elt.SelectSingleNode("marge"), "bottom", True)
            Catch ex As Exception
            End Try
        End With
        ' The row is added only after all columns are filled, then the document layout, with the
        ' report id appended to its caption, is loaded.
        DtProp.Rows.Add(DrProp)

        Pg.LoadData(XmlUtilities.GetXElementFromString(Appli.App.Xelt("xPolyReportPropDoc").ToString.Replace("Propriété du document", "Propriété du document" & vbTab & Prb.Id)), DtProp, False, False, False)
        LoadPaperSize(DrProp)
        ' The tag points back at the document element, the parent of printersetting, not at the
        ' printer node.
        Pg.Tag = Elt.ParentNode
        LoadList()

    End Sub

End Class
