' Loads the current user's colour and font settings into module-level values, and fills a PolyGrid
' from an SQL query, an inline "LIST:" string or a DataTable. The string overload of LoadData
' turns its source into a DataTable and passes it to the DataTable overload. That overload binds
' the data, detects group columns through LoadGroups, and builds or imports the XML column
' description. It then prepares painting, restores the selection, restarts the flashing timer and
' recomputes totals. Column names starting with "__" mark system columns that get no generated
' column unless they start with "__imagefromfile__", and GetCountVisibleColumn counts by the same
' rule. LoadComboList writes a list description into a column's XML, and GetWidthCell turns a
' column's width attribute, configuration and zoom into pixels.
Imports System.Xml
Imports SQPZFunctions.General
Imports SQPZFunctions.Appli

Partial Public Module GlobalPolymorphe

#Region "Chargement des données"
    ''' <summary>
    ''' Each module colour is overwritten only when the result has a column of that name, so a
    ''' partial SYS_COULEUR row leaves the other settings as they were. If the query returns
    ''' Nothing, BuildSysColor runs and the query is retried; Cpt limits this to one retry, after
    ''' which the sub exits without changing any colour.
    ''' </summary>
    Public Sub LoadColor()

        Dim N0 As Datatable
        Dim Cpt As Short = 0

