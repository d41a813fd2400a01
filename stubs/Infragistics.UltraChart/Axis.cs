// Stand-in (not the vendor's code): the axis arithmetic part 027's ColumnLayer calls.

using System;
using System.Drawing;

namespace Infragistics.UltraChart.Core.Util
{
	public static class Axis
	{
		/// <summary>
		/// The point for a value on a vertical linear axis running from min at bottom to max at
		/// top; with min equal to max every value lies at the bottom.
		/// </summary>
		public static Point DataToPointLinearVertical(double min, double max, Point bottom, Point top, double value)
		{
			double ratio = max > min ? (value - min) / (max - min) : 0.0;
			return new Point(bottom.X, (int)Math.Round(bottom.Y + (top.Y - bottom.Y) * ratio));
		}

		/// <summary>
		/// The width of each item when itemCount items, in groups of itemsPerGroup, share the
		/// width: groups are seriesSpacing apart (and from both edges), items in a group
		/// columnSpacing apart.
		/// </summary>
		public static double SetDataItemWidth(int itemCount, int itemsPerGroup, int seriesSpacing, int columnSpacing, int width)
		{
			if (itemCount <= 0 || itemsPerGroup <= 0) return 0.0;
			int groups = (itemCount + itemsPerGroup - 1) / itemsPerGroup;
			int spacing = (groups + 1) * seriesSpacing + groups * (itemsPerGroup - 1) * columnSpacing;
			return Math.Max(1.0, (double)(width - spacing) / itemCount);
		}

		/// <summary>The left edge of item itemIndex, laid out as in SetDataItemWidth.</summary>
		public static int SetDataItemLinear(int itemCount, int itemsPerGroup, int seriesSpacing, int columnSpacing, int width, int itemIndex)
		{
			double itemWidth = SetDataItemWidth(itemCount, itemsPerGroup, seriesSpacing, columnSpacing, width);
			int group = itemIndex / itemsPerGroup;
			int inGroup = itemIndex % itemsPerGroup;
			double x = (group + 1) * seriesSpacing + group * (itemsPerGroup - 1) * columnSpacing + inGroup * columnSpacing + itemIndex * itemWidth;
			return (int)Math.Round(x);
		}
	}
}
