// Stand-in (not the vendor's code): the scene-graph primitives that part 027's layers create.

using System.Drawing;
using System.Drawing.Drawing2D;

using Infragistics.UltraChart.Shared.Styles;

namespace Infragistics.UltraChart.Core.Primitives
{
	/// <summary>A shape in the scene graph, with its colours and the data item it stands for.</summary>
	public abstract class Primitive
	{
		public Color fillColor = Color.Transparent;
		public Color drawColor = Color.Black;
		public int drawThickness = 1;
		public LineStyle lineStyle = new LineStyle();
		public int row = -1;
		public int column = -1;
		public bool hitMe;
		public object Value;

		public abstract void Render(Graphics g);

		protected Pen CreatePen()
		{
			Pen pen = new Pen(this.drawColor, this.drawThickness);
			pen.DashStyle = (DashStyle)this.lineStyle.DrawStyle;
			return pen;
		}
	}

	/// <summary>A rectangle, filled and outlined.</summary>
	public class Box : Primitive
	{
		public enum BoxOrientation
		{
			Vertical,
			Horizontal
		}

		public Rectangle rect;
		public BoxOrientation orientation;

		public Box(Point location, int width, int height)
		{
			this.rect = new Rectangle(location.X, location.Y, width, height);
		}

		public override void Render(Graphics g)
		{
			Rectangle r = Rectangle.FromLTRB(System.Math.Min(this.rect.Left, this.rect.Right), System.Math.Min(this.rect.Top, this.rect.Bottom),
				System.Math.Max(this.rect.Left, this.rect.Right), System.Math.Max(this.rect.Top, this.rect.Bottom));
			if (this.fillColor.A > 0)
				using (Brush brush = new SolidBrush(this.fillColor))
					g.FillRectangle(brush, r);
			if (this.drawThickness > 0 && this.drawColor.A > 0)
				using (Pen pen = this.CreatePen())
					g.DrawRectangle(pen, r);
		}
	}
}
