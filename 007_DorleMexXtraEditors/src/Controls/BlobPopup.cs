/*
 * Shows a popup form with a picture area on top and a lower strip that holds OK and Cancel, plus a
 * size grip when the popup is sizeable. BlobDecorator creates the buttons before the base form
 * sets its first size. It recomputes the picture, grip and button rectangles in LayoutChanged on
 * each resize, then paints the borders, a separator, the strip and the picture area from those
 * rectangles. BlobPopup adds mouse handling on top of that layout: it hit-tests the grip, resizes
 * while the grip is dragged and switches the cursor. OK, Cancel and Escape close the popup through
 * RaiseCloseUp, and shadows stay off while sizing and are rebuilt on mouse up.
 */
#region Using directives

using System;
using System.Drawing;
using System.Windows.Forms;

using DorleMex.Utils;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors.ViewInfo;
using P=DorleMex.XtraEditors.Persistent;

#endregion

namespace DorleMex.XtraEditors.Controls {
	#region BlobDecorator
	public class BlobDecorator : PopupBaseControl {
		/// <summary>
		/// Client-coordinate rectangles set only by LayoutChanged; sizeGripRect is Rectangle.Empty
		/// when the popup is not sizeable.
		/// </summary>
		Rectangle sizeGripRect, imageRect;
		/// <summary>
		/// Lower bound that grip dragging clamps the popup size to.
		/// </summary>
		Size minSize;

		protected XtraButton btnOk, btnCancel;

		protected BlobDecorator(PopupBase be) : base(be) {
			
		}

		/// <summary>
		/// OK is disabled again on every opening, whatever state it was left in.
		/// </summary>
		public override void ShowPopup() {
			base.ShowPopup();
			btnOk.Enabled = false;
		}

		protected override Rectangle DrawBorder(Graphics g) {
			Rectangle r = base.DrawBorder(g);
			// A BorderWidth-high band whose top edge runs along the picture area's bottom, so only
			// its Top side is drawn as the separator line.
			Rectangle br = new Rectangle(r.Left, imageRect.Bottom, r.Width, BorderWidth);
			switch(Properties.PopupBorderStyle) {
				case PopupBorderStyles.Simple:
					ControlPaint.DrawBorder3D(g, br, Border3DStyle.Raised, Border3DSide.Top);
					break;
				case PopupBorderStyles.Sunken:
					ControlPaint.DrawBorder3D(g, br, Border3DStyle.Sunken, Border3DSide.Top);
					break;
				case PopupBorderStyles.Flat:
					ControlPaint.DrawBorder3D(g, br, Border3DStyle.Flat, Border3DSide.Top);
					break;
				case PopupBorderStyles.Fixed3D:
					ControlPaint.DrawBorder3D(g, br, Border3DStyle.Raised, Border3DSide.Top);
					// Moving down 2 px puts a sunken line under the raised one, giving a double
					// groove like the Fixed3D outer border.
					br.Offset(0, 2);
					ControlPaint.DrawBorder3D(g, br, Border3DStyle.Sunken, Border3DSide.Top);
					break;
				default:
					ControlPaint.DrawBorder3D(g, br, Border3DStyle.Flat, Border3DSide.Top);
					break;
			}
			return r;
		}

		protected override void OnPaint(PaintEventArgs e) {
			Graphics g = e.Graphics;
			AppearanceObject app = Properties.Style;
			XPaint.Graphics.BeginPaint(g);
			try {
				DrawBorder(g);
				// Strip area below the picture. For example, with BorderWidth 2, a 200x200 client
				// and 23 px buttons, imageRect ends at 165, so the region is (2,167,196,31) and
				// reaches the inner bottom at 198.
				Region r = new Region(new Rectangle(BorderWidth, imageRect.Bottom + BorderWidth, ClientSize.Width - 2 * BorderWidth, ClientSize.Height - imageRect.Height - 3 * BorderWidth));
				// The buttons lie inside the region, so Xor cuts them out and the fill does not
				// paint over them.
				r.Xor(btnOk.Bounds);
				r.Xor(btnCancel.Bounds);
				XPaint.Graphics.FillRegion(g, SystemBrushes.Control, r);
				ControlPaint.DrawSizeGrip(g, SystemColors.Control, sizeGripRect);

				PaintImageRect(g);
			} finally {
			    XPaint.Graphics.EndPaint(g);
			}
		}
		/// <summary>
		/// Left empty because OnPaint itself paints the border, strip and picture area.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs e) {
		}

		/// <summary>
		/// The base version only fills the picture area with the window color; subclasses override
		/// this to draw the content.
		/// </summary>
		protected virtual void PaintImageRect(Graphics g) {
			XPaint.Graphics.FillRectangle(g, SystemBrushes.Window, ImageRect);
		}

