/*
 * Shows the quick-customization bar as a floating form that can't be dragged or sized, uses
 * submenu shadows, and adds two extra shadow strips along the owner rectangle its bar reports.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars;
using DorleMex.XtraBars.ViewInfo;
using DorleMex.XtraBars.Controls;
using DorleMex.Utils;
using DorleMex.Utils.Win;

namespace DorleMex.XtraBars.Forms {
	[ToolboxItem(false)]
	public class QuickCustomizationForm : FloatingBarControlForm {
		protected override bool CanDragged(MouseEventArgs e) { return false; }
		internal override bool HasShadow { get { return BarControl.Manager.SubmenuHasShadow; } }
		protected override bool CanSized { get { return false; } }
		internal new QuickCustomizationBarControl BarControl { get { return (QuickCustomizationBarControl)this.barControl; } }
		/// <summary>
		/// Field initializers run before the base constructor, so creating is true throughout it:
		/// sizing returns an empty size and view info is skipped until this form is fully built,
		/// after which the real size is computed.
		/// </summary>
		bool creating = true;
		internal QuickCustomizationForm(CustomBarControl aBarControl) : base(aBarControl) { this.creating = false; ClientSize = CalcSizeByWidth(-1); }
		protected override CustomViewInfo CreateViewInfo() { return new QuickCustomizationFormViewInfo(BarControl.Manager.DrawParameters); }
		protected override Size CalcSizeByWidth(int width) { if(this.creating) return new System.Drawing.Size(); return base.CalcSizeByWidth(width); }
		protected override void UpdateViewInfo() { if(this.creating) return; base.UpdateViewInfo(); }
		/// <summary>
		/// Clips a negative origin to zero and shrinks the size to match; (-5,10,30,20) becomes
		/// (0,10,25,20).
		/// </summary>
		protected Rectangle CheckRectangle(Rectangle r) { if(r.X < 0){ r.Width += r.X; r.X = 0; } if(r.Y < 0){ r.Height += r.Y; r.Y = 0; } return r; }
		protected override void UpdateShadows() {
			// Needs at least the two base shadows; their regions are cleared before the extra
			// strips are placed.
			if(this.shadows.Count < 2) return;
			foreach(Shadow sh in this.shadows) sh.Region = null;
			if(BarControl != null) {
				FormBarControl formBar = BarControl;
				if(formBar.OwnerRectangle.IsEmpty) return;
				int shadowSize = formBar.Manager.DrawParameters.FloatingShadowSize;
				// Two shadows are added when fewer than three exist, so slots 2 and 3 can be
				// addressed below.
				if(this.shadows.Count < 3) { this.shadows.Add(new Shadow(false, shadowSize, this)); this.shadows.Add(new Shadow(true, shadowSize, this)); }
				// Slot 2 is a strip right of the owner and slot 3 a strip under it, each offset by
				// the shadow size; owner (100,50,80,20) with size 4 gives (180,54,4,20) and
				// (104,70,76,4).
				Rectangle r = new Rectangle(formBar.OwnerRectangle.Right, formBar.OwnerRectangle.Top + shadowSize, shadowSize, formBar.OwnerRectangle.Height);
				(this.shadows[2] as Shadow).RealBounds = r;
				r = new Rectangle(formBar.OwnerRectangle.X + shadowSize, formBar.OwnerRectangle.Bottom, formBar.OwnerRectangle.Width - shadowSize, shadowSize);
				(this.shadows[3] as Shadow).RealBounds = r;
				Shadow.UpdateShadows(this.shadows, formBar.OwnerRectangle, shadowSize);
			}
		}
	}
}
