' Draws a WinForms chart from a stored graph definition and a data table. LoadData(DataRow,
' DataTable) splits the row's PARAMETERS text into a graph table and a series table, then calls
' the longer LoadData overload. That overload picks a chart area, runs the graph's SQL, sets
' titles, axes, palette and chart type, and calls RefreshGraph(Short) to build one series per
' series row. The fields _Data, _DtSeries and Ct carry state from LoadData to RefreshGraph. The
' chart type must therefore be set through ChartStringType or ChartType before the series are
' built.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.DataVisualization.Charting
Imports SQPZFunctions
Imports SQPZFunctions.Appli
Imports SQPZFunctions.General

Public Class PolyGraph
    ''' <summary>
    ''' Kept so that RefreshGraph() can rebuild the chart from the same definition row without it
    ''' being passed again.
    ''' </summary>
    Private _Dr As DataRow
    ''' <summary>
    ''' Rows that RefreshGraph turns into points; set by the SQL query, by the Data argument, or by
    ''' the Data property.
    ''' </summary>
    Private _Data As DataTable

    ''' <summary>
    ''' Series definitions; RefreshGraph reads VALEUR, COLONNE, TITRE, INFO and COULEUR from each
    ''' row.
    ''' </summary>
    Private _DtSeries As DataTable
    ''' <summary>
    ''' Chart type given to every series that RefreshGraph creates; it is set only through the
    ''' ChartType property.
    ''' </summary>
    Private Ct As SeriesChartType

    Public Sub LoadData(ByVal Dr As DataRow, Data As DataTable)
        _Dr = Dr
        ' An empty or null PARAMETERS value leaves the chart untouched.
        If Isnull(Dr("PARAMETERS"), "") <> "" Then
            Dim DtGraph As DataTable = TablesDefinition.GetGraph
            Dim DtSerie As DataTable = TablesDefinition.GetGraphSeries
            ' PARAMETERS holds the graph part and the series part separated by "¥"; any further
            ' parts are ignored, and fewer than two parts load nothing.
            Dim SP = Isnull(Dr("PARAMETERS"), "").ToString.Split("¥")
            If SP.Length >= 2 Then
                LoadDatatableWithStringValue(DtGraph, SP(0), "¦", "¶")
                LoadDatatableWithStringValue(DtSerie, SP(1), "¦", "¶")

                ' False reuses the last chart area instead of adding one; a Nothing Data keeps
                ' whatever the graph's SQL returns.
                LoadData(DtGraph, DtSerie, False, Data)
            End If
        End If
    End Sub

    Public Sub LoadData(DtGraph As DataTable, DtSeries As DataTable, NewChartArea As Boolean, Data As DataTable)
        ' With two areas, reuse gives idx 1 (the last area) and a new area gives idx 2, named "2".
        Dim idx As Short = CType(Ch.ChartAreas.Count - If(NewChartArea = False, 1, 0), Short)

        If NewChartArea = True Then
            Ch.ChartAreas.Add(idx.ToString)
            Ch.Legends.Add(idx.ToString)
        Else
            ' This area's series are cleared before reloading because RefreshGraph names each series after its
            ' value column, and a second series with the same name throws and stops the load.
            For i As Integer = Ch.Series.Count - 1 To 0 Step -1
                ' When idx is 0, every series is removed whatever its area; otherwise only the
                ' series bound to this area go.
                If idx = 0 OrElse Ch.Series(i).ChartArea = Ch.ChartAreas(idx).Name Then
                    Ch.Series.RemoveAt(i)
                End If
            Next
            ' Titles from idx onward are removed so that the Add below lands at position idx. For
            ' example, with three titles and idx 1, titles 1 and 2 are dropped and the new title
            ' becomes title 1.
            While Ch.Titles.Count > idx
                Ch.Titles.RemoveAt(idx)
            End While
            Ch.ChartAreas(idx).Name = idx.ToString
            Ch.Legends(idx).Name = idx.ToString
        End If
        ' Legends, titles and series are all tied to the area by the name idx.ToString.
        Ch.Legends(idx).DockedToChartArea = idx.ToString

        ' The graph table must have at least one row; only its first row is read.
        Dim SqlData = CStr(Isnull(DtGraph.Rows(0)("SQL"), ""))
        SqlData = ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, SqlData, False, False, Nothing, Nothing, False, False, False, Nothing)
        If SqlData <> "" Then
            _Data = Pold.GetDataQuery(SqlData, "", False, False, False, Nothing, 30000, False, False)
        End If

        ' A Data argument replaces the query result, so a caller's table wins over the SQL.
        If Data IsNot Nothing Then
            _Data = Data
        End If
        _DtSeries = DtSeries

        Dim Dr = DtGraph.Rows(0)

        ' The palette name is mapped to its ChartColorPalette number; an unknown or missing name
        ' gives 0, which is ChartColorPalette.None.
        Ch.Palette = CType(GetIndexPalette(CType(Isnull(Dr("PALETTE"), 0), String)), ChartColorPalette)
        ' A default font is written back into the row because CStr on DBNull throws; the row is
        ' changed as a side effect.
        If IsDBNull(Dr("TITRE_POLICE")) Then
            Dr("TITRE_POLICE") = "[Font: Name=Arial, Size=14]"
        End If

        Ch.Titles.Add(idx.ToString)
        Ch.Titles(idx).Text = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, CStr(Isnull(Dr("TITRE"), "")), False, False, Nothing, Nothing, False, False)
        Ch.Titles(idx).Font = GetFontFromString(CStr(Dr("TITRE_POLICE")))
        Ch.Titles(idx).ForeColor = GetColor(Isnull(Dr("TITRE_POLICE_COULEUR"), ""), Color.Black)
        Ch.Titles(idx).DockedToChartArea = idx.ToString

        ' The axis titles are written to the chart area at idx.
        Ch.ChartAreas(idx).AxisX.Title = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, CStr(Isnull(Dr("TITRE_X"), "")), False, False, Nothing, Nothing, False, False)
        If IsDBNull(Dr("TITRE_X_POLICE")) Then
            Dr("TITRE_X_POLICE") = "[Font: Name=Arial, Size=14]"
        End If
        Ch.ChartAreas(idx).AxisX.TitleFont = GetFontFromString(CStr(Dr("TITRE_X_POLICE")))
        Ch.ChartAreas(idx).AxisX.TitleForeColor = GetColor(Isnull(Dr("TITRE_X_POLICE_COULEUR"), ""), Color.Black)
        ' An interval of 1 gives every X category its own label rather than letting the chart skip
        ' some.
        Ch.ChartAreas(idx).AxisX.Interval = 1

        Ch.ChartAreas(idx).AxisY.Title = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, CStr(Isnull(Dr("TITRE_Y"), "")), False, False, Nothing, Nothing, False, False)
        If IsDBNull(Dr("TITRE_Y_POLICE")) Then
            Dr("TITRE_Y_POLICE") = "[Font: Name=Arial, Size=14]"
        End If
        Ch.ChartAreas(idx).AxisY.TitleFont = GetFontFromString(CStr(Dr("TITRE_Y_POLICE")))
        Ch.ChartAreas(idx).AxisY.TitleForeColor = GetColor(Isnull(Dr("TITRE_Y_POLICE_COULEUR"), ""), Color.Black)

        ' This sets Ct through the ChartType property, and it must run before RefreshGraph below
        ' because each series reads Ct.
        ChartStringType = CStr(Isnull(Dr("TYPE_GRAPHIQUE"), ""))

        Ch.ChartAreas(idx).Area3DStyle.Enable3D = CBool(Isnull(Dr("3D"), False))

        RefreshGraph(idx)
    End Sub

    ''' <summary>
    ''' Rebuilds from the stored definition row and reruns its SQL; it does nothing useful until
    ''' LoadData(DataRow, DataTable) has stored a row.
    ''' </summary>
    Public Sub RefreshGraph()
        LoadData(_Dr, Nothing)
    End Sub

    ''' <summary>
    ''' Maps the palette names stored in the definition to the numeric order of ChartColorPalette,
    ''' for example "Fire" to 10.
    ''' </summary>
    Private Function GetIndexPalette(S As String) As Short
        Select Case S
            Case "Bright"
                Return 1
            Case "Grayscale"
                Return 2
            Case "Excel"
                Return 3
            Case "Light"
                Return 4
            Case "Pastel"
                Return 5
            Case "EarthTones"
                Return 6
            Case "SemiTransparent"
                Return 7
            Case "Berry"
                Return 8
            Case "Cholcolate"
                Return 9
            Case "Fire"
                Return 10
            Case "SeaGreen"
                Return 11
            Case "BrightPastel"
                Return 12
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Each series row with a non-empty VALEUR becomes one series. That series is named after its
    ''' value column, bound to this area and its legend, and filled with one point per data row. Any
    ''' failure shows a message and stops, so the remaining series rows are not loaded.
    ''' </summary>
    Public Sub RefreshGraph(ChartAreaIndex As Short)
        If _Data IsNot Nothing Then
            For Each DrSerie As DataRow In _DtSeries.Rows
                If Isnull(DrSerie("VALEUR"), "") <> "" Then
                    Dim sr As Series
                    Try
                        ' The series collection rejects duplicate names, which is why a reused
                        ' area has its series cleared first.
                        sr = Ch.Series.Add(DrSerie("VALEUR"))
                    Catch ex As Exception
                        PolyMessage(App.Traduction("Vous ne pouvez pas avoir 2 séries avec le même nom.") & vbLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End Try

                    sr.ChartArea = ChartAreaIndex.ToString
                    sr.IsValueShownAsLabel = CBool(Isnull(DrSerie("INFO"), False))
                    sr.Legend = ChartAreaIndex.ToString
                    Try
                        sr.ChartType = Ct
                        Select Case sr.ChartType
                            ' For these types the area title is moved to the top left.
                            Case SeriesChartType.Bubble, SeriesChartType.Pie, SeriesChartType.Radar, SeriesChartType.Pyramid
                                Ch.Titles(ChartAreaIndex).Alignment = ContentAlignment.TopLeft
                        End Select
                    Catch ex As Exception
                        PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End Try

                    If Not IsDBNull(DrSerie("COULEUR")) Then
                        ' AliceBlue is only the fallback when GetColor cannot use the stored
                        ' value.
                        sr.Color = GetColor(DrSerie("COULEUR"), Color.AliceBlue)
                    End If

                    ' Both the X column and the value column must exist in the data; otherwise the
                    ' series is added but left without points.
                    If _Data.Columns.Contains(Isnull(DrSerie("COLONNE"), "")) And _Data.Columns.Contains(Isnull(DrSerie("VALEUR"), "")) Then
                        For Each dr As DataRow In _Data.Rows

                            ' TITRE chooses labelled points (the X value from COLONNE, "" when
                            ' null) or Y-only points; null values become 0.
                            If Isnull(DrSerie("TITRE"), False) Then
                                sr.Points.AddXY(Isnull(dr(DrSerie("COLONNE")), ""), Isnull(dr(DrSerie("VALEUR")), 0))
                            Else
                                sr.Points.AddY({Isnull(dr(DrSerie("VALEUR")), 0)})
                            End If
                        Next
                    End If
                End If
            Next
        End If
    End Sub
    Private Overloads Sub Ch_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Ch.MouseDoubleClick

        ' Only a double-click on the first title is handled; hits elsewhere are ignored.
        Dim Hit = Ch.HitTest(e.X, e.Y)

        If Hit.ChartElementType = ChartElementType.Title AndAlso Hit.Object Is Ch.Titles(0) Then
            MsgBox("")
        End If

    End Sub

    ''' <summary>
    ''' Action names are matched case-insensitively; only "__graph__print" is handled, and it shows
    ''' page setup before a print with a dialog.
    ''' </summary>
    Public Sub PolyMenu(Action As String)
        If Ch Is Nothing = False Then
            Select Case Action.ToLower
                Case "__graph__print"
                    Ch.Printing.PageSetup()
                    Ch.Printing.Print(True)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Hidden keeps the designer from writing this value into generated form code; the same holds
    ''' for the properties below.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Data As DataTable
        Get
            Return _Data
        End Get
        Set(value As DataTable)
            _Data = value
        End Set
    End Property


    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Series As DataTable
        Get
            Return _DtSeries
        End Get
        Set(value As DataTable)
            _DtSeries = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Title As String
        Get
            ' Reads and writes only the first title, although LoadData adds one title per chart
            ' area.
            If Ch.Titles.Count > 0 Then
                Return Ch.Titles(0).Text
            Else
                Return Nothing
            End If
        End Get
        Set(value As String)
            If Ch.Titles.Count = 0 Then
                ' A title is created on set when none exists, so the setter always has a title to
                ' write to.
                Ch.Titles.Add("Title1")
            End If
            Ch.Titles(0).Text = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property TitleX As String
        Get
            If Ch.ChartAreas.Count > 0 Then
                Return Ch.ChartAreas(0).AxisX.Title
            Else
                Return Nothing
            End If
        End Get
        Set(value As String)
            ' Setting the value when no chart area exists does nothing.
            If Ch.ChartAreas.Count > 0 Then
                Ch.ChartAreas(0).AxisX.Title = value
            End If
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property TitleY As String
        Get
            If Ch.ChartAreas.Count > 0 Then
                Return Ch.ChartAreas(0).AxisY.Title
            Else
                Return Nothing
            End If
        End Get
        Set(value As String)
            ' Setting the value when no chart area exists does nothing.
            If Ch.ChartAreas.Count > 0 Then
                Ch.ChartAreas(0).AxisY.Title = value
            End If
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ChartStringType As String
        Get
            ' The getter reports the type of the first series actually on the chart, not Ct, so it
            ' returns "" before any series is built.
            If Ch.Series.Count > 0 Then
                Return Ch.Series(0).ChartType.ToString
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            ' An empty name means Bar. An unmatched name leaves Ct as it was, because the Select
            ' has no Case Else.
            If value = "" Then
                value = "Bar"
            End If
            ' Matching is case-insensitive, so "StackedBar" and "stackedbar" both give
            ' SeriesChartType.StackedBar.
            Select Case value.ToLower
                Case "point"
                    ChartType = SeriesChartType.Point
                Case "fastpoint"
                    ChartType = SeriesChartType.FastPoint
                Case "bubble"
                    ChartType = SeriesChartType.Bubble
                Case "line"
                    ChartType = SeriesChartType.Line
                Case "spline"
                    ChartType = SeriesChartType.Spline
                Case "stepline"
                    ChartType = SeriesChartType.StepLine
                Case "fastline"
                    ChartType = SeriesChartType.FastLine
                Case "bar"
                    ChartType = SeriesChartType.Bar
                Case "stackedbar"
                    ChartType = SeriesChartType.StackedBar
                Case "stackedbar100"
                    ChartType = SeriesChartType.StackedBar100
                Case "column"
                    ChartType = SeriesChartType.Column
                Case "stackedcolumn"
                    ChartType = SeriesChartType.StackedColumn
                Case "stackedcolumn100"
                    ChartType = SeriesChartType.StackedColumn100
                Case "area"
                    ChartType = SeriesChartType.Area
                Case "splinearea"
                    ChartType = SeriesChartType.SplineArea
                Case "stackedarea"
                    ChartType = SeriesChartType.StackedArea
                Case "stackedarea100"
                    ChartType = SeriesChartType.StackedArea100
                Case "pie"
                    ChartType = SeriesChartType.Pie
                Case "doughnut"
                    ChartType = SeriesChartType.Doughnut
                Case "stock"
                    ChartType = SeriesChartType.Stock
                Case "candlestick"
                    ChartType = SeriesChartType.Candlestick
                Case "range"
                    ChartType = SeriesChartType.Range
                Case "splinerange"
                    ChartType = SeriesChartType.SplineRange
                Case "rangebar"
                    ChartType = SeriesChartType.RangeBar
                Case "rangecolumn"
                    ChartType = SeriesChartType.RangeColumn
                Case "radar"
                    ChartType = SeriesChartType.Radar
                Case "polar"
                    ChartType = SeriesChartType.Polar
                Case "errorbar"
                    ChartType = SeriesChartType.ErrorBar
                Case "boxplot"
                    ChartType = SeriesChartType.BoxPlot
                Case "renko"
                    ChartType = SeriesChartType.Renko
                Case "threelinebreak"
                    ChartType = SeriesChartType.ThreeLineBreak
                Case "kagi"
                    ChartType = SeriesChartType.Kagi
                Case "pointandfigure"
                    ChartType = SeriesChartType.PointAndFigure
                Case "funnel"
                    ChartType = SeriesChartType.Funnel
                Case "pyramid"
                    ChartType = SeriesChartType.Pyramid
            End Select
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ChartType As SeriesChartType
        Get
            ' A change takes effect only on series built by the next RefreshGraph; existing series
            ' keep their type.
            Return Ct
        End Get
        Set(value As SeriesChartType)
            Ct = value
        End Set
    End Property

End Class
