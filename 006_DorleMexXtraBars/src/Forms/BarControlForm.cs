/*
 * Hosts a bar control in a floating form, sizes the form around it and draws the frame through a
 * view info and a painter. The form's size comes from the bar: CalcSizeByWidth asks the bar for
 * its size and CalcFormSize adds the frame, while LayoutChanged strips the frame from the current
 * client size, asks the bar again and places it in the computed BarRect. Edge sizing with the
 * mouse, double-click dock switching and drop shadows are handled here. Subclasses turn on the
 * title bar, sizing and extra shadow layout through the virtual flags.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using DorleMex.XtraBars;
using DorleMex.XtraBars.ViewInfo;
using System.Collections;
using DorleMex.XtraBars.Objects;
using DorleMex.XtraBars.Controls;
using DorleMex.XtraBars.Painters;
using DorleMex.XtraEditors;
using DorleMex.Utils;
using DorleMex.Utils.Win;

namespace DorleMex.XtraBars.Forms {
	[ToolboxItem(false)]
	public class BarControlForm : CustomFloatingForm, IBarObject {
		protected TitleBarEl titleBar;
		protected CustomBarControl barControl;
		protected CustomViewInfo viewInfo;
		protected CustomPainter painter;
		Point lastCursorPos;
		protected SizingModeEnum sizingMode;
		/// <summary>
		/// creatingHandle mutes OnResize while the handle is created; internalSizing stops
		/// LayoutChanged from re-entering through OnResize; canDispose and destroying govern
		/// Dispose.
		/// </summary>
		bool creatingHandle, internalSizing, canDispose, destroying;
		MouseButtons lastMouseButtons;
		/// <summary>
		/// Anchor points passed to BarManager.CalcLocation on resize; while bottomLocation.X equals
		/// zeroPoint.X they are treated as unset.
		/// </summary>
		internal Point bottomLocation, topLocation;
		protected ArrayList shadows;

		internal BarControlForm(CustomBarControl aBarControl) {
			this.shadows = new ArrayList();
			SetStyle(ControlStyles.ResizeRedraw, true);
			this.destroying = false;
			this.lastMouseButtons = MouseButtons.None;
			this.bottomLocation = this.topLocation = BarManager.zeroPoint;
			this.canDispose = true; this.internalSizing = this.creatingHandle = false; this.barControl = aBarControl;
			this.viewInfo = CreateViewInfo(); ((BarControlFormViewInfo)this.viewInfo).controlForm = this;
			this.painter = new BarControlFormPainter(); this.sizingMode = SizingModeEnum.None; this.titleBar = null;
			CreateTitleBar(); this.barControl.Parent = this;
			this.barControl.Dock = DockStyle.None; this.barControl.Visible = true; this.lastCursorPos = Point.Empty;
			this.SizeGripStyle = SizeGripStyle.Hide; this.StartPosition = FormStartPosition.Manual;
			this.MinimumSize = new System.Drawing.Size(); this.MaximizeBox = false; this.Visible = false;
			// The handle is created under the creatingHandle flag so the resize it triggers skips
			// layout; only afterwards is the first size computed, with -1 as the width.
			this.creatingHandle = true; try { CreateHandle(); } finally { this.creatingHandle = false; }
			ClientSize = CalcSizeByWidth(-1);
		}
		protected void OnCloseItemClick(object sender, EventArgs e) { HideDockableObject(); }
		protected virtual bool IsNeedTitleBar { get { return false; } }
		protected virtual void CreateTitleBar() {
			if(!IsNeedTitleBar) return;{this.titleBar = new TitleBarEl(barControl.Manager);
			this.titleBar.CloseItemClick += new EventHandler(OnCloseItemClick);
			this.titleBar.Selected = true; UpdateTitleBar(); this.titleBar.Control = this;}
		}
		protected virtual void UpdateTitleBar() { }
		protected virtual void SwitchDockStyle() { if(BarControl.Bar != null) BarControl.Bar.SwitchDockStyle(); }
		protected virtual void HideDockableObject() { if(BarControl != null && BarControl.Bar != null) BarControl.Bar.Visible = false; }
		internal virtual void DoUpdate() { CreateShadows(); foreach(Shadow sh in shadows) sh.Update(); Update(); }

		public virtual TitleBarEl TitleBar { get { return this.titleBar; } }
		public virtual bool ShowTitleBar { get { return false; } }
		internal bool Destroying { get { return this.destroying; } }
		internal virtual bool CanDispose { get { return this.canDispose; } set { this.canDispose = value; } }
		bool IBarObject.IsBarObject { get { return true; } }
		BarManager IBarObject.Manager { get { if(BarControl == null) return null; return BarControl.Manager; } }
		bool IBarObject.CloseMenuOnClick(Point p) { return false; }
		internal CustomViewInfo ViewInfo { get { return this.viewInfo; } }
		protected SizingModeEnum SizingMode {
			get { return this.sizingMode; }
			set {
				if(this.sizingMode == value) return; this.sizingMode = value;
				if(SizingMode != SizingModeEnum.None) this.Capture = true;
				// SizingCursors is indexed by the enum value, so its order must match
				// SizingModeEnum; capture is taken when sizing starts so moves outside the form
				// still arrive.
				Cursor.Current = SizingCursors[(int)this.sizingMode];
			}
		}
		protected override void OnCreateControl() { bool flag = HasShadow; base.OnCreateControl(); }
		protected override void DraggingChanged() { if(BarControl != null && BarControl.Bar != null) BarControl.Bar.IsDragging = IsFormDragging; }
		protected override void UpdateZOrder(IntPtr after) { base.UpdateZOrder(after); CreateShadows(); }
		internal void CreateShadowsInternal(bool reShow) { if(reShow) Shadow.HideShadows(this.shadows); CreateShadows(); }
		protected virtual void CreateShadows() {
			// Shadows are hidden instead of built while the form is hidden or empty, shadows are
			// off, or the manager is customizing.
			if(!HasShadow || !Visible || Bounds.IsEmpty || BarControl.Manager.IsCustomizing) { Shadow.HideShadows(this.shadows); return; }
			int size = BarControl.Manager.DrawParameters.FloatingShadowSize;
			Shadow.CreateShadows(this.shadows, size, true, this, Rectangle.Empty); UpdateShadows();
		}
		protected virtual void UpdateShadows() { }
		protected virtual void CalcFormSize(ref Size res, bool bAdd) {
			Size sz = ((BarControlFormViewInfo)this.viewInfo).CalcMinSize();
			// Adds or subtracts the view info's minimum size to convert between bar size and form
			// client size; a 100x40 bar with a 6x20 minimum gives 106x60, and subtracting turns it
			// back.
			int mul = bAdd ? 1 : -1; res.Width += mul * sz.Width; res.Height += mul * sz.Height;
		}
		protected virtual Size CalcSizeByHeight(int width, int heightDelta) { return new System.Drawing.Size(); }
		protected virtual Size CalcSizeByWidth(int width) { Size sz = BarControl.CalcSize(width); CalcFormSize(ref sz, true); return sz; }
		internal CustomBarControl BarControl { get { return this.barControl; } }
		internal virtual bool HasShadow { get { return BarControl.Manager.FloatingBarHasShadow; } }
		protected virtual CustomViewInfo CreateViewInfo() { return new BarControlFormViewInfo(BarControl.Manager.DrawParameters, this); }
		protected virtual bool CanSized { get { return false; } }
		protected override void OnPaint(PaintEventArgs e) {
			// View info is computed on demand when it isn't ready yet.
			if(!this.viewInfo.IsReady) UpdateViewInfo();
			bool needHideCursor = BarManager.NeedHideCursor(this);
			if(needHideCursor) Cursor.Hide();
			this.painter.Draw(e, this.viewInfo, null);
			if(needHideCursor) Cursor.Show();
		}
		protected override void Dispose(bool disposing) {
			if(disposing) {
				// When disposal isn't allowed the form survives and is parked at zeroPoint with
				// zero size; destroying is set first so LayoutChanged and OnMouseUp bail out
				// during teardown.
				if(CanDispose) {
					this.destroying = true; if(this.titleBar != null) { this.titleBar.CloseItemClick -= new EventHandler(OnCloseItemClick); this.titleBar.Dispose(); }
					this.titleBar = null; Shadow.DestroyShadows(this.shadows); base.Dispose(disposing);
				} else { Location = BarManager.zeroPoint; Size = new System.Drawing.Size(0, 0); }
			} else base.Dispose(disposing);
		}
		protected override void OnMove(EventArgs e) { if(Visible) BarControl.CloseMenus(); else BarControl.CloseMenu(); UpdateZOrder(IntPtr.Zero); CreateShadows(); }
		protected override void OnVisibleChanged(EventArgs e) { base.OnVisibleChanged(e); CreateShadows(); }

		internal bool IsOpenedDown { get {
			// Counts as opened down when both anchors share a Y or the form sits at the top
			// anchor.
			if(this.topLocation.Y == this.bottomLocation.Y) return true;
			if(Location.Y == this.topLocation.Y) return true;
			return false;
		} }

		protected override void OnResize(EventArgs e) {
			base.OnResize(e);
			if(this.creatingHandle) return;
			if(!this.internalSizing) LayoutChanged();
			if(this.bottomLocation.X != BarManager.zeroPoint.X) {
				Point newPoint = BarManager.CalcLocation(this.bottomLocation, this.topLocation, Size, BarControl.Manager.DrawParameters.FloatingShadowSize);
				Location = newPoint;
			}
			CreateShadows();
		}
		protected virtual void UpdateViewInfo() { this.viewInfo.CalcViewInfo(null, this, ClientRectangle); BarControl.Bounds = ((BarControlFormViewInfo)this.viewInfo).BarRect; }
		internal virtual void UpdateSize() { ClientSize = CalcSizeByWidth(-2); UpdateViewInfo(); Invalidate(); }
		internal virtual void LayoutChanged() {
			if(Destroying) return;
			// Strips the frame from the current client size, asks the bar for the size it accepts
			// at that width, then applies it with internalSizing set so the resulting OnResize
			// doesn't loop back here.
			Size newCS = ClientSize; CalcFormSize(ref newCS, false);
			this.internalSizing = true;
			try { ClientSize = CalcSizeByWidth(newCS.Width); } finally { this.internalSizing = false; }
			UpdateViewInfo(); Invalidate(); CreateShadows();
		}
		protected SizingModeEnum CheckCanSize(Point p) {
			SizingModeEnum m = SizingModeEnum.None;
			if(!CanSized) return m;
			// Checks run top, bottom, left, right and each later hit overwrites the earlier one,
			// so near a corner the horizontal mode wins; a point 2 px right of the left edge and 1
			// px below the top yields Left.
			if(Math.Abs(p.Y - Bounds.Y) < 4) m = SizingModeEnum.Top;
			if(Math.Abs(p.Y - Bounds.Bottom) < 4) m = SizingModeEnum.Bottom;
			if(Math.Abs(p.X - Bounds.X) < 4) m = SizingModeEnum.Left;
			if(Math.Abs(p.X - Bounds.Right) < 4) m = SizingModeEnum.Right;
			return m;
		}
		protected override void OnDoubleClick(EventArgs e) {
			Point pos = PointToClient(Control.MousePosition);
			// DoubleClick carries no button, so one is rebuilt from the last button seen in mouse
			// down or up; a left double-click the bar doesn't claim switches the dock style.
			MouseEventArgs newE = new MouseEventArgs(this.lastMouseButtons, 2, pos.X, pos.Y, 0);
			if(!BarControl.IsRequiredMouseDown(newE) && newE.Button == MouseButtons.Left) { SwitchDockStyle(); return; }
			base.OnDoubleClick(e);
		}
		protected virtual void SetFormBounds(Rectangle newBounds) { Bounds = newBounds; Update(); }
		protected override void OnMouseDown(MouseEventArgs e) {
			// Repeated clicks are left to OnDoubleClick; a left press inside the edge band starts
			// sizing and isn't passed on, so it won't also start a drag.
			this.lastMouseButtons = e.Button; if(e.Clicks > 1) return;
			if(!BarControl.IsRequiredMouseDown(e) && e.Button == MouseButtons.Left) {
				if(e.Clicks > 1) { if(BarControl.Bar != null) BarControl.Bar.SwitchDockStyle(); return; }
				SizingModeEnum m = CheckCanSize(Control.MousePosition);
				if(m != SizingModeEnum.None) { this.lastCursorPos = Control.MousePosition; SizingMode = m; return; }
			}
			base.OnMouseDown(e);
		}
		protected override void OnMouseMove(MouseEventArgs e) {
			if(SizingMode != SizingModeEnum.None) {
				if(this.lastCursorPos != Control.MousePosition) {
					// Moves the dragged edge to the cursor, converts to client size, lets the bar
					// pick its accepted size by width or height, and for Left or Top shifts the
					// result so the opposite edge stays put. For Bounds (100,100,200,50) dragged
					// left to x=80 the width becomes 220; if the bar settles on 210 the rect is
					// moved by -10 to x=90, keeping the right edge at 300.
					Rectangle r = Bounds;
					if(SizingMode == SizingModeEnum.Right) r.Width = Control.MousePosition.X - r.X;
					if(SizingMode == SizingModeEnum.Left) r.Width = r.Right - Control.MousePosition.X;
					if(SizingMode == SizingModeEnum.Top) r.Height = r.Bottom - Control.MousePosition.Y;
					if(SizingMode == SizingModeEnum.Bottom) r.Height = Control.MousePosition.Y - r.Y;
					this.lastCursorPos = Control.MousePosition;
					{Size clientSize = r.Size; CalcFormSize(ref clientSize, false);
					Size s;
					if(SizingMode == SizingModeEnum.Right || SizingMode == SizingModeEnum.Left) s = CalcSizeByWidth(clientSize.Width);
					else s = CalcSizeByHeight(clientSize.Width, r.Height - Bounds.Height);
					r.Size = s; if(s != Bounds.Size) {
					if(SizingMode == SizingModeEnum.Left) r.Offset(Bounds.Right - r.Right, 0);
					if(SizingMode == SizingModeEnum.Top) r.Offset(0, Bounds.Bottom - r.Bottom);
					SetFormBounds(r); }}
				}
				return;
			}
			SizingModeEnum m2 = CheckCanSize(Control.MousePosition);
			// When not sizing, hovering an edge band only changes the cursor, unless the form is
			// being dragged.
			if(m2 != SizingModeEnum.None && !IsFormDragging) { Cursor.Current = SizingCursors[(int)m2]; return; }
			base.OnMouseMove(e);
		}
		protected override void OnMouseUp(MouseEventArgs e) {
			if(Destroying) return; this.lastMouseButtons = e.Button;
			// Releasing ends sizing and swallows the event so the base drag handling doesn't see
			// it.
			if(SizingMode != SizingModeEnum.None) { SizingMode = SizingModeEnum.None; return; }
			base.OnMouseUp(e);
		}
		protected override void OnLostCapture() { SizingMode = SizingModeEnum.None; base.OnLostCapture(); }
		protected enum SizingModeEnum { None, Left, Top, Right, Bottom }
		static Cursor[] SizingCursors = new Cursor[] { Cursors.Default, Cursors.SizeWE, Cursors.SizeNS, Cursors.SizeWE, Cursors.SizeNS };
	}
}
