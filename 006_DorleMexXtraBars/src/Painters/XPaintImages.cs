using System;
using System.Drawing;
using DorleMex.Utils.Paint;

namespace DorleMex.XtraBars.Painters {
	/// <summary>
	/// The form of XPaint.DrawImage the bar painters call, with the unit of the source rectangle.
	/// </summary>
	public static class XPaintImages {
		public static void DrawImage(this XPaint paint, Graphics g, Image image, int x, int y, Rectangle source, GraphicsUnit unit) {
			if(unit == GraphicsUnit.Pixel) {
				paint.DrawImage(g, image, x, y, source);
				return;
			}
			g.DrawImage(image, x, y, source, unit);
		}
	}
}
