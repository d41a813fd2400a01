Imports Infragistics.UltraChart.Core.Primitives
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.UltraChart.Shared.Exceptions
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.Win.UltraWinChart

' The chart as ServerStatistics feeds it: a table with a text label column and numeric columns,
' bound through Data.DataSource and Data.DataBind.
Public Class ChartTests

    Private Shared Function Table(ParamArray columns As Type()) As DataTable
        Dim dt As New DataTable("Processes")
        For i As Integer = 0 To columns.Length - 1
            dt.Columns.Add("c" & i, columns(i))
        Next
        Return dt
    End Function

    Private Shared Function Bind(chart As UltraChart, dt As DataTable) As UltraChart
        chart.Size = New Size(300, 200)
        chart.Data.DataSource = dt
        chart.Data.DataBind()
        Return chart
    End Function

    <Fact>
    Public Sub ColumnChart_DrawsOneBoxPerValue_ThroughColumnLayer()
        Dim dt = Table(GetType(String), GetType(Long), GetType(Long), GetType(Long))
        dt.Rows.Add("first", 10, 20, 30)
        dt.Rows.Add("second", 15, 25, 35)

        Dim chart = Bind(New UltraChart(), dt)
        Dim bars = chart.SceneGraph.OfType(Of Box)().Where(Function(b) b.hitMe).ToList()

        Assert.Equal(6, bars.Count)
        Assert.Equal({0, 0, 0, 1, 1, 1}, bars.Select(Function(b) b.row))
        Assert.Equal({0, 1, 2, 0, 1, 2}, bars.Select(Function(b) b.column))
        Assert.Equal(New Single() {10, 20, 30, 15, 25, 35}, bars.Select(Function(b) CSng(b.Value)))
        ' All values positive: the baseline is the minimum, whose bar is raised to 2 pixels.
        Assert.Equal(2, bars(0).rect.Height)
        Assert.True(bars(2).rect.Height < bars(5).rect.Height)
    End Sub

    <Fact>
    Public Sub BorderLayer_AddsOutlineOfGivenThickness()
        Dim chart As New UltraChart()
        CType(chart.GetChartAppearance(ChartAppearanceTypes.ChartArea), BorderAppearance).Thickness = 5
        Dim dt = Table(GetType(String), GetType(Long))
        dt.Rows.Add("only", 7)
        Bind(chart, dt)

        Dim outline = chart.SceneGraph.OfType(Of Box)().Single(Function(b) Not b.hitMe)
        Assert.Equal(5, outline.drawThickness)
        Assert.Equal(New Rectangle(2, 2, 295, 195), outline.rect)
        Assert.Equal(Color.Transparent, outline.fillColor)
    End Sub

    <Fact>
    Public Sub ColumnChart_WithoutNumericColumn_RaisesChartedDataInvalid()
        Dim dt = Table(GetType(String))
        dt.Rows.Add("no numbers")
        Assert.Throws(Of ChartedDataInvalidException)(Sub() Bind(New UltraChart(), dt))
    End Sub

    <Fact>
    Public Sub BubbleChart_NeedsThreeNumericColumns_NotAdjacent()
        Dim dt = Table(GetType(Double), GetType(String), GetType(Double))
        dt.Rows.Add(1, "a", 2)
        Dim chart As New UltraChart With {.ChartType = ChartType.BubbleChart}
        Assert.Throws(Of ChartedDataInvalidException)(Sub() Bind(chart, dt))

        dt.Columns.Add("c3", GetType(Double))
        Bind(chart, dt)
    End Sub

End Class
