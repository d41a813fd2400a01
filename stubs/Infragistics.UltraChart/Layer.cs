// Stand-in (not the vendor's code): the layer base classes that part 027's ColumnLayer, BubbleLayer
// and BorderLayer derive from, written from the members those files call.

using System.Drawing;

using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Shared.Exceptions;

namespace Infragistics.UltraChart.Core.Layers
{
	/// <summary>
	/// One layer of a chart: it filters and checks the chart's data, then adds its primitives
	/// to the scene graph within its outer bounds.
	/// </summary>
	public abstract class Layer
	{
		protected IChartComponent component;
		protected ChartCore core;
		protected Rectangle outerBounds;
		protected ChartData data;
		protected LinearColorModel colorModel;
		protected bool dataIsValid = true;

		protected Layer(IChartComponent component, ChartCore core)
		{
			this.component = component;
			this.core = core;
		}

		public abstract ChartAppearance GetAppearance();

		/// <summary>Takes the chart's data as it is; chart layers narrow it.</summary>
		public virtual void SetupDataFilter()
		{
			this.data = this.core.Data;
		}

		protected virtual void ValidateDataForChart()
		{
			this.dataIsValid = true;
		}

		public virtual string GetDataInvalidMessage()
		{
			return SR.GetString("InvalidData");
		}

		public virtual void FillSceneGraph(SceneGraph scene)
		{
		}

		/// <summary>
		/// Filters and checks the data, raises ChartedDataInvalidException with the layer's
		/// message when it is not valid, else fills the scene within the given bounds.
		/// </summary>
		public void Render(SceneGraph scene, Rectangle bounds)
		{
			this.outerBounds = bounds;
			this.SetupDataFilter();
			this.ValidateDataForChart();
			if (!this.dataIsValid)
				throw new ChartedDataInvalidException(this.GetDataInvalidMessage());
			this.colorModel = this.core.GetColorModel(this.data);
			this.FillSceneGraph(scene);
		}
	}

	/// <summary>A layer that charts the numeric columns of the data, row by row.</summary>
	public abstract class ChartLayer : Layer
	{
		protected ChartLayer(IChartComponent component, ChartCore core) : base(component, core)
		{
		}

		public override void SetupDataFilter()
		{
			base.SetupDataFilter();
			if (this.data != null)
				this.data = this.data.NumericColumns();
		}

		/// <summary>Valid with at least one row and one numeric column.</summary>
		protected override void ValidateDataForChart()
		{
			this.dataIsValid = this.data != null && this.data.GetRowCount() > 0 && this.data.GetColumnCount() > 0;
		}
	}

	/// <summary>A layer that plots values against each other; it sees every column of the data.</summary>
	public abstract class XYChartLayer : Layer
	{
		protected XYChartLayer(IChartComponent component, ChartCore core) : base(component, core)
		{
		}

		protected override void ValidateDataForChart()
		{
			this.dataIsValid = this.data != null;
		}
	}
}
