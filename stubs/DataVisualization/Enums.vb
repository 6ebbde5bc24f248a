' Stand-in for the enumerations of System.Windows.Forms.DataVisualization.Charting that the program names
' (Mono's DataVisualization throws NotImplementedException). Values follow the framework's order.
Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Point
        FastPoint
        Bubble
        Line
        Spline
        StepLine
        FastLine
        Bar
        StackedBar
        StackedBar100
        Column
        StackedColumn
        StackedColumn100
        Area
        SplineArea
        StackedArea
        StackedArea100
        Pie
        Doughnut
        Stock
        Candlestick
        Range
        SplineRange
        RangeBar
        RangeColumn
        Radar
        Polar
        ErrorBar
        BoxPlot
        Renko
        ThreeLineBreak
        Kagi
        PointAndFigure
        Funnel
        Pyramid
    End Enum

    Public Enum ChartColorPalette
        None
        Bright
        Grayscale
        Excel
        Light
        Pastel
        EarthTones
        SemiTransparent
        Berry
        Chocolate
        Fire
        SeaGreen
        BrightPastel
    End Enum

    Public Enum GradientStyle
        None
        LeftRight
        TopBottom
        Center
        DiagonalLeft
        DiagonalRight
        HorizontalCenter
        VerticalCenter
    End Enum

    Public Enum ChartHatchStyle
        None
        DarkHorizontal = 12
    End Enum

    Public Enum ChartImageFormat
        Jpeg
        Png
        Bmp
    End Enum

    ''' <summary>
    ''' The library defines many more element types after Title. Only these two exist here, and they
    ''' are all that HitTest returns.
    ''' </summary>
    Public Enum ChartElementType
        [Nothing]
        Title
    End Enum

End Namespace
