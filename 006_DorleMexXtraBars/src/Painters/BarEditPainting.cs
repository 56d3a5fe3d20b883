using System;
using System.Drawing;
using DorleMex.XtraEditors.Painters;
using DorleMex.XtraEditors.ViewInfo;

namespace DorleMex.XtraBars.Painters {
	/// <summary>
	/// Paints an editor from its view info alone, as an edit link shows its value.
	/// </summary>
	public static class BarEditPainting {
		public static void Paint(this PainterBaseEdit painter, Graphics g, BaseEditViewInfo info) {
			painter.PaintForeground(g, info);
		}
	}
}
