/*
 * Extends the floating form layout by taking a strip at the bottom of the content area for the tab
 * bar. The bar area gets the rest.
 */
using DorleMex.Utils.Drawing;
using System.Drawing;
using DorleMex.XtraBars.ViewInfo;
using DorleMex.XtraBars.Forms;
using DorleMex.XtraBars.Objects;

namespace DorleMex.XtraBars.Controls {
	class FloatDockWindowControlFormViewInfo : FloatingBarControlFormViewInfo {
		public FloatDockWindowControlFormViewInfo(BarDrawParameters parameters, BarControlForm controlForm) : base(parameters) {
			this.controlForm = controlForm;
		}
		public override Size CalcMinSize()
		{
			Size result = base.CalcMinSize();
			if (ControlForm.TabBar == null) return result;
			// The minimum height grows by the tab bar's height, measured without a Graphics.
			result.Height += ControlForm.TabBar.ViewInfo.CalcSize(new ObjectElCalcSizeArgs(null)).Height;
			return result;
		}
		public new FloatDockWindowControlForm ControlForm { get { return base.ControlForm as FloatDockWindowControlForm; } }
		public override void CalcViewInfo(Graphics g, object sourceObject, Rectangle r) {
			base.CalcViewInfo(g, sourceObject, r);
			if(ControlForm.TabBar == null) return;
			ControlForm.TabBar.InitTabPages();
			r = ContentRect;
			Rectangle rTab = r;
			int tabHeight = ControlForm.TabBar.ViewInfo.CalcSize(new ObjectElCalcSizeArgs(g)).Height;
			if(tabHeight > 0) {
				// For example, content Y=20 and bottom 120 with tab height 24 put the tab strip at
				// Y=96, height 24, and the content height becomes 76. A tab bar taller than the
				// content clamps to the top, leaving the content height 0.
				rTab.Y = r.Bottom - tabHeight;
				if(rTab.Y < r.Y) rTab.Y = r.Y;
				rTab.Height = r.Bottom - rTab.Y;
				ControlForm.TabBar.BeginUpdate();
				ControlForm.TabBar.ElementRectangle = rTab;
				ControlForm.TabBar.EndUpdate();
				r.Height = rTab.Y - r.Y;
			}
			ContentRect = r;
			// BarRect shrinks with the content, so bars are not laid out under the tab strip.
			BarRect = r;
		}
	}
}