LoadColor_Next:

        ' UTILISATEUR is compared with the SQL USER value, so each database login reads its own
        ' row.
        n0 = Pold.GetDataQuery("SELECT * FROM SYS_COULEUR WHERE UTILISATEUR = USER", "", False, False, True, Nothing, 30000, False, False)

        If n0 Is Nothing Then
            BuildSysColor()

            If Cpt = 0 Then
                Cpt += 1
                GoTo LoadColor_Next
            End If

            Exit Sub
        End If

        ' Only the first row is read; the table is expected to hold at least one row for the user.
        With n0.Rows(0)

            If .Table.Columns.Contains("DefaultUnderlineColor") Then DefaultUnderlineColor = GetColor(.Item("DefaultUnderlineColor"), DefaultUnderlineColor)
            If .Table.Columns.Contains("BackColorComboPolyList") Then BackColorComboPolyList = GetColor(.Item("BackColorComboPolyList"), BackColorComboPolyList)
            If .Table.Columns.Contains("DefaultBackColorAction") Then DefaultBackColorAction = GetColor(.Item("DefaultBackColorAction"), DefaultBackColorAction)
            If .Table.Columns.Contains("DefaultForeColorAction") Then DefaultForeColorAction = GetColor(.Item("DefaultForeColorAction"), DefaultForeColorAction)

            If .Table.Columns.Contains("DefaultFontColorTitleColumn") Then DefaultFontColorTitleColumn = GetColor(.Item("DefaultFontColorTitleColumn"), DefaultFontColorTitleColumn)
            If .Table.Columns.Contains("DefaultBackColorTitleColumn") Then DefaultBackColorTitleColumn = GetColor(.Item("DefaultBackColorTitleColumn"), DefaultBackColorTitleColumn)

            If .Table.Columns.Contains("DefaultBackColorFixedCell") Then DefaultBackColorFixedCell = GetColor(.Item("DefaultBackColorFixedCell"), DefaultBackColorFixedCell)
            If .Table.Columns.Contains("DefaultBackColorFilterBar") Then DefaultBackColorFilterBar = GetColor(.Item("DefaultBackColorFilterBar"), DefaultBackColorFilterBar)

            If .Table.Columns.Contains("HeaderColor1") Then HeaderColor1 = GetColor(.Item("HeaderColor1"), HeaderColor1)
            If .Table.Columns.Contains("HeaderColor2") Then HeaderColor2 = GetColor(.Item("HeaderColor2"), HeaderColor2)
            If .Table.Columns.Contains("HeaderSelector")  Then HeaderSelector = GetColor(.Item("HeaderSelector"), HeaderSelector)


            If .Table.Columns.Contains("CellDefaultBackColor") Then CellDefaultBackColor = GetColor(.Item("CellDefaultBackColor"), CellDefaultBackColor)
            If .Table.Columns.Contains("CellReadOnlyBackColor") Then CellReadOnlyBackColor = GetColor(.Item("CellReadOnlyBackColor"), CellReadOnlyBackColor)
            If .Table.Columns.Contains("CellSelectedBackColor") Then CellSelectedBackColor = GetColor(.Item("CellSelectedBackColor"), CellSelectedBackColor)
            If .Table.Columns.Contains("CellSelectedHeaderBackColor") Then CellSelectedHeaderBackColor = GetColor(.Item("CellSelectedHeaderBackColor"), CellSelectedHeaderBackColor)

            If .Table.Columns.Contains("DefaultColorArboView") Then DefaultColorArboView = GetColor(.Item("DefaultColorArboView"), DefaultColorArboView)
            If .Table.Columns.Contains("DefaultColorArboViewExpand") Then DefaultColorArboViewExpand = GetColor(.Item("DefaultColorArboViewExpand"), DefaultColorArboViewExpand)

            If .Table.Columns.Contains("TpDefaultBackColor") Then TpDefaultBackColor = GetColor(.Item("TpDefaultBackColor"), TpDefaultBackColor)

            If .Table.Columns.Contains("DefaultBackColorPolymorpheTitle") Then DefaultBackColorPolymorpheTitle = GetColor(.Item("DefaultBackColorPolymorpheTitle"), DefaultBackColorPolymorpheTitle)
            If .Table.Columns.Contains("DefaultForeColorPolymorpheTitle") Then DefaultForeColorPolymorpheTitle = GetColor(.Item("DefaultForeColorPolymorpheTitle"), DefaultForeColorPolymorpheTitle)
            ' From here on GetColor receives a fixed colour as its second argument instead of the
            ' variable's current value.
            If .Table.Columns.Contains("DefaultBackColorMenu") Then DefaultBackColorMenu = GetColor(.Item("DefaultBackColorMenu"), Color.FromKnownColor(KnownColor.WindowFrame))
            If .Table.Columns.Contains("DefaultBackColorPolymoprhe") Then DefaultBackColorPolymorphe = GetColor(.Item("DefaultBackColorPolymoprhe"), Color.White)

            If .Table.Columns.Contains("DefaultBorderLineColorTitle") Then DefaultBorderLineColorTitle = GetColor(.Item("DefaultBorderLineColorTitle"), Color.White)
            If .Table.Columns.Contains("DefaultBorderLineColorCell") Then DefaultBorderLineColorCell = GetColor(.Item("DefaultBorderLineColorCell"), Color.DarkGray)

            If .Table.Columns.Contains("DefaultBackColorTab") Then DefaultBackColorTab = GetColor(.Item("DefaultBackColorTab"), Color.SteelBlue)
            If .Table.Columns.Contains("DefaultForeColorTab") Then DefaultForeColorTab = GetColor(.Item("DefaultForeColorTab"), Color.White)
            If .Table.Columns.Contains("DefaultBackColorHoverTab") Then DefaultBackColorTabHover = GetColor(.Item("DefaultBackColorHoverTab"), Color.LightBlue)
            If .Table.Columns.Contains("DefaultBackColorTabBC") Then DefaultBackColorTabBC = GetColor(.Item("DefaultBackColorTabBC"), SystemColors.WindowFrame)

            If .Table.Columns.Contains("DefaultBackColorPlanning") Then DefaultBackColorPlanning = GetColor(.Item("DefaultBackColorPlanning"), Color.White)
            If .Table.Columns.Contains("DefaultBackColorNWPlanning") Then DefaultBackColorNWPlanning = GetColor(.Item("DefaultBackColorNWPlanning"), Color.LightGray)
            If .Table.Columns.Contains("DefaultLineColorPlanning") Then DefaultLineColorPlanning = GetColor(.Item("DefaultLineColorPlanning"), Color.Black)
            If .Table.Columns.Contains("DefaultLinkColorPlanning") Then DefaultLinkColorPlanning = GetColor(.Item("DefaultLinkColorPlanning"), Color.DodgerBlue)
            If .Table.Columns.Contains("DefaultBackColorRessourcePlanning") Then DefaultBackColorRessourcePlanning = GetColor(.Item("DefaultBackColorRessourcePlanning"), Color.Beige)
            If .Table.Columns.Contains("DefaultBackColorTimeLinePlanning") Then DefaultBackColorTimeLinePlanning = GetColor(.Item("DefaultBackColorTimeLinePlanning"), Color.Beige)

            ' A null or empty cell, which Isnull turns into "", gives the built-in Arial font. Any
            ' other value is parsed by GetFontFromString.
            If .Table.Columns.Contains("DefaultFontTitlePlanning") Then DefaultFontTitlePlanning = If(Isnull(.Item("DefaultFontTitlePlanning"), "") = "", New Font("Arial", 10, FontStyle.Bold), GetFontFromString(.Item("DefaultFontTitlePlanning")))
            If .Table.Columns.Contains("DefaultFontCommentPlanning") Then DefaultFontCommentPlanning = If(Isnull(.Item("DefaultFontCommentPlanning"), "") = "", New Font("Arial", 8), GetFontFromString(.Item("DefaultFontCommentPlanning")))
            If .Table.Columns.Contains("DefaultBackColorSurchargePlanning") Then DefaultBackColorSurchargePlanning = GetColor(.Item("DefaultBackColorSurchargePlanning"), Color.Red)

        End With

    End Sub


    ''' <summary>
    ''' Both selection lists are cleared even when SQLString is empty, and in that case the grid's
    ''' data is left as it is. A non-empty string is stored in P.SQLString, and the sort and filter
    ''' are reset before the new data arrives.
    ''' </summary>
    Public Sub LoadData(ByVal P As PolyGrid, ByVal Elt As XmlElement, ByVal SQLString As String, ByVal ViewFilter As Boolean, ByVal ViewColumnHeader As Boolean, ByVal ViewRowHeader As Boolean, Optional ByVal NumberFreezeColumn As Short = 0)
' Chargement d'un polygrid

        WashDrUnder(P)

        P.BoxSelectedDatarow.Clear()

        If SQLString <> "" Then

            P.SQLString = SQLString

            P.Bs.Sort = ""
            P.Bs.Filter = ""

            P.IsGrid = True

            ' The prefix test ignores case. For example, "list:A;B|C" becomes "A|B|C" after the
            ' replace and cut, giving the rows A, B and C in a single column named Value. The
            ' replace runs before Substring(5) and the prefix holds no ";", so the cut still
            ' removes exactly five characters.
            If SQLString.ToUpper.StartsWith("LIST:") Then

                SQLString = SQLString.Replace(";", "|").Substring(5)
                P.CurrentDt = New DataTable
                P.CurrentDt.Columns.Add("Value")

                For Each Str As String In SQLString.Split("|")
                    P.CurrentDt.Rows.Add(Str)
                Next

                ' NumberFreezeColumn is not passed on here, so list data never gets frozen
                ' columns.
                LoadData(P, Elt, P.CurrentDt, ViewFilter, ViewColumnHeader, ViewRowHeader)

                Exit Sub
            End If

            ' When Pold is Nothing, nothing is loaded. When P.Pol is set, its TableMain goes to
            ' the query as the second argument.
            If Pold IsNot Nothing Then
                LoadData(P, Elt, Pold.GetDataQuery(SQLString, If(P.Pol IsNot Nothing, P.Pol.TableMain, ""), True, False, False, Nothing, 30000, False, False), ViewFilter, ViewColumnHeader, ViewRowHeader, NumberFreezeColumn)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The current filter and any open Txt editor are cleared before the null check. A Nothing
    ''' table therefore still resets them while keeping the previous CurrentDt.
    ''' </summary>
    Public Sub LoadData(ByVal P As PolyGrid, ByVal Elt As XmlElement, ByVal Dt As DataTable, ByVal ViewFilter As Boolean, ByVal ViewColumnHeader As Boolean, ByVal ViewRowHeader As Boolean, Optional ByVal NumberFreezeColumn As Short = 0)
' Chargement d'un polygrid

        P.CurrentFilter.Clear()
        P.Bs.Filter = ""

        If P.Txt IsNot Nothing Then
            DestroyTxt(P)
        End If

        If Dt Is Nothing Then Exit Sub

        P.CurrentDt = Dt

        ' A hidden decimal row-height column is added once, and only to tables that have columns.
        ' Its "__" prefix keeps it out of the generated columns and out of GetCountVisibleColumn.
        If Not P.CurrentDt.Columns.Contains("__system__rowheight") And P.CurrentDt.Columns.Count > 0 Then
            P.CurrentDt.Columns.Add("__system__rowheight", GetType(Decimal))
        End If

        ' This must follow the assignment of CurrentDt, because LoadGroups reads that table and
        ' may add its helper columns to it.
        LoadGroups(P)

        If Elt Is Nothing Then
            P.IsGrid = True
        Else
            ' An element named "polyrows" puts the control in non-grid mode. The filter and header
            ' flags below apply only in grid mode.
            P.IsGrid = Elt.Name <> "polyrows"
        End If

        If P.IsGrid Then
            P.ViewFilter = ViewFilter
            P.ViewColumnHeader = ViewColumnHeader
            P.ViewRowHeader = ViewRowHeader
        End If

        ' If the binding throws, the assignment is tried once more. A second exception propagates
        ' to the caller.
        Try
            P.Bs.DataSource = P.CurrentDt
        Catch ex As Exception
            P.Bs.DataSource = P.CurrentDt
        End Try


        Dim Elt_Polygrid As XmlElement
        Dim Elt_Columns As XmlElement
        Dim Element As XmlElement
        Dim NumberDataColumn As Short

        Dim Doc As New XmlDocument

        ' Without a description, one is generated with the structure polygrid/columns/column,
        ' giving one column per visible field bound as "{name}" and vertically centred.
        If Elt Is Nothing Then

            P.Xml = Doc.AppendChild(Doc.CreateElement("polygrid"))
            Elt_Columns = P.Xml.AppendChild(Doc.CreateElement("columns"))

            ' NumberDataColumn is the divisor for equal-share widths. It falls back to the total
            ' column count and then to 1, so it is never zero; with P.Width 600 and 3 visible
            ' columns, each column gets 200.
            NumberDataColumn = GetCountVisibleColumn(P.CurrentDt)
            If NumberDataColumn = 0 Then NumberDataColumn = P.CurrentDt.Columns.Count

            If NumberDataColumn = 0 Then NumberDataColumn = 1

            For Each Col As DataColumn In P.CurrentDt.Columns

                'si c'est un __group__devlop ou __group__decal ne pas créer de colonne
                If Col.ColumnName.StartsWith("__") And Not Col.ColumnName.ToLower.StartsWith("__imagefromfile__") Then Continue For

                Element = Elt_Columns.AppendChild(Doc.CreateElement("column"))
                Element.SetAttribute("field", "{" & Col.ColumnName & "}")
                Element.SetAttribute("vertical-align", "middle")

                ' The first NumberFreezeColumn generated columns are frozen. For example, 2
                ' freezes the first two visible columns, because skipped system columns do not use
                ' up the count.
                If NumberFreezeColumn > 0 Then
                    Element.SetAttribute("freeze", "true")
                    NumberFreezeColumn -= 1
                End If

                Try
                    ' A width is measured only when no width is configured for this grid and field
                    ' (the config default of -1 comes back), P.Id is set and there is more than
                    ' one column. The measured width is capped at 350. Otherwise AutoColumnsWidth
                    ' is indexed by the column's position in the full table, system columns
                    ' included, and any failure falls back to an equal share.
                    If App.GetConfigElement("polymorphe/" & P.Id & "/columnwidth/" & Col.ColumnName, -1) = -1 And P.Id IsNot Nothing And NumberDataColumn > 1 Then
                        Dim ColumnWidth As Integer = GetColumnWidth(P, New PolyCellStructure(P, Element, 0, 0, 0), True)
                        If ColumnWidth > 350 Then ColumnWidth = 350
                        Element.SetAttribute("width", ColumnWidth)
                    Else
                        If P.AutoColumnsWidth IsNot Nothing Then
                            Try
                                Element.SetAttribute("width", P.AutoColumnsWidth(P.CurrentDt.Columns.IndexOf(Col)))
                            Catch ex As Exception
                                Element.SetAttribute("width", P.Width / NumberDataColumn)
                            End Try
                        Else
                            Element.SetAttribute("width", P.Width / NumberDataColumn)
                        End If

                    End If

                Catch ex As Exception
                    ' Any exception while choosing a width, including one from the configuration
                    ' lookup, gives the equal share.
                    Element.SetAttribute("width", P.Width / NumberDataColumn)
                End Try

            Next

        Else
            ' The caller's element is deep-imported into a new document, so later edits to P.Xml
            ' do not change the caller's XML.
            P.Xml = Doc.ImportNode(Elt, True)
        End If

        ' These steps prepare the tree view, scroll bar and painting for the new data before any
        ' cell is selected. CurrentDr is cleared so that no row from the old table stays current.
        ArboViewPrepare(P)

        AdjustVerticalScrollBar(P)
        PolyGridInitPaint(P)
        P.CurrentDr = Nothing

        ' The selection is moved to the same row and column in the new data. If that fails, for
        ' example because the table now has fewer rows, the first cell is selected.
        If P.CurrentCell IsNot Nothing Then
            Try
                P.CurrentCell = GetCellByRowColum(P, P.CurrentCell.Row, P.CurrentCell.Column)
            Catch ex As Exception
                P.SelectFirstCell()
            End Try

        Else
            P.SelectFirstCell()
        End If

        StartFlashing(P)
        CalculatePolygridTotal(P)
        ' A failure while repainting is ignored, so the load still counts as finished.
        Try
            P.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any previous timer is stopped and disposed first. A new 500 ms timer is created only if some
    ''' column name starts with "__flashing__" in any case, and only one timer is made however many
    ''' such columns exist.
    ''' </summary>
    Public Sub StartFlashing(ByVal P As PolyGrid)

        If P.Flashing IsNot Nothing Then
            P.Flashing.Stop()
            P.Flashing.Dispose()
            P.Flashing = Nothing
        End If

        If P.CurrentDt Is Nothing Then Exit Sub

        For Each Col As DataColumn In P.CurrentDt.Columns
            If Not Col.ColumnName.ToLower.StartsWith("__flashing__") Then Continue For
            P.Flashing = New Timer With {.Interval = 500}
            P.Flashing.Start()
            Exit For
        Next


    End Sub

    ''' <summary>
    ''' A column is counted when its name does not start with "__", or when it starts with
    ''' "__imagefromfile__" in any case. This matches the rule LoadData uses to generate columns, so
    ''' the width divisor equals the number of generated columns.
    ''' </summary>
    Public Function GetCountVisibleColumn(ByVal Dt As DataTable) As Short

        Dim Cpt As Short = 0

        For Each Col As DataColumn In Dt.Columns
            If Col.ColumnName.StartsWith("__") And Not Col.ColumnName.ToLower.StartsWith("__imagefromfile__") Then Continue For
            Cpt += 1
        Next

        Return Cpt

    End Function

    ''' <summary>
    ''' Groups is rebuilt from scratch and stays Nothing when no group column is found. Each
    ''' "__GROUP__X" column, except __GROUP__ALL, names a grouping field, taken in column order. For
    ''' example, "__group__Client" gives "CLIENT", which is kept only if a column of that name
    ''' exists in the table.
    ''' </summary>
    Public Sub LoadGroups(ByVal P As PolyGrid)

        P.Groups = Nothing

        Dim Str As String

        If P.CurrentDt IsNot Nothing Then
            For Each Col As DataColumn In P.CurrentDt.Columns
                If Col.ColumnName.ToUpper.StartsWith("__GROUP__") And Col.ColumnName.ToUpper <> "__GROUP__ALL" Then
                    Str = Col.ColumnName.ToUpper.Substring(9)
                    If P.CurrentDt.Columns.Contains(Str) Then
                        If P.Groups Is Nothing Then P.Groups = New List(Of String)
                        P.Groups.Add(Str)
                    End If
                End If
            Next
        End If

        If P.Groups IsNot Nothing And P.CurrentDt IsNot Nothing Then
            ' Both helper columns are added together the first time, and the DECAL column alone is
            ' checked to avoid adding them twice. Their "__" prefix keeps them out of the
            ' generated columns.
            If Not P.CurrentDt.Columns.Contains("____GROUP__DECAL") Then
                P.CurrentDt.Columns.Add("____GROUP__DECAL")
                P.CurrentDt.Columns.Add("____GROUP__DEVELOP", GetType(Boolean))
            End If
        End If

    End Sub


    ''' <summary>
    ''' With no data yet, a one-row table with a single VALUE column is created and bound so the
    ''' grid has a cell to hold the list. The list settings are then written into the XML of the
    ''' chosen column.
    ''' </summary>
    Public Sub LoadComboList(ByVal P As PolyGrid, ByVal FieldNameWithoutAccodance As String, ByVal SQL As String, Optional ByVal ListOnly As Boolean = False, Optional ByVal MultiSelect As Boolean = False, Optional ByVal Width As Integer = 0, Optional ByVal Height As Integer = 0, Optional ByVal SearchFields As String = "")
