/*
 * Sets up the bubble chart layer. It reads the bubble-chart appearance and keeps the XY base
 * class's data filter unchanged. It marks the data valid only when there is at least one row and
 * at least three numeric columns; otherwise the invalid-data message is the resource string SR_9.
 */
#region Using Directives


using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Core.Primitives;
using Infragistics.UltraChart.Core.Util;
using Infragistics.UltraChart.Shared.Styles;

#endregion // Using Directives

namespace Infragistics.UltraChart.Core.Layers
{
	#region BubbleLayer Class

	/// <summary>
	/// Summary description for BubbleLayer.
	/// </summary>
	public class BubbleLayer : XYChartLayer
	{
		#region Constructor

		public BubbleLayer( IChartComponent component, ChartCore core ) : base( component, core )
		{
		}

		#endregion // Constructor

		#region GetAppearance

		public override ChartAppearance GetAppearance()
		{
			return this.component.GetChartAppearance( ChartAppearanceTypes.BubbleChart );
		}

		#endregion // GetAppearance

		#region SetupDataFilter

		public override void SetupDataFilter()
		{
			base.SetupDataFilter();
		}

		#endregion // SetupDataFilter

		#region Internals

		/// <summary>
		/// dataIsValid is cleared first, so every early return and a loop that runs out of columns
		/// both leave the data invalid.
		/// </summary>
		protected override void ValidateDataForChart()
		{
			int numStatCols = 0;
			this.dataIsValid = false;

			// CHECK 1.  Ensure there is at least 1 row in the data.
			if ( this.data.GetRowCount() < 1 )
				return;

			// CHECK 2.  Check to ensure we have enough numeric stat columns.
			for ( int i = 0; i < this.data.GetColumnCount(); ++i )
			{
				if ( this.data.IsColumnNumeric( i ) )
				{
					++numStatCols;
					if ( numStatCols == 3 )
					{
						this.dataIsValid = true;
						return;
					}
				}
			}
		}

		public override string GetDataInvalidMessage()
		{
			return SR.GetString( "SR_9" );
		}

		#endregion // Internals
	}

	#endregion // BubbleLayer Class
}
