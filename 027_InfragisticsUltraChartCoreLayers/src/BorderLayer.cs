/*
 * Draws a border around the layer's outer bounds. It reads the chart-area appearance as a border
 * appearance. When the thickness is positive, it adds one unfilled box in the border's colour,
 * thickness and dash style to the scene, after the base layer's content.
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
	/// <summary>
	/// Summary description for BorderLayer.
	/// </summary>
	public class BorderLayer : Layer
	{
		#region Constructor

		public BorderLayer(IChartComponent component, ChartCore core)
			: base(component, core)
		{
		}

		#endregion // Constructor

		#region GetAppearance

		public override ChartAppearance GetAppearance()
		{
			return component.GetChartAppearance(ChartAppearanceTypes.ChartArea);
		}

		#endregion // GetAppearance

		#region FillSceneGraph

		public override void FillSceneGraph(SceneGraph scene)
		{
			base.FillSceneGraph(scene);

			// The cast assumes the chart-area appearance is a BorderAppearance; any other type
			// throws an invalid cast exception.
			BorderAppearance border = (BorderAppearance)this.GetAppearance();
			if (border.Thickness <= 0) return;
			int delta = border.Thickness/2;
			// The box is inset by half the thickness and shrunk by the full thickness. For
			// thickness 4 in a 100-wide area, that gives an inset of 2 and a width of 96. Integer
			// division makes thickness 3 give an inset of 1 and a width of 97.
			Box box = new Box(new Point(this.outerBounds.X+delta, this.outerBounds.Y+delta), this.outerBounds.Width-border.Thickness, this.outerBounds.Height-border.Thickness);
			box.fillColor = System.Drawing.Color.Transparent;
			box.drawColor = border.Color;
			box.drawThickness = border.Thickness;
			box.lineStyle = new Infragistics.UltraChart.Shared.Styles.LineStyle();
			box.lineStyle.DrawStyle = border.DrawStyle;
			scene.Add( box );
		}

		#endregion // FillSceneGraph
	}
}