' Permet de charger une polyliste dans un polygrid

        Dim Elt As XmlElement = Nothing

        If P.CurrentDt Is Nothing Then
            P.CurrentDt = New DataTable
            P.CurrentDt.Columns.Add("VALUE")
            P.CurrentCell = New PolyCell(P, 0, 0, P.CurrentDr, 0, PolyWidth(P), 0, P.Height)
            P.CurrentDr = P.CurrentDt.NewRow
            P.CurrentDt.Rows.Add(P.CurrentDr)
            PolyGridInitPaint(P)
            P.Bs.DataSource = P.CurrentDt
        End If

        ' The column is found by FieldNameWithoutAccodance, and the first match is used. An empty
        ' name takes the first child of the first child of the root, the first column in a
        ' polygrid/columns/column layout. If no column matches, Elt stays Nothing and nothing is
        ' changed.
        If FieldNameWithoutAccodance <> "" Then

            For Each Pc In P.Columns
                If Pc.FieldNameWithoutAccodance = FieldNameWithoutAccodance Then
                    Elt = Pc.Xml
                    Exit For
                End If
            Next

        Else
            Elt = P.Xml.ChildNodes.Item(0).ChildNodes.Item(0)
        End If

        If Elt IsNot Nothing Then

            ' The column's first child element is reused as the list element whatever its name; a
            ' new "list" child is appended only when the column has no children.
            If Elt.ChildNodes.Count > 0 Then
                Elt = Elt.ChildNodes.Item(0)
            Else
                Elt = Elt.AppendChild(P.Xml.OwnerDocument.CreateElement("list"))
            End If

            ' Earlier values of these attributes are replaced. autosearch is always "True", and
            ' the booleans are written as "True" or "False".
            Elt.SetAttribute("sql", SQL)

            Elt.SetAttribute("autosearch", "True")
            Elt.SetAttribute("listonly", ListOnly.ToString)
            Elt.SetAttribute("multiple", MultiSelect.ToString)
            Elt.SetAttribute("width", Width.ToString)
            Elt.SetAttribute("height", Height.ToString)
            Elt.SetAttribute("searchfields", SearchFields)
            P.Refresh()

            ' The entry keyed "{field}" is removed from Pcbs, using the same braced form as the
            ' column field attributes. An empty field name is mapped to VALUE, the column created
            ' above for an empty grid.
            If P.Pcbs IsNot Nothing Then

                If FieldNameWithoutAccodance = "" Then
                    FieldNameWithoutAccodance = "VALUE"
                End If

                If P.Pcbs.Contains("{" & FieldNameWithoutAccodance & "}") Then
                    P.Pcbs.Remove("{" & FieldNameWithoutAccodance & "}")
                End If

            End If

        End If

    End Sub
