// Stand-in (not the vendor's code): the appearance objects that part 027's layers and 001's
// ServerStatistics set or read.

using System;
using System.Drawing;

using Infragistics.UltraChart.Shared.Styles;

namespace Infragistics.UltraChart.Resources.Appearance
{
	/// <summary>The appearances a layer can ask its chart for.</summary>
	public enum ChartAppearanceTypes
	{
		ChartArea,
		ColumnChart,
		BubbleChart
	}

	public class ChartAppearance
	{
	}

	/// <summary>The outline of the chart area.</summary>
	public class BorderAppearance : ChartAppearance
	{
		public int Thickness { get; set; } = 1;
		public Color Color { get; set; } = Color.Gray;
		public LineDrawStyle DrawStyle { get; set; }
	}

	/// <summary>Pixels between groups of columns (series) and between the columns of a group.</summary>
	public class ColumnChartAppearance : ChartAppearance
	{
		public int SeriesSpacing { get; set; } = 10;
		public int ColumnSpacing { get; set; } = 2;
	}

	public class ColorAppearance
	{
		public Color ColorBegin { get; set; } = Color.SteelBlue;
		public ColorModels ModelStyle { get; set; }
	}

	public class GridLinesAppearance
	{
		public Color Color { get; set; } = Color.LightGray;
		public bool Visible { get; set; } = true;
	}

	public class AxisLabelAppearance
	{
		public string ItemFormatString { get; set; } = "<DATA_VALUE:0.##>";
	}

	public class AxisItem
	{
		public int Extent { get; set; } = 50;
		public double TickmarkInterval { get; set; }
		public GridLinesAppearance MajorGridLines { get; } = new GridLinesAppearance();
		public GridLinesAppearance MinorGridLines { get; } = new GridLinesAppearance { Visible = false };
		public AxisLabelAppearance Labels { get; } = new AxisLabelAppearance();
	}

	public class AxisAppearance
	{
		public AxisItem X { get; } = new AxisItem();
		public AxisItem Y { get; } = new AxisItem();
		public AxisItem Z { get; } = new AxisItem();
	}

	public class LegendAppearance
	{
		public int SpanPercentage { get; set; } = 25;
		public bool Visible { get; set; }
	}

	public class TitleAppearance
	{
		public string Text { get; set; } = "";
		public int Extent { get; set; } = 26;
		public StringAlignment HorizontalAlign { get; set; } = StringAlignment.Center;
		public StringAlignment VerticalAlign { get; set; } = StringAlignment.Center;
		public bool Visible { get; set; } = true;
	}

	/// <summary>The chart's data source; DataBind draws the chart anew from it.</summary>
	public class DataAppearance
	{
		private readonly Action dataBind;

		public DataAppearance(Action dataBind)
		{
			this.dataBind = dataBind;
		}

		public object DataSource { get; set; }

		public void DataBind()
		{
			this.dataBind();
		}
	}
}
