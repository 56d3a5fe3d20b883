/*
 * Draws the usual floating frame through the base painter, then the tab bar over it. The cast
 * requires FloatDockWindowControlFormViewInfo.
 */
using DorleMex.Utils.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars;
using DorleMex.Utils;
using DorleMex.XtraBars.ViewInfo;
using DorleMex.XtraBars.Painters;

namespace DorleMex.XtraBars.Controls {
	public class FloatDockWindowControlFormPainter : FloatingBarControlFormPainter {
		public override void Draw(PaintEventArgs e, CustomViewInfo info, object sourceInfo) {
			base.Draw(e, info, sourceInfo);
			FloatDockWindowControlFormViewInfo vi = (FloatDockWindowControlFormViewInfo)info;
			vi.ControlForm.TabBar.DoDraw(e);
		}
	}
}