#End Region

#Region "Tools"


    Public Function GetWidthCell(ByVal P As PolyGrid, ByVal N As XmlElement, ByVal Pc As PolyCellStructure) As Integer
        '''<summary>Retourne dans l'élément XML de description du polygrid la largeur de la PolyCellStructure de la colonne courante</summary>
        ''' <returns>
        ''' * Si le polygrid est un grid et que la colonne n'a pas de largeur dans la description XML alors on retourne la largeur par défaut de la colonne qui est paramétrable dans l'interface d'administration des données
        ''' * Si le polygrid est un grid et que la colonne a un attribut width="*", on retourne sa largeur calculée
        ''' * Sinon on retourne sa largeur par défaut si elle est définie dans l'élément xml de la PolyCellStructure de la colonne sur l'attribut width
        ''' </returns>
        Dim Ret As Integer
        Dim Str As String = N.GetAttribute("width")

        ' Zoom applies only in grid mode; in non-grid mode it is 1.
        Dim Zoom As Single = If(P.IsGrid, P.Zoom, 1)
        Dim width As Integer = PolyWidth(P)

        If Str <> "" Then

            If Str = "*" Then
                ' "*" gives the full usable width, which is PolyWidth times zoom.
                Ret = width * Zoom

            ElseIf Str.ToLower = "f" Then
                ' "f" or "F" reads a fixed width for this grid from configuration, with 20% of the
                ' width as the default. A width of 500 gives 100 when nothing is configured.
                Ret = App.GetConfigElement("polymorphe/fixed/" & P.Id, width * 0.2) * Zoom

            ElseIf Str.Contains("%") Then
                Str = Str.Replace("%", "").ToString.Trim
                If Not IsNumeric(Str) Then GoTo NoWidth
                ' For example, "25%" with a width of 800 and zoom 1.5 gives Floor(800 × 25 / 100 ×
                ' 1.5) = 300. A non-numeric percentage falls through to NoWidth.
                Ret = Math.Floor(width * CSng(Str.Trim) / 100 * Zoom)
            Else

                If Not IsNumeric(Str) Then GoTo NoWidth
                ' In a grid with an Id, a width configured for this field overrides the attribute,
                ' and the attribute is used only as the default.
                If P.IsGrid Then
                    If P.Id = "" Then
                        Ret = CInt(Str) * Zoom
                    Else
                        Ret = App.GetConfigElement("polymorphe/" & P.Id & "/columnwidth/" & Pc.FieldNameWithoutAccodance, Str) * Zoom
                    End If
                Else
                    Ret = CInt(Str) * Zoom
                End If

            End If

            Return Ret
        End If

