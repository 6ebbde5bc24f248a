' Applies a property value edited in either property grid to the report layout XML behind the
' designer. The handler first calls Prb.PushUndo, then picks the elements to change. For section
' tags such as group, header, detail, footer, params and page sections, that is the one element on
' the grid's current row. Otherwise it is every cell currently selected in Prb. The edited
' column's name decides which attribute, child node or printer setting is written, and a null
' value removes or resets it instead. Page-geometry edits raise a flag so that Prb re-lays out its
' page before the single redraw at the end.
Imports System.Drawing.Printing
Imports System.Xml
Imports Microsoft.Web.WebView2.Core
Imports Sequoia_PX_NET.My.Resources
Imports SQPZFunctions
Imports System.Drawing.Text
Imports System.Web
Imports Microsoft.VisualBasic.Logging
Imports System.Runtime
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Security.Principal
Imports Microsoft.Win32

Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class PolyReportDesign
    Inherits UserControl

    ''' <summary>
    ''' Bound to the ValueValidate event of both Pg and PgPolyreports, so P is whichever grid was
    ''' edited. PushUndo runs before any element is touched, so it is called even when no element
    ''' ends up changing.
    ''' </summary>
    Private Sub Pg_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg.ValueValidate, PgPolyreports.ValueValidate
        Dim Value As Object
        Prb.PushUndo()
        ' Raised only by printer, paper, orientation, page-size, margin and params-rotation edits;
        ' when it is set, AdjustPage runs after the loop.
        Dim RefreshPrb = False
        Dim elts As New List(Of XmlElement)
        ' Section tags store their element on the grid's own current row. Any other tag means
        ' element properties, which are taken from Prb's cell selection. The tag name must match
        ' one of these lowercase strings exactly.
        If New String() {"group", "headers", "header", "details", "detail", "footers", "footer", "params", "pageheader", "pagefooter"}.Contains(P.Tag.name) Then ' cas où on modifie des propriétés du group
            elts.Add(P.CurrentDr("ELT"))
        Else
            ' Each selected cell row carries its XML element in the ELT column. With no cells
            ' selected, elts stays empty: nothing is written, but Prb is still refreshed below.
            For Each item As DataRow In Prb.CurrentSelectedCells() ' cas ou on modifie des propriétés d'éléments
                elts.Add(item("ELT"))
            Next
        End If
        For Each Elt As XmlElement In elts
            Dim col As DataColumn
            ' The column and value come from the grid's current row, not from the element. Every
            ' element in elts therefore receives the same value.
            col = P.CurrentDt.Columns.Item(P.CurrentCell.FieldNameWithoutAccodance)
            Value = P.CurrentDr(col.ColumnName)
            ' DBNull means the user cleared the property, which is handled by the removal branch
            ' below.
            If Not IsDBNull(Value) Then

                ' For a chart, any edit first rebuilds the chart's whole content. Both grids'
                ' tables are serialized with ¦ and ¶ as separators and joined by ¥, and then the
                ' series list is reloaded from the result. The Select Case below still runs for
                ' the chart.
                If Elt.Name = "chart" Then
                    Elt.InnerXml = GetStringWithDatatable(Pg.CurrentDt, "¦", "¶") & "¥" & GetStringWithDatatable(PgPolyreports.CurrentDt, "¦", "¶")
                    LoadListPgPolyreportsSeries()
                End If


                Select Case col.ColumnName
                    Case "SQL"
                        ' Continue For moves on to the next element. A chart never gets an sql
                        ' node written, and LoadList is not called for it.
                        If Elt.Name = "chart" Then Continue For
                        ' Expects the element to have an sql child node; SelectSingleNode returns
                        ' Nothing when there is none.
                        Elt.SelectSingleNode("sql").InnerText = Value
                        LoadList()

                    Case "IMP" ' imprimante
                        ' The printer name comes from the IMP column, and Isnull maps a null to an
                        ' empty string.
                        GetEltProperty(Elt, "printersetting/printername").InnerXml = Isnull(P.CurrentDr("IMP"), "")
                        If IsDBNull(P.CurrentDr("IMP")) Then
                            GetEltProperty(Elt, "printersetting/printerconfig").InnerXml = ""
                        Else
                            ' The stored printer configuration is the string GetStringFromBytes
                            ' builds from the row's PRINTER_SETTINGS bytes.
                            GetEltProperty(Elt, "printersetting/printerconfig").InnerXml = GetStringFromBytes(P.CurrentDr("PRINTER_SETTINGS"))
                        End If
                        ' The row's paper-size data is reloaded for the newly chosen printer, and
                        ' the page is flagged for re-layout.
                        LoadPaperSize(P.CurrentDr)
                        RefreshPrb = True


                    Case "TAILLE_PAPIER"
                        GetEltProperty(Elt, "printersetting/page").SetAttribute("paper-size", Value)
                        ' After the paper-size attribute is written, LoadPaperSizeDim receives
                        ' both the row and the element.
                        LoadPaperSizeDim(P.CurrentDr, Elt)
                        RefreshPrb = True

                    Case "POLICE_DEFAUT" ' POLICE
                        Elt.SetAttribute("defaultfont", Value)

                    Case "VALUE"
                        Elt.InnerText = Value

                    Case "ORIENTATION"
                        ' The old orientation is read before it is overwritten, because the swap
                        ' decision below compares old and new.
                        Dim oldvalue = GetEltProperty(Elt, "printersetting/page").GetAttribute("orientation")
                        GetEltProperty(Elt, "printersetting/page").SetAttribute("orientation", Value)
                        Dim paysage As Boolean = Isnull(P.CurrentDr("ORIENTATION"), "").ToString.ToLower.Contains("paysage")
                        ' Width and height are swapped only on a real switch: from empty or
                        ' portrait to a value containing paysage, or back out of paysage. For
                        ' example, old portrait and new Paysage with width 210 and height 297
                        ' gives width 297 and height 210. An old empty value with a new portrait
                        ' value swaps nothing.
                        If (oldvalue <> P.CurrentDr("ORIENTATION")) AndAlso (((oldvalue = "" Or oldvalue.ToLower = "portrait") And paysage) Or (oldvalue.ToLower.Contains("paysage") And Not paysage)) Then
                            'inverse width et height
                            Dim wi As String = P.CurrentDr("PAGE_LARGEUR")
                            Dim hi As String = P.CurrentDr("PAGE_HAUTEUR")
                            ' The swap is written to the grid row first and then copied to the
                            ' page element, so the grid and the XML stay equal.
                            P.CurrentDr("PAGE_LARGEUR") = hi
                            P.CurrentDr("PAGE_HAUTEUR") = wi
                            GetEltProperty(Elt, "printersetting/page").SetAttribute("width", P.CurrentDr("PAGE_LARGEUR"))
                            GetEltProperty(Elt, "printersetting/page").SetAttribute("height", P.CurrentDr("PAGE_HAUTEUR"))
                        End If
                        RefreshPrb = True

                    Case "ROTATION"
                        ' On params, rotation is a page setting and needs page re-layout. On any
                        ' other element it is the element's own attribute and raises no flag.
                        If Elt.Name = "params" Then
                            GetEltProperty(Elt, "printersetting/page").SetAttribute("rotation", Value)
                            RefreshPrb = True
                        Else
                            Elt.SetAttribute("rotation", Value.ToString)
                        End If

                    Case "PAGE_LARGEUR"
                        GetEltProperty(Elt, "printersetting/page").SetAttribute("width", Value)
                        RefreshPrb = True

                    Case "PAGE_HAUTEUR"
                        GetEltProperty(Elt, "printersetting/page").SetAttribute("height", Value)
                        RefreshPrb = True

                    Case "MARGE_GAUCHE"
                        GetEltProperty(Elt, "printersetting/marge").SetAttribute("left", Value)
                        RefreshPrb = True

                    Case "MARGE_DROITE"
                        GetEltProperty(Elt, "printersetting/marge").SetAttribute("right", Value)
                        RefreshPrb = True

                    Case "MARGE_HAUT"
                        GetEltProperty(Elt, "printersetting/marge").SetAttribute("top", Value)
                        RefreshPrb = True

                    Case "MARGE_BAS"
                        GetEltProperty(Elt, "printersetting/marge").SetAttribute("bottom", Value)
                        RefreshPrb = True

                    Case "ID_SOUS_ETAT" ' SOUS ETAT
                        Elt.SetAttribute("reportname", Value)

                    Case "FILTRE" ' FILTRE
                        Elt.SetAttribute("filter", Value)

                    Case "CHAMP" ' FIELD NAME

                        Elt.SetAttribute("fieldname", Value)
                    Case "MASQUE" ' HIDDEN

                        Elt.SetAttribute("hidden", Value)

                    Case "CONSERVER_UNITE" ' KEEP UNIT TOGETHER

                        ' Flag-like values are lowercased, so a Boolean True is stored as true.
                        ' The same holds for the other ToLower cases below.
                        Elt.SetAttribute("keepunit", Value.ToString.ToLower)

                    Case "REPETER_CHAQUE_PAGE" 'REPEAT ON EACH PAGE 

                        Elt.SetAttribute("repeatoneachpage", Value.ToString.ToLower)

                    Case "DEMARRER_PAGE_IMPAIRE" ' START UNIT ON ODD PAGE

                        Elt.SetAttribute("startoddpage", Value.ToString.ToLower)

                    Case "IMP_BAS_DE_PAGE" ' PRINT AT BOTTOM PAGE 

                        Elt.SetAttribute("printbottompage", Value.ToString.ToLower)

                    Case "REINIT_NUMERO_PAGE" ' RESET PAGE NUMBER UNIT

                        Elt.SetAttribute("reinitpagenumber", Value.ToString.ToLower)

                    Case "SAUT_DE_PAGE" ' PRINT LINEFEED
                        ' Only these three labels map to a linefeed value. Any other value leaves
                        ' the existing linefeed attribute as it was.
                        If Value = "Avant" Then
                            Elt.SetAttribute("linefeed", "before")
                        End If

                        If Value = "Après" Then
                            Elt.SetAttribute("linefeed", "after")
                        End If
                        If Value = "Avant et Après" Then
                            Elt.SetAttribute("linefeed", "beforeafter")
                        End If


                    Case "SUP_SECTION_VIDE"

                        Elt.SetAttribute("deleteemptysection", Value.ToString.ToLower)

                    Case "ARRIERE_PLAN_SECTION_SUIVANTE" ' BACK PLAN IN AFTER SECTION 

                        Elt.SetAttribute("backplaninaftersection", Value.ToString.ToLower)

                    Case "SECTION_SUR_PAGE_COMPLETE"

                        ' The grid value is stored after conversion by GetNumberCompletePage, not
                        ' as shown.
                        Elt.SetAttribute("sectiononcompletepage", GetNumberCompletePage(Value))

                    Case "COULEUR"

                        Elt.SetAttribute("backcolor", Value)

                    Case "COULEUR2"

                        Elt.SetAttribute("backcolor2", Value)

                    Case "COULEUR3"

                        Elt.SetAttribute("backcolor3", Value)

                    Case "TRI"

                        ' Croissant writes an empty sort attribute instead of removing it, and any
                        ' other value writes desc.
                        Elt.SetAttribute("sort", If(Value = "Croissant", "", "desc"))

                    Case "TRI2"

                        Elt.SetAttribute("sort2", Value)

                    Case "HAUTEUR"

                        Elt.SetAttribute("height", Value)

                    Case "MAX_HAUTEUR"

                        Elt.SetAttribute("maxheight", Value)

                    Case "TAILLE_FIXE"

                        Elt.SetAttribute("fixedsize", Value.ToString.ToLower)

                    Case "SUPP_SI_DOUBLE"

                        Elt.SetAttribute("deleteifdouble", Value.ToString.ToLower)

                    Case "COULEUR_POLICE"

                        Elt.SetAttribute("forecolor", Value)

                    Case "GAUCHE"

                        Elt.SetAttribute("left", Value)

                    Case "HAUT"

                        Elt.SetAttribute("top", Value)

                    Case "LARGEUR"

                        Elt.SetAttribute("width", Value)

                    Case "MAX_LARGEUR"

                        Elt.SetAttribute("maxwidth", Value)

                    Case "TABLEAU"

                        Elt.SetAttribute("istable", Value.ToString.ToLower)

                    Case "ALIGNEMENT_HORIZONTAL"

                        ' The displayed value goes through TradProperty before storage. The
                        ' vertical-align case does the same.
                        Elt.SetAttribute("text-align", TradProperty(Value))

                    Case "ALIGNEMENT_VERTICAL"

                        Elt.SetAttribute("vertical-align", TradProperty(Value))

                    Case "BORDURE_STYLE1", "BORDURE_EP1", "BORDURE_COULEUR1", "BORDURE_ARRONDI1"

                        ' Editing any one of a side's four parts rebuilds that side's whole border
                        ' string from the current row through GetBorderProperty. Sides 1 to 4 map
                        ' to left, top, right and bottom.
                        Elt.SetAttribute("border-left", GetBorderProperty(P.CurrentDr, 1))

                    Case "BORDURE_STYLE2", "BORDURE_EP2", "BORDURE_COULEUR2", "BORDURE_ARRONDI2"

                        Elt.SetAttribute("border-top", GetBorderProperty(P.CurrentDr, 2))

                    Case "BORDURE_STYLE3", "BORDURE_EP3", "BORDURE_COULEUR3", "BORDURE_ARRONDI3"

                        Elt.SetAttribute("border-right", GetBorderProperty(P.CurrentDr, 3))

                    Case "BORDURE_STYLE4", "BORDURE_EP4", "BORDURE_COULEUR4", "BORDURE_ARRONDI4"

                        Elt.SetAttribute("border-bottom", GetBorderProperty(P.CurrentDr, 4))

                    Case "PARENT"

                        Elt.SetAttribute("linkparent", Value)

                    Case "ENFANT"

                        Elt.SetAttribute("linkchild", Value)

                    Case "TAILLE_COLONNE"

                        Elt.SetAttribute("columnwidth", Value)

                    Case "PLAN"

                        ' Only an upper clamp is applied: a value of 12 is stored as 9, and 3 is
                        ' stored unchanged.
                        Elt.SetAttribute("plan", If(Value > 9, 9, Value))

                    Case "ZERO_NON_VISIBLE"

                        Elt.SetAttribute("zeronovisible", Value.ToString.ToLower)

                    Case "ZOOM"

                        Elt.SetAttribute("zoom", Value.ToString.ToLower)

                    Case "TAILLE_COLONNES"

                        Elt.SetAttribute("columnswidth", Value.ToString.ToLower)

                    Case "FORME"

                        Elt.SetAttribute("forme", Value.ToString.ToLower)

                    Case "ADAPTATION_IMAGE"

                        Elt.SetAttribute("adaptation_img", Value.ToString.ToLower)


                    Case "POLYGRID_HEADER"

                        Elt.SetAttribute("polygrid_header_hidden", Value.ToString.ToLower)

                    Case "POLYGRID_TOTAL"

                        Elt.SetAttribute("polygrid_total", Value.ToString.ToLower)

                    Case "TOTAL_COLUMNS"

                        Elt.SetAttribute("polygrid_total_columns", Value.ToString.ToLower)

                    Case "LIEN_HYPERTEXTE"

                        ' Unlike the flag-like cases, the hypertext value keeps its case.
                        Elt.SetAttribute("hypertext", Value.ToString)

                    Case "SUPP_SI_ACCOLADES_VIDES"

                        Elt.SetAttribute("emptyaccodances", Value.ToString.ToLower)

                    Case "PADDING"

                        Elt.SetAttribute("padding", Value)
                End Select
            Else ' cas ou on supprime l'attribut

                ' Clearing any property of a chart empties its whole content and reloads the
                ' series list, before the per-column removal runs.
                If Elt.Name = "chart" Then
                    Elt.InnerXml = ""
                    LoadListPgPolyreportsSeries()
                End If


                ' A cleared column with no case here leaves the element unchanged. Examples are
                ' SQL, VALUE, paper size, page dimensions, margins, sub-report, field name,
                ' padding-free sizes and maximum width.
                Select Case col.ColumnName
                    Case "MASQUE" ' HIDDEN
                        Elt.RemoveAttribute("hidden")
                    Case "FILTRE" ' FILTER
                        Elt.RemoveAttribute("filter")
                    Case "CONSERVER_UNITE" ' KEEP UNIT TOGETHER

                        Elt.RemoveAttribute("keepunit")
                    Case "REPETER_CHAQUE_PAGE" 'REPEAT ON EACH PAGE 

                        Elt.RemoveAttribute("repeatoneachpage")
                    Case "DEMARRER_PAGE_IMPAIRE" ' START UNIT ON ODD PAGE

                        Elt.RemoveAttribute("startoddpage")
                    Case "IMP_BAS_DE_PAGE" ' PRINT AT BOTTOM PAGE 

                        Elt.RemoveAttribute("printbottompage")
                    Case "REINIT_NUMERO_PAGE" ' RESET PAGE NUMBER UNIT

                        Elt.RemoveAttribute("reinitpagenumber")
                    Case "SAUT_DE_PAGE" ' PRINT LINEFEED

                        Elt.RemoveAttribute("linefeed")
                    Case "SUP_SECTION_VIDE"

                        Elt.RemoveAttribute("deleteemptysection")

                    Case "ARRIERE_PLAN_SECTION_SUIVANTE" ' BACK PLAN IN AFTER SECTION 

                        Elt.RemoveAttribute("backplaninaftersection")


                    Case "COULEUR"

                        Elt.RemoveAttribute("backcolor")

                    Case "COULEUR2"

                        Elt.RemoveAttribute("backcolor2")

                    Case "COULEUR3"

                        Elt.RemoveAttribute("backcolor3")

                    Case "TRI"

                        Elt.RemoveAttribute("sort")

                    Case "TRI2"

                        Elt.RemoveAttribute("sort2")

                    Case "HAUTEUR"

                        ' Height, left, top and width are reset to fixed defaults instead of
                        ' removed: height 50, left 0, top 0, width 50.
                        Elt.SetAttribute("height", 50)

                    Case "MAX_HAUTEUR"

                        Elt.RemoveAttribute("maxheight")

                    Case "TAILLE_FIXE"

                        Elt.RemoveAttribute("fixedsize")

                    Case "SUPP_SI_DOUBLE"

                        Elt.RemoveAttribute("deleteifdouble")

                    Case "TABLEAU"

                        Elt.RemoveAttribute("istable")

                    Case "COULEUR_POLICE"

                        Elt.RemoveAttribute("forecolor")

                    Case "GAUCHE"

                        Elt.SetAttribute("left", "0")

                    Case "HAUT"

                        Elt.SetAttribute("top", "0")

                    Case "LARGEUR"

                        Elt.SetAttribute("width", "50")

                    Case "MAX_LARGEUR"

                        Elt.RemoveAttribute("maxwidth")

                    Case "ALIGNEMENT_HORIZONTAL"

                        Elt.RemoveAttribute("text-align")

                    Case "ALIGNEMENT_VERTICAL"

                        Elt.RemoveAttribute("vertical-align")

                    Case "BORDURE_STYLE1", "BORDURE_EP1", "BORDURE_COULEUR1", "BORDURE_ARRONDI1"

                        ' A cleared border part still rebuilds the side from the row's remaining
                        ' parts, so the attribute is rewritten rather than removed.
                        Elt.SetAttribute("border-left", GetBorderProperty(P.CurrentDr, 1))

                    Case "BORDURE_STYLE2", "BORDURE_EP2", "BORDURE_COULEUR2", "BORDURE_ARRONDI2"

                        Elt.SetAttribute("border-top", GetBorderProperty(P.CurrentDr, 2))

                    Case "BORDURE_STYLE3", "BORDURE_EP3", "BORDURE_COULEUR3", "BORDURE_ARRONDI3"

                        Elt.SetAttribute("border-right", GetBorderProperty(P.CurrentDr, 3))

                    Case "BORDURE_STYLE4", "BORDURE_EP4", "BORDURE_COULEUR4", "BORDURE_ARRONDI4"

                        Elt.SetAttribute("border-bottom", GetBorderProperty(P.CurrentDr, 4))

                    Case "PARENT"

                        Elt.RemoveAttribute("linkparent")

                    Case "ENFANT"

                        Elt.RemoveAttribute("linkchild")

                    Case "POLICE_DEFAUT"

                        Elt.RemoveAttribute("defaultfont")

                    Case "ORIENTATION"

                        ' Removing the orientation does not swap width and height back; only the
                        ' attribute goes.
                        GetEltProperty(Elt, "printersetting/page").RemoveAttribute("orientation")
                        RefreshPrb = True

                    Case "SECTION_SUR_PAGE_COMPLETE"

                        Elt.RemoveAttribute("sectiononcompletepage")
                    Case "IMP" ' printer
                        ' Both printer nodes are emptied, but LoadPaperSize is not called, unlike
                        ' when a printer is set.
                        GetEltProperty(Elt, "printersetting/printername").InnerXml = ""
                        GetEltProperty(Elt, "printersetting/printerconfig").InnerXml = ""
                        RefreshPrb = True

                    Case "TAILLE_COLONNE"

                        Elt.RemoveAttribute("columnwidth")

                    Case "PLAN"

                        Elt.RemoveAttribute("plan")

                    Case "ZERO_NON_VISIBLE"

                        Elt.RemoveAttribute("zeronovisible")

                    Case "ZOOM"

                        Elt.RemoveAttribute("zoom")

                    Case "TAILLE_COLONNES"

                        Elt.RemoveAttribute("columnswidth")

                    Case "ROTATION"

                        ' The params element clears rotation on its page setting and flags
                        ' re-layout, while other elements drop their own attribute.
                        If Elt.Name = "params" Then
                            GetEltProperty(Elt, "printersetting/page").RemoveAttribute("rotation")
                            RefreshPrb = True
                        Else
                            Elt.RemoveAttribute("rotation")
                        End If

                    Case "FORME"

                        Elt.RemoveAttribute("forme")

                    Case "ADAPTATION_IMAGE"

                        Elt.RemoveAttribute("adaptation_img")


                    Case "POLYGRID_HEADER"

                        Elt.RemoveAttribute("polygrid_header_hidden")

                    Case "POLYGRID_TOTAL"

                        Elt.RemoveAttribute("polygrid_total")

                    Case "TOTAL_COLUMNS"

                        Elt.RemoveAttribute("polygrid_total_columns")

                    Case "LIEN_HYPERTEXTE"

                        Elt.RemoveAttribute("hypertext")

                    Case "SUPP_SI_ACCOLADES_VIDES"

                        Elt.RemoveAttribute("emptyaccodances")

                    Case "PADDING"

                        Elt.RemoveAttribute("padding")
                End Select
            End If
        Next
        ' AdjustPage runs only after page-geometry edits. Refresh runs once after every element
        ' has been processed, whatever changed.
        If RefreshPrb Then Prb.AdjustPage()
        Prb.Refresh()
    End Sub
End Class
