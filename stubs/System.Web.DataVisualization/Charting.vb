' Stand-in for System.Web.DataVisualization: only the chart enums frmToday passes to Kimmo.MyChart, with the real values.
Namespace System.Web.UI.DataVisualization.Charting

    Public Enum SeriesChartType
        Column = 10
        Pie = 17
        RangeColumn = 24
    End Enum

    Public Enum MarkerStyle
        None = 0
    End Enum

    Public Enum Docking
        Bottom = 2
    End Enum

End Namespace
