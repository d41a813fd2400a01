// Stand-in (not the vendor's code): the chart control of 001's ServerStatistics. It builds its chart
// as a scene graph through part 027's layers (ColumnLayer or BubbleLayer for the data, BorderLayer for
// the outline), paints the primitives, and adds titles, axis labels and a legend around them.

using System;
using System.Data;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;

using Infragistics.UltraChart.Core;
using Infragistics.UltraChart.Core.Layers;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Shared.Exceptions;
using Infragistics.UltraChart.Shared.Styles;

namespace Infragistics.Win.UltraWinChart
{
	public class UltraChart : ScrollableControl, IChartComponent
	{
		private readonly ChartCore core = new ChartCore();
		private readonly BorderAppearance border = new BorderAppearance();
		private readonly ColumnChartAppearance columnChart = new ColumnChartAppearance();
		private readonly ChartAppearance bubbleChart = new ChartAppearance();
		private SceneGraph scene = new SceneGraph();
		private Rectangle plotArea;

		public UltraChart()
		{
			this.SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
			this.BackColor = Color.White;
			this.Data = new DataAppearance(this.DataBind);
			this.TitleLeft.Visible = false;
		}

		public ChartType ChartType { get; set; }
		public DataAppearance Data { get; private set; }
		public AxisAppearance Axis { get; } = new AxisAppearance();
		public ColorAppearance ColorModel { get; } = new ColorAppearance();
		public LegendAppearance Legend { get; } = new LegendAppearance();
		public TitleAppearance TitleTop { get; } = new TitleAppearance();
		public TitleAppearance TitleBottom { get; } = new TitleAppearance();
		public TitleAppearance TitleLeft { get; } = new TitleAppearance();
		public string EmptyChartText { get; set; } = "";

		/// <summary>The scene of the last drawing: the border box, then one primitive per data item.</summary>
		public SceneGraph SceneGraph
		{
			get { return this.scene; }
		}

		public ChartAppearance GetChartAppearance(ChartAppearanceTypes type)
		{
			switch (type)
			{
				case ChartAppearanceTypes.ChartArea: return this.border;
				case ChartAppearanceTypes.ColumnChart: return this.columnChart;
				default: return this.bubbleChart;
			}
		}

		/// <summary>Takes the data source and draws anew; data the chart type can't show raises ChartedDataInvalidException.</summary>
		private void DataBind()
		{
			DataTable table = this.Data.DataSource as DataTable;
			this.core.Data = table == null ? null : new ChartData(table);
			try
			{
				this.BuildScene();
			}
			finally
			{
				this.Invalidate();
			}
		}

		private void BuildScene()
		{
			SceneGraph next = new SceneGraph();
			this.scene = next;
			this.core.ColorAppearance = this.ColorModel;
			Rectangle bounds = this.ClientRectangle;
			new BorderLayer(this, this.core).Render(next, bounds);
			this.plotArea = this.PlotArea(bounds);
			if (this.core.Data == null || this.plotArea.Width <= 0 || this.plotArea.Height <= 0) return;
			Layer layer = this.ChartType == ChartType.BubbleChart ? (Layer)new BubbleLayer(this, this.core) : new ColumnLayer(this, this.core);
			layer.Render(next, this.plotArea);
		}

		protected override void OnSizeChanged(EventArgs e)
		{
			base.OnSizeChanged(e);
			try
			{
				this.BuildScene();
			}
			catch (ChartedDataInvalidException)
			{
				// Raised already by DataBind; the chart keeps its border only.
			}
		}

		/// <summary>The client area less the titles, the legend and the axis labels.</summary>
		private Rectangle PlotArea(Rectangle r)
		{
			int top = r.Top + TitleExtent(this.TitleTop);
			int bottom = r.Bottom - TitleExtent(this.TitleBottom) - this.Axis.X.Extent;
			int left = r.Left + TitleExtent(this.TitleLeft) + this.Axis.Y.Extent;
			int right = r.Right - (this.Legend.Visible ? r.Width * this.Legend.SpanPercentage / 100 : 0) - 10;
			return Rectangle.FromLTRB(left, top, Math.Max(left, right), Math.Max(top, bottom));
		}

		private static int TitleExtent(TitleAppearance title)
		{
			return title.Visible && !string.IsNullOrEmpty(title.Text) ? title.Extent : 0;
		}

