/*
 * Hosts a BarDockWindow inside a floating bar control and makes the window fill the control. The
 * constructor and SwitchDockWindow both detach the window from its old parent before adopting it.
 * SwitchDockWindow also points the floating form's tab bar at the new window and relays out. The
 * caption, float location and starting client size all come from the dock window. Dispose detaches
 * the window first, so it is not disposed along with this control's children.
 */
using DorleMex.Utils.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars.Forms;
using System.Drawing;
using System.ComponentModel;

namespace DorleMex.XtraBars.Controls {
	[ToolboxItem(false)]
	class FloatDockWindowBarControl : FloatFormBarControl {
		internal BarDockWindow dockWindow;
		internal FloatDockWindowBarControl(BarDockWindow dockWindow, BarManager ABarManager, Bar ABar, object linksSource)
			: base(ABarManager, ABar, linksSource) {
			this.dockWindow = dockWindow;
			DockWindow.ClearParent();
			DockWindow.Parent = this;
			DockWindow.Dock = DockStyle.Fill;
			DockWindow.Visible = true;
			this.Visible = true;
		}
		internal void SwitchDockWindow(BarDockWindow newDockWindow) {
			// Switching to the window already hosted does nothing.
			if(DockWindow == newDockWindow) return;
			// The old window is detached before the field is replaced, so it stops being a child
			// of this control.
			DockWindow.ClearParent();
			dockWindow = newDockWindow;
			// Gives the new window its back-reference to this control.
			this.DockWindow.barControl = this;
			this.DockWindow.ClearParent();
			this.DockWindow.Parent = this;
			this.DockWindow.Visible = true;
			this.DockWindow.Dock = DockStyle.Fill;
			this.DockWindow.Visible = true;
			((FloatDockWindowControlForm)Form).SwitchDockWindow(this.DockWindow);
			LayoutChanged();
		}
		protected override void Dispose(bool disposing) {
			if(disposing && DockWindow != null) DockWindow.ClearParent();
			base.Dispose(disposing);
		}
		public override string BarName {
			get { return DockWindow.DockCaption; }
		}
		private BarDockWindow DockWindow { get { return dockWindow; } }
		/// <summary>
		/// Never claims any key.
		/// </summary>
		internal override bool IsNeedKey(Keys key) {
			return false;
		}
		internal override Point FloatLocation {
			get {
				if(DockWindow != null) return DockWindow.FloatLocation;
				return Point.Empty;
			}
		}
		internal override void DoSetVisible(bool newVisible) {
			if(newVisible) {
				DockWindow.Visible = true;
				Visible = true;
			}
			base.DoSetVisible(newVisible);
		}
		protected override BarControlForm CreateBarControlForm() {
			FloatDockWindowControlForm form = new FloatDockWindowControlForm(this);
			// The form starts at the dock window's stored float size.
			form.ClientSize = dockWindow.FloatSize;
			return form;
		}
		internal override void CloseMenu(bool setHotTrack) {
			base.CloseMenu(setHotTrack);
		}
	}
}