		protected P.PersistentBlobEdit Properties {
			get { return editor.Properties as P.PersistentBlobEdit; }
		}
		protected Rectangle ImageRect { get { return imageRect; } }
		protected Rectangle SizeGripRect { get { return sizeGripRect; } }

		protected Size MinSize { get { return minSize; } }

		/// <summary>
		/// Measures with the popup's style font and truncates the result to whole pixels.
		/// </summary>
		protected Size TextSize(string s) {
			Graphics g = CreateGraphics();
			SizeF sizef = Properties.Style.CalcTextSize(g, s, 0);
			g.Dispose();
			return new Size((int)sizef.Width, (int)sizef.Height);
		}

		/// <summary>
		/// Re-entry guard: a LayoutChanged call that arrives while one is running returns at once.
		/// </summary>
		protected bool layoutChangedInProgress = false;
		/// <summary>
		/// The buttons exist before the base sets the first size, since every resize lays them
		/// out.
		/// </summary>
		protected override void InitializeComponent() {
			if(editor == null) return;
			InitButtons();
			base.InitializeComponent();
		}
		/// <summary>
		/// The picture area fills the popup above a strip that holds OK and Cancel at its right
		/// and, for a sizeable popup, the size grip in its corner.
		/// </summary>
		protected virtual void LayoutChanged() {
			// Before InitButtons has run there is nothing to place.
			if(layoutChangedInProgress || btnOk == null || btnCancel == null) return;
			layoutChangedInProgress = true;
			try {
				Rectangle client = Rectangle.Inflate(ClientRectangle, -BorderWidth, -BorderWidth);
				Size bs = btnOk.GetDefaultSize();
				int stripHeight = bs.Height + 8;
				// Wide enough for both buttons plus 36 px of gaps, and tall enough for the strip,
				// a 40 px picture and three borders; with 75x23 buttons and BorderWidth 2 this is
				// 190x77.
				minSize = new Size(bs.Width * 2 + 36 + 2 * BorderWidth, stripHeight + 40 + 3 * BorderWidth);
				// Math.Max keeps the height non-negative when the popup is shorter than the strip.
				imageRect = new Rectangle(client.Left, client.Top, client.Width, Math.Max(0, client.Height - stripHeight - BorderWidth));
				// Centers the buttons vertically in the strip: (31 - 23) / 2 = 4 px below its top.
				int top = imageRect.Bottom + BorderWidth + (stripHeight - bs.Height) / 2;
				int gripSize = SystemInformation.VerticalScrollBarWidth;
				sizeGripRect = Properties.Sizeable ? new Rectangle(client.Right - gripSize, client.Bottom - gripSize, gripSize, gripSize) : Rectangle.Empty;
				// Cancel is right-aligned, leaving the grip width plus 4 px free even when no grip
				// is shown.
				btnCancel.Bounds = new Rectangle(client.Right - gripSize - 4 - bs.Width, top, bs.Width, bs.Height);
				btnOk.Bounds = new Rectangle(btnCancel.Left - 6 - bs.Width, top, bs.Width, bs.Height);
			}
			finally {
				layoutChangedInProgress = false;
			}
			// Runs after the guard is cleared so the repaint uses the new rectangles.
			Invalidate();
		}
		protected virtual void OnButtonsQueryXPThemeSupport(object sender, QueryXPThemeSupportEventArgs e) {
			if(editor != null) e.XPThemeSupport = editor.Properties.RaiseQueryXPThemeSupport();
		}

