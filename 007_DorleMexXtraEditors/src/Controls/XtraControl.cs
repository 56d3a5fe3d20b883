/*
 * Lays out and paints owner-drawn controls and their editor buttons. Property setters and size or
 * enabled changes all lead to LayoutChanged, which runs LayoutChangedCore and then invalidates,
 * unless a BeginUpdates/EndUpdates bracket is open. When the bracket closes, the delayed layout
 * runs once. Painting fills the background with BackColor and leaves the rest to OwnerPaint.
 * XtraButton picks its flat or standard look when its handle is created.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.Utils;

namespace DorleMex.XtraEditors.Controls {
	/// <summary>
	/// Control that paints itself (OwnerPaint) and lays out its parts in LayoutChangedCore; its
	/// editor buttons take their colours, font and look from it through RefreshButtonProperties.
	/// </summary>
	[ToolboxItem(false)]
	public class XtraControl : Control {
		protected EditorButton button;
		BorderStyles border = BorderStyles.Default;
		XPThemeSupport xpThemeSupport = XPThemeSupport.Default;
		/// <summary>
		/// Counts the open BeginUpdates calls; while it is above zero, LayoutChanged does nothing.
		/// LayoutChanged also raises it around LayoutChangedCore, so a layout requested from inside
		/// the core is dropped instead of recursing.
		/// </summary>
		int updateCount = 0;
		public event QueryXPThemeSupportEventHandler QueryXPThemeSupport;
		public XtraControl() {
			SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer | ControlStyles.ResizeRedraw, true);
			button = new EditorButton();
			// InitializeComponent is virtual and runs here, before the body of a subclass
			// constructor. The bracket lets it and ResetUseXPPaint change settings with one layout
			// at the end.
			BeginUpdates();
			InitializeComponent();
			ResetUseXPPaint();
			EndUpdates();
		}
		protected virtual void InitializeComponent() { }
		[DefaultValue(BorderStyles.Default)]
		public BorderStyles Border {
			get { return border; }
			set {
				if(border == value) return;
				SetBorder(value);
				LayoutChanged();
			}
		}
		protected virtual void SetBorder(BorderStyles border) {
			this.border = border;
			button.BorderStyle = border;
		}
		[DefaultValue(XPThemeSupport.Default)]
		public XPThemeSupport XPThemeSupport {
			get { return xpThemeSupport; }
			set {
				if(xpThemeSupport == value) return;
				xpThemeSupport = value;
				ResetUseXPPaint();
				LayoutChanged();
			}
		}
		/// <summary>
		/// Decides from XPThemeSupport, and from the QueryXPThemeSupport handlers, whether the
		/// parts are drawn as native controls.
		/// </summary>
		protected virtual bool ResetUseXPPaint() {
			QueryXPThemeSupportEventArgs e = new QueryXPThemeSupportEventArgs(xpThemeSupport != XPThemeSupport.Disabled);
			if(QueryXPThemeSupport != null) QueryXPThemeSupport(this, e);
			button.UseXPPaint = e.XPThemeSupport;
			return e.XPThemeSupport;
		}
		protected bool Selectable {
			get { return GetStyle(ControlStyles.Selectable); }
			set { SetStyle(ControlStyles.Selectable, value); }
		}
		public void BeginUpdates() { updateCount++; }
		/// <summary>
		/// The count never drops below zero, so an unmatched EndUpdates still lays out. Example:
		/// Begin, Begin, End leaves 1 and no layout; the next End reaches 0 and lays out once.
		/// </summary>
		public void EndUpdates() {
			if(updateCount > 0) updateCount--;
			if(updateCount == 0) LayoutChanged();
		}
		protected void LayoutChanged() {
			if(updateCount > 0) return;
			updateCount++;
			try {
				LayoutChangedCore();
			}
			finally {
				updateCount--;
			}
			Invalidate();
		}
		protected virtual void LayoutChangedCore() { }
		protected void RefreshButtonProperties(EditorButton b) {
			if(b == null) return;
			b.BeginUpdates();
			b.UseXPPaint = button.UseXPPaint;
			b.BackColor = SystemColors.Control;
			b.ForeColor = ForeColor;
			b.Font = Font;
			b.Enabled = Enabled;
			// The button always gets the system control colour as BackColor, not this control's
			// BackColor.
			b.SetRealBorderStyle(new Borders(border == BorderStyles.Default ? BorderStyles.Style3D : border));
			b.EndUpdates();
		}
		protected override void OnResize(EventArgs e) {
			base.OnResize(e);
			LayoutChanged();
		}
		protected override void OnEnabledChanged(EventArgs e) {
			base.OnEnabledChanged(e);
			LayoutChanged();
		}
		protected override void OnPaint(PaintEventArgs e) {
			DorleMex.Utils.Paint.XPaint.Graphics.BeginPaint(e.Graphics);
			try {
				DorleMex.Utils.Paint.XPaint.Graphics.FillRectangle(e.Graphics, DorleMex.Utils.Drawing.BrushSetCollection.GetItem(BackColor).Normal.Brush, ClientRectangle);
				OwnerPaint(e);
			}
			finally {
				DorleMex.Utils.Paint.XPaint.Graphics.EndPaint(e.Graphics);
			}
		}
		/// <summary>
		/// Left empty because OnPaint fills the whole client area; erasing here too would draw the
		/// background twice.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs e) { }
		protected virtual void OwnerPaint(PaintEventArgs e) { }
	}

	/// <summary>
	/// Push button of the popups; it is drawn as a system button unless the QueryXPThemeSupport
	/// handlers refuse.
	/// </summary>
	[ToolboxItem(false)]
	public class XtraButton : Button {
		public event QueryXPThemeSupportEventHandler QueryXPThemeSupport;
		public Size GetDefaultSize() { return new Size(75, 23); }
		protected override void OnHandleCreated(EventArgs e) {
			base.OnHandleCreated(e);
			QueryXPThemeSupportEventArgs args = new QueryXPThemeSupportEventArgs(true);
			if(QueryXPThemeSupport != null) QueryXPThemeSupport(this, args);
			// This is read only at handle creation, so a handler added later takes effect only if
			// the handle is created again.
			FlatStyle = args.XPThemeSupport ? FlatStyle.Standard : FlatStyle.Flat;
		}
	}
}
