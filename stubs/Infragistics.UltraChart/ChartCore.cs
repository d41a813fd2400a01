// Stand-in (not the vendor's code): the chart core that part 027's layers are given - the chart's
// data, its colour model, the component interface and the scene graph the layers fill.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;

using Infragistics.UltraChart.Core.Primitives;
using Infragistics.UltraChart.Resources.Appearance;

namespace Infragistics.UltraChart.Core
{
	/// <summary>What a layer asks of the chart it draws for.</summary>
	public interface IChartComponent
	{
		ChartAppearance GetChartAppearance(ChartAppearanceTypes type);
	}

	/// <summary>The state the layers of one chart share.</summary>
	public class ChartCore
	{
		public ChartData Data { get; set; }
		public ColorAppearance ColorAppearance { get; set; }

		public LinearColorModel GetColorModel(ChartData data)
		{
			return new LinearColorModel(this.ColorAppearance ?? new ColorAppearance(), data == null ? 0 : data.GetColumnCount());
		}
	}

	/// <summary>The primitives of a chart, in drawing order.</summary>
	public class SceneGraph : IEnumerable<Primitive>
	{
		private readonly List<Primitive> primitives = new List<Primitive>();

		public void Add(Primitive primitive)
		{
			this.primitives.Add(primitive);
		}

		public int Count
		{
			get { return this.primitives.Count; }
		}

		public Primitive this[int index]
		{
			get { return this.primitives[index]; }
		}

		public void Render(Graphics g)
		{
			foreach (Primitive p in this.primitives)
				p.Render(g);
		}

		public IEnumerator<Primitive> GetEnumerator()
		{
			return this.primitives.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.primitives.GetEnumerator();
		}
	}

	/// <summary>A data table as the layers read it: rows by columns, optionally only the numeric columns.</summary>
	public class ChartData
	{
		private readonly DataTable table;
		private readonly int[] columns;

		public ChartData(DataTable table)
		{
			this.table = table;
			this.columns = new int[table.Columns.Count];
			for (int i = 0; i < this.columns.Length; i++)
				this.columns[i] = i;
		}

		private ChartData(DataTable table, int[] columns)
		{
			this.table = table;
			this.columns = columns;
		}

		public ChartData NumericColumns()
		{
			List<int> numeric = new List<int>();
			for (int i = 0; i < this.columns.Length; i++)
				if (this.IsColumnNumeric(i))
					numeric.Add(this.columns[i]);
			return new ChartData(this.table, numeric.ToArray());
		}

		public int GetRowCount()
		{
			return this.table.Rows.Count;
		}

		public int GetColumnCount()
		{
			return this.columns.Length;
		}

		public bool IsColumnNumeric(int column)
		{
			switch (Type.GetTypeCode(this.table.Columns[this.columns[column]].DataType))
			{
				case TypeCode.Byte: case TypeCode.SByte: case TypeCode.Int16: case TypeCode.UInt16:
				case TypeCode.Int32: case TypeCode.UInt32: case TypeCode.Int64: case TypeCode.UInt64:
				case TypeCode.Single: case TypeCode.Double: case TypeCode.Decimal:
					return true;
				default:
					return false;
			}
		}

		/// <summary>The value of a cell; an empty cell counts as 0.</summary>
		public double GetValue(int row, int column)
		{
			object value = this.table.Rows[row][this.columns[column]];
			return value == null || value is DBNull ? 0.0 : Convert.ToDouble(value);
		}

		public double GetDataMin()
		{
			return this.Extreme(true);
		}

		public double GetDataMax()
		{
			return this.Extreme(false);
		}

		private double Extreme(bool min)
		{
			bool any = false;
			double result = 0.0;
			for (int j = 0; j < this.columns.Length; j++)
			{
				if (!this.IsColumnNumeric(j)) continue;
				for (int i = 0; i < this.GetRowCount(); i++)
				{
					double v = this.GetValue(i, j);
					if (!any || (min ? v < result : v > result)) result = v;
					any = true;
				}
			}
			return result;
		}

		public string GetColumnLabel(int column)
		{
			return this.table.Columns[this.columns[column]].ColumnName;
		}

		/// <summary>The row's label: its first text cell, else its number.</summary>
		public string GetRowLabel(int row)
		{
			foreach (DataColumn c in this.table.Columns)
				if (c.DataType == typeof(string))
					return Convert.ToString(this.table.Rows[row][c]);
			return (row + 1).ToString();
		}
	}

	/// <summary>
	/// The colours of a chart's items: with ColorModels.CustomLinear, the columns run in even
	/// steps from ColorBegin to a darker shade of it.
	/// </summary>
	public class LinearColorModel
	{
		private readonly ColorAppearance appearance;
		private readonly int itemCount;

		public LinearColorModel(ColorAppearance appearance, int itemCount)
		{
			this.appearance = appearance;
			this.itemCount = itemCount;
		}

		public Color GetFillColor(int row, int column, double value)
		{
			Color begin = this.appearance.ColorBegin;
			double f = this.itemCount > 1 ? 0.6 * column / (this.itemCount - 1) : 0.0;
			return Color.FromArgb(begin.A, (int)(begin.R * (1 - f)), (int)(begin.G * (1 - f)), (int)(begin.B * (1 - f)));
		}

		public Color GetOutlineColor(int row, int column, double value)
		{
			Color fill = this.GetFillColor(row, column, value);
			return Color.FromArgb(fill.A, fill.R / 2, fill.G / 2, fill.B / 2);
		}
	}
}