NoWidth:

        ' In non-grid mode, -1 is returned to mean no width. In a grid, the last column in its row
        ' stretches over the remaining width only when the grid, or its parent polylist if there
        ' is one, is a combo box; otherwise control jumps to label 10. For example, a width of 600
        ' and Pc.Left 450 give 150 at zoom 1.
        If Not P.IsGrid Then
            Ret = -1
        Else
            'Si le polymorphe est un polygrid
            'et que la colonne à traiter est la dernière colonne de la ligne de colonne
            If N.NextSibling Is Nothing Then
                'Si c'est une polyliste
                If P.ParentPolyList IsNot Nothing Then
                    'Si le parent n'est pas une combobox
                    If Not P.ParentPolyList.IsComboBox Then

                        GoTo 10


                    End If
                ElseIf Not P.IsComboBox Then

                    GoTo 10

                End If

                'La largeur de la colonne occupe la largeur restante du grid
                Ret = (width - Pc.Left) * Zoom

                Return Ret
            End If


10:

            ' The width configured for this grid and field is used, with DefaultColumnWidth as the
            ' default. If the lookup throws, DefaultColumnWidth times zoom is used.
            Try
                Ret = App.GetConfigElement("polymorphe/" & P.Id & "/columnwidth/" & Pc.FieldNameWithoutAccodance, DefaultColumnWidth) * Zoom
            Catch
                Ret = DefaultColumnWidth * Zoom
            End Try
        End If

        Return Ret
    End Function
#End Region


End Module
