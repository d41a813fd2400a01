/*
 * Draws a grouped column chart on top of the base layer's background. Each data row forms a group
 * of one bar per column. Each bar gets a slot from the shared Axis width helpers, runs between the
 * value and a computed baseline, and takes its outline and fill colours from the colour model. The
 * bar is stored with its row, column and value and added to the scene.
 */
#region Using Directives

using System.Drawing;

using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Core.Primitives;
using Infragistics.UltraChart.Core.Util;

#endregion // Using Directives

namespace Infragistics.UltraChart.Core.Layers
{
	#region ColumnLayer Class

	/// <summary>
	/// Summary description for ColumnLayer.
	/// </summary>
	public class ColumnLayer : ChartLayer
	{
		#region Constructor
		public ColumnLayer(IChartComponent component, ChartCore core)
			: base(component, core)
		{
		}

		#endregion // Constructor

		#region GetAppearance

		public override ChartAppearance GetAppearance()
		{
			return component.GetChartAppearance(ChartAppearanceTypes.ColumnChart);
		}

		#endregion // GetAppearance

		#region GetDataInvalidMessage

		public override string GetDataInvalidMessage()
		{
			return SR.GetString("SR_12");
		}

		#endregion // GetDataInvalidMessage

		#region FillSceneGraph

		public override void FillSceneGraph(SceneGraph scene)
		{
			base.FillSceneGraph(scene); // draw the background to the scenegraph, we need to draw first

			ColumnChartAppearance columnChartAppearance = (ColumnChartAppearance)GetAppearance();
			int seriesSpacing = columnChartAppearance.SeriesSpacing;
			int columnSpacing = columnChartAppearance.ColumnSpacing;
			// Series spacing is raised to at least the column spacing. For example, series 2 and
			// column 5 both become 5.
			if (seriesSpacing < columnSpacing)
				seriesSpacing = columnSpacing;
			float cd;
			int numberOfRecords = data.GetRowCount();
			int itemCount = data.GetColumnCount();

			double min = data.GetDataMin();
			double max = data.GetDataMax();

			// Calculate zero line according to data, draw zeroline in bar charts.
			double ZeroLine = 0.0;
			// Mixed-sign data uses 0 as the baseline. All-negative data uses max, and all-positive
			// data uses min, so for data 10..50 the bars rise from 10. When min or max is exactly
			// 0, the product is 0, so the baseline stays 0.
			if (min * max < 0)
			{
				// Mix-sign data
				ZeroLine = 0;
			}
			else if (max < 0)
			{
				ZeroLine = max;
			}
			else if (min > 0)
			{
				ZeroLine = min;
			}

			// The baseline is mapped to pixels with the bottom edge standing for the data minimum
			// and the top edge for the maximum.
			Point zeroPoint = Axis.DataToPointLinearVertical(data.GetDataMin(), data.GetDataMax(), new Point(outerBounds.X, outerBounds.Y + outerBounds.Height), new Point(outerBounds.X, outerBounds.Y), ZeroLine);

			Point p;
			int itemIndex = 0;

			// Here, we should calculate the chart items' width which are the same in all groups
			double chartItemWidth = Axis.SetDataItemWidth(itemCount * numberOfRecords, itemCount, seriesSpacing, columnSpacing, outerBounds.Width);
			int baseShift = 0;
			for (int i = 0; i < data.GetRowCount(); i++)
			{
				for (int j = 0; j < data.GetColumnCount(); j++)
				{
					baseShift = 0;
					cd = (float)data.GetValue(i, j);

					// Bars are numbered row by row. With 3 columns, row 1, column 2 is item 5.
					itemIndex = i * data.GetColumnCount() + j;

					int x = Axis.SetDataItemLinear(itemCount * numberOfRecords, itemCount, seriesSpacing, columnSpacing, outerBounds.Width, itemIndex);

					p = Axis.DataToPointLinearVertical(data.GetDataMin(), data.GetDataMax(), new Point(outerBounds.X, outerBounds.Y + outerBounds.Height), new Point(outerBounds.X, outerBounds.Y), cd);
					p.X = x + outerBounds.X;

					Box bar = null;
					if (cd > 0)
					{
						// A positive value sitting on the baseline would give a bar of zero
						// height. Raising p.Y by 2 keeps a 2-pixel bar visible.
						if (cd - ZeroLine == 0)
						{
							// fix zero line disappear
							p.Y -= 2;
						}
						bar = new Box(p, (int)chartItemWidth, zeroPoint.Y - p.Y);
					}
					else
					{
						if (cd - ZeroLine == 0)
						{
							// For a non-positive value on the baseline, mixed data starts the box
							// 2 pixels above zero. All-negative data pushes the value point 2
							// pixels below the baseline instead. Either way, the bar ends up 2
							// pixels tall.
							if (min > 0 || max > 0)
							{
								// fix zero line disappear
								baseShift = 2;
							}
							else
							{
								// fix zero line disappear
								p.Y += 2;
							}
						}
						bar = new Box(new Point(p.X, zeroPoint.Y - baseShift), (int)chartItemWidth, p.Y - zeroPoint.Y + baseShift);
					}

					bar.drawColor = colorModel.GetOutlineColor(i, j, cd);
					bar.fillColor = colorModel.GetFillColor(i, j, cd);
					bar.row = i;
					bar.column = j;
					bar.hitMe = true;
					bar.Value = cd;
					bar.orientation = Box.BoxOrientation.Vertical;

					scene.Add(bar);
				}
			}
		}

		#endregion // FillSceneGraph
	}

	#endregion // ColumnLayer Class
}
