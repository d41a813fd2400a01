// Stand-in (not the vendor's code): the style types named by part 027 and by 001's ServerStatistics.

namespace Infragistics.UltraChart.Shared.Styles
{
	/// <summary>How an outline is dashed (same order as System.Drawing.Drawing2D.DashStyle).</summary>
	public enum LineDrawStyle
	{
		Solid,
		Dash,
		Dot,
		DashDot,
		DashDotDot
	}

	public class LineStyle
	{
		public LineDrawStyle DrawStyle { get; set; }
	}

	public enum ColorModels
	{
		CustomLinear
	}

	/// <summary>The charts this stand-in draws: columns through ColumnLayer, bubbles through BubbleLayer.</summary>
	public enum ChartType
	{
		ColumnChart,
		BubbleChart
	}
}
