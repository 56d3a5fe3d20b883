/*
 * Hosts a bar as a submenu form that stays hidden until shown, can't be dragged, uses submenu
 * shadows and places two extra shadow strips beside the rectangle reported by a FormBarControl.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using DorleMex.XtraBars;
using DorleMex.XtraBars.Objects;
using DorleMex.XtraBars.ViewInfo;
using DorleMex.XtraBars.Controls;
using DorleMex.XtraBars.Painters;
using DorleMex.Utils.Win;
using DorleMex.Utils;

namespace DorleMex.XtraBars.Forms {
	[ToolboxItem(false)]
	public class SubMenuBarControlForm : BarControlForm {
		internal SubMenuBarControlForm(CustomBarControl aBarControl) : base(aBarControl) { this.Visible = false; }
		protected override bool IsNeedTitleBar { get { return true; } }
		protected virtual void CreateTitleBar() {
			if(!IsNeedTitleBar) return;{this.titleBar = new TitleBarEl(this.barControl.Manager);
			this.titleBar.CloseItemClick += new EventHandler(OnCloseItemClick);
			this.titleBar.Selected = true; UpdateTitleBar(); this.titleBar.Control = this;}
		}
		/// <summary>
		/// The activating link is redrawn on every move; the menu is closed and shadows rebuilt
		/// only while visible, and the base move handling is not run.
		/// </summary>
		protected override void OnMove(EventArgs e) {
			if(BarControl.Activator is BarItemLink) { BarItemLink link = BarControl.Activator as BarItemLink; link.Invalidate(); }
			if(!Visible) return; BarControl.CloseMenu(); CreateShadows();
		}
		protected override bool CanDragged(MouseEventArgs e) { return false; }
		internal override bool HasShadow { get { return BarControl.Manager.SubmenuHasShadow; } }
		/// <summary>
		/// A negative X or Y is moved to zero and the width or height reduced by the overflow, as
		/// in QuickCustomizationForm.
		/// </summary>
		protected Rectangle CheckRectangle(Rectangle r) { if(r.X < 0){ {r.Width += r.X; r.X = 0;} } if(r.Y < 0){ {r.Height += r.Y; r.Y = 0;} } return r; }
		protected override void UpdateShadows() {
			if(this.shadows.Count < 2) return;
			foreach(Shadow sh in this.shadows) sh.Region = null;
			// Extra strips are placed only for a FormBarControl with a non-empty owner rectangle;
			// with fewer than three shadows two more are added so slots 2 and 3 exist, right of
			// and below the owner, offset by the shadow size.
			if(BarControl is FormBarControl formBar) {
				if(formBar.OwnerRectangle.IsEmpty) return;
				int shadowSize = formBar.Manager.DrawParameters.FloatingShadowSize;
				if(this.shadows.Count < 3) { this.shadows.Add(new Shadow(false, shadowSize, this)); this.shadows.Add(new Shadow(true, shadowSize, this)); }
				Rectangle r = new Rectangle(formBar.OwnerRectangle.Right, formBar.OwnerRectangle.Top + shadowSize, shadowSize, formBar.OwnerRectangle.Height);
				(this.shadows[2] as Shadow).RealBounds = r;
				r = new Rectangle(formBar.OwnerRectangle.X + shadowSize, formBar.OwnerRectangle.Bottom, formBar.OwnerRectangle.Width - shadowSize, shadowSize);
				(this.shadows[3] as Shadow).RealBounds = r;
				Shadow.UpdateShadows(this.shadows, formBar.OwnerRectangle, shadowSize);
			}
		}
	}
}