		/// <summary>Replaces the tokens &lt;TODAY_DATETIME:format&gt; and &lt;DATA_VALUE:format&gt;.</summary>
		private static string Expand(string text, double value)
		{
			return Regex.Replace(text ?? "", "<(TODAY_DATETIME|DATA_VALUE):([^>]*)>", m =>
				m.Groups[1].Value == "TODAY_DATETIME" ? DateTime.Now.ToString(m.Groups[2].Value.Trim()) : value.ToString(m.Groups[2].Value.Trim()));
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			Graphics g = e.Graphics;
			Rectangle r = this.ClientRectangle;
			ChartData numeric = this.core.Data == null ? null : this.core.Data.NumericColumns();
			bool columns = numeric != null && this.ChartType == ChartType.ColumnChart && numeric.GetRowCount() > 0 && numeric.GetColumnCount() > 0;
			if (columns)
				this.PaintValueAxis(g, numeric);
			this.scene.Render(g);
			if (this.core.Data == null)
				TextRenderer.DrawText(g, this.EmptyChartText, this.Font, r, this.ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.WordBreak);
			if (columns)
				this.PaintLegendAndRows(g, r, numeric);

			int top = TitleExtent(this.TitleTop), bottom = TitleExtent(this.TitleBottom), left = TitleExtent(this.TitleLeft);
			this.PaintTitle(g, this.TitleTop, new Rectangle(r.Left, r.Top, r.Width, top), false);
			this.PaintTitle(g, this.TitleBottom, new Rectangle(r.Left, r.Bottom - bottom, r.Width, bottom), false);
			this.PaintTitle(g, this.TitleLeft, new Rectangle(r.Left, r.Top + top, left, r.Height - top - bottom), true);
		}

		/// <summary>Five value labels left of the plot area, with major grid lines across it.</summary>
		private void PaintValueAxis(Graphics g, ChartData numeric)
		{
			double min = numeric.GetDataMin(), max = numeric.GetDataMax();
			Point bottom = new Point(this.plotArea.Left, this.plotArea.Bottom), top = new Point(this.plotArea.Left, this.plotArea.Top);
			using (Pen grid = new Pen(this.Axis.Y.MajorGridLines.Color))
			using (Brush text = new SolidBrush(this.ForeColor))
			using (StringFormat format = new StringFormat { Alignment = StringAlignment.Far, LineAlignment = StringAlignment.Center })
			{
				for (int k = 0; k <= 4; k++)
				{
					double value = min + (max - min) * k / 4;
					Point p = Infragistics.UltraChart.Core.Util.Axis.DataToPointLinearVertical(min, max, bottom, top, value);
					if (max <= min) p.Y = this.plotArea.Top + (this.plotArea.Height * (4 - k)) / 4;
					if (this.Axis.Y.MajorGridLines.Visible)
						g.DrawLine(grid, this.plotArea.Left, p.Y, this.plotArea.Right, p.Y);
					g.DrawString(Expand(this.Axis.Y.Labels.ItemFormatString, max <= min ? min : value), this.Font, text,
						new RectangleF(this.plotArea.Left - this.Axis.Y.Extent, p.Y - 10, this.Axis.Y.Extent - 4, 20), format);
					if (max <= min) break;
				}
			}
		}

		/// <summary>Each row's label under the plot area, and the legend: one swatch and name per column.</summary>
		private void PaintLegendAndRows(Graphics g, Rectangle r, ChartData numeric)
		{
			using (Brush text = new SolidBrush(this.ForeColor))
			using (StringFormat center = new StringFormat { Alignment = StringAlignment.Center })
			{
				int rows = numeric.GetRowCount();
				for (int i = 0; i < rows; i++)
					g.DrawString(numeric.GetRowLabel(i), this.Font, text,
						new RectangleF(this.plotArea.Left + this.plotArea.Width * i / rows, this.plotArea.Bottom + 4, this.plotArea.Width / rows, this.Axis.X.Extent - 4), center);
				if (!this.Legend.Visible) return;
				LinearColorModel colors = this.core.GetColorModel(numeric);
				int x = this.plotArea.Right + 10, y = this.plotArea.Top, line = this.Font.Height + 4;
				for (int j = 0; j < numeric.GetColumnCount() && y + line <= this.plotArea.Bottom + this.Axis.X.Extent; j++, y += line)
				{
					using (Brush swatch = new SolidBrush(colors.GetFillColor(0, j, 0)))
						g.FillRectangle(swatch, x, y + 2, line - 6, line - 6);
					g.DrawString(numeric.GetColumnLabel(j), this.Font, text, new RectangleF(x + line, y, r.Right - x - line - 4, line));
				}
			}
		}

		private void PaintTitle(Graphics g, TitleAppearance title, Rectangle area, bool vertical)
		{
			if (area.Width <= 0 || area.Height <= 0 || TitleExtent(title) == 0) return;
			using (Brush brush = new SolidBrush(this.ForeColor))
			using (StringFormat format = new StringFormat { Alignment = title.HorizontalAlign, LineAlignment = title.VerticalAlign })
			{
				if (!vertical)
				{
					g.DrawString(Expand(title.Text, 0), this.Font, brush, area, format);
					return;
				}
				System.Drawing.Drawing2D.GraphicsState state = g.Save();
				g.TranslateTransform(area.Left, area.Bottom);
				g.RotateTransform(-90);
				g.DrawString(Expand(title.Text, 0), this.Font, brush, new RectangleF(0, 0, area.Height, area.Width), format);
				g.Restore(state);
			}
		}
	}
}