		/// <summary>
		/// AutoSize is off so the bounds set by LayoutChanged stay as set; until then each button
		/// sits at the origin with its default size.
		/// </summary>
		void InitButtons() {
			btnOk = new XtraButton();
			btnOk.AutoSize = false;
			btnOk.Text = "OK";
			btnOk.Enabled = false;
			btnOk.QueryXPThemeSupport += new QueryXPThemeSupportEventHandler(OnButtonsQueryXPThemeSupport);
			btnOk.Bounds = new Rectangle(Point.Empty, btnOk.GetDefaultSize());
			btnCancel = new XtraButton();
			btnCancel.AutoSize = false;
			btnCancel.Text = "Cancel";
			btnCancel.QueryXPThemeSupport += new QueryXPThemeSupportEventHandler(OnButtonsQueryXPThemeSupport);
			btnCancel.Bounds = new Rectangle(Point.Empty, btnCancel.GetDefaultSize());

			Controls.Add(btnOk);
			Controls.Add(btnCancel);
		}
	}
	#endregion
	#region BlobPopup
	public partial class BlobPopup : BlobDecorator {
		/// <summary>
		/// Which region a mouse press hit and where, in client coordinates.
		/// </summary>
		protected struct MouseHitInfo {
			public BlobHitTest hitTest;
			public Point hitPoint;
			public MouseHitInfo(BlobHitTest iht) {
				hitTest = iht;
				hitPoint = Point.Empty;
			}
			public void Clear() {
				hitTest = BlobHitTest.None;
				hitPoint = Point.Empty;
			}
		}
		protected enum BlobHitTest {
			None = -1,
				SizeGrip = 0,
				Image = 1
		}

		/// <summary>
		/// Region under the pointer at the last move, used to tell when the cursor must change.
		/// </summary>
		BlobHitTest mouseOwner; 
		protected MouseHitInfo mouseDownInfo;
		/// <summary>
		/// Popup size when a grip drag began; while empty, IsClientSizing is false.
		/// </summary>
		Size sizeBefore;

		protected BlobPopup(PopupBase be) : base(be) {}

		protected override void Dispose(bool disposing) {
			base.Dispose (disposing);
			if(disposing) {
				disposing = true;
				btnOk.Click -= new EventHandler(OnClickOk);
				btnCancel.Click -= new EventHandler(OnClickCancel);
				Properties.iChanged -= new PropertiesChangedEventHandler(PropertiesChanged);
			}
		}

		protected override void OnMouseMove(MouseEventArgs e) {
			base.OnMouseMove (e);
			Point pt = new Point(e.X, e.Y);
			BlobHitTest ht = MouseHitTest(pt);
			if(mouseDownInfo.hitTest == BlobHitTest.SizeGrip) {
				// The new size is the start size plus the pointer's travel since the press: from
				// 200x200 with a press at (190,190) and the pointer now at (220,170), the result
				// is 230x180, then clamped to MinSize.
				Size newSize = new Size(sizeBefore.Width + pt.X - mouseDownInfo.hitPoint.X, sizeBefore.Height + pt.Y - mouseDownInfo.hitPoint.Y);
				if(newSize.Width < MinSize.Width) newSize.Width = MinSize.Width;
				if(newSize.Height < MinSize.Height) newSize.Height = MinSize.Height;
				this.Size = newSize;
			} 
			if(mouseOwner != ht) OnChangeMouseFocus(ht);
		}

		protected override void OnMouseUp(MouseEventArgs e) {
			base.OnMouseUp (e);
			// Read before Clear, which resets the fields IsClientSizing depends on.
			bool isCs = IsClientSizing;
			mouseDownInfo.Clear();
			sizeBefore = Size.Empty;
			if(isCs) {
				// Shadows were suppressed during sizing, so they are rebuilt for the final size.
				DestroyShadows();
				UpdateShadows();
			}
		}

		protected override void OnMouseLeave(EventArgs e) {
			base.OnMouseLeave (e);
			OnChangeMouseFocus(BlobHitTest.None);
		}

		/// <summary>
		/// Only Escape is handled, and it closes the popup without applying.
		/// </summary>
		protected override void OnKeyDown(KeyEventArgs e) {
			e.Handled = false;
			if(e.KeyCode == Keys.Escape) {
				e.Handled = true;
				OnClickCancel(this, e);
			}
		}

		protected override void OnResize(EventArgs e) {
			base.OnResize (e);
			if(editor != null) {
				// The base OnResize has already updated the shadows; this call re-lays out the
				// popup for the new size and refreshes the shadows again afterwards.
				LayoutChanged();
				this.UpdateShadows();
			}
		}

		protected virtual BlobHitTest MouseHitTest(Point pt) {
			// The grip is tested first, so it wins if it overlaps the picture area.
			if(SizeGripRect.Contains(pt)) return BlobHitTest.SizeGrip;
			if(ImageRect.Contains(pt)) return BlobHitTest.Image;
			return BlobHitTest.None;
		}

		/// <summary>
		/// Only entering or leaving the grip changes the cursor; other cursors set elsewhere are
		/// left alone.
		/// </summary>
		void OnChangeMouseFocus(BlobHitTest newFocus) {
			if(newFocus == BlobHitTest.SizeGrip) { 
				Cursor = Cursors.SizeNWSE;
			} else if(mouseOwner == BlobHitTest.SizeGrip) {
				Cursor = Cursors.Arrow;
			}
			mouseOwner = newFocus;
		}

		protected virtual void OnValueChanged(object sender, EventArgs e) {
			LayoutChanged();
		}

		protected virtual void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			LayoutChanged();
		}

		protected virtual void OnClickOk(object sender, EventArgs e) {
			RaiseCloseUp(true);
		}

		protected virtual void OnClickCancel(object sender, EventArgs e) {
			RaiseCloseUp(false);
		}

		public override void HidePopup() {
			base.HidePopup();
			// btnOk stays null when the popup was built without an editor.
			if(btnOk != null) btnOk.Enabled = false;
		}

		protected virtual bool IsClientSizing { get { return mouseDownInfo.hitTest == BlobHitTest.SizeGrip && !sizeBefore.IsEmpty; }}

		/// <summary>
		/// Shadows stay off during a grip drag so that they do not trail the changing size.
		/// </summary>
		protected override bool CanShowShadow {
			get {
				if(IsClientSizing) return false;
				return base.CanShowShadow;
			}
		}
	}
	#endregion
}
