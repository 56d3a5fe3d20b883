using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace DorleMex.Utils.Win {
	/// <summary>
	/// Borderless top-level window that never shows in the task bar and, when CanDragged, moves
	/// with the mouse.
	/// </summary>
	public class CustomTopForm : Form {
		Rectangle realBounds = Rectangle.Empty;
		bool isFormDragging;
		Point dragStart;
		public CustomTopForm() {
			FormBorderStyle = FormBorderStyle.None;
			ShowInTaskbar = false;
			ControlBox = false;
			StartPosition = FormStartPosition.Manual;
		}
		protected override bool ShowWithoutActivation { get { return true; } }
		/// <summary>
		/// Bounds the window takes at the next update; empty means it keeps its own.
		/// </summary>
		public Rectangle RealBounds {
			get { return realBounds; }
			set { realBounds = value; }
		}
		protected virtual bool CanDragged { get { return false; } }
		protected bool IsFormDragging { get { return isFormDragging; } }
		protected virtual void DraggingChanged() { }
		protected virtual void OnLostCapture() {
			SetDragging(false);
		}
		protected virtual void UpdateZOrder(IntPtr after) {
			if(Visible) BringToFront();
		}
		void SetDragging(bool value) {
			if(isFormDragging == value) return;
			isFormDragging = value;
			DraggingChanged();
		}
		protected override void OnMouseDown(MouseEventArgs e) {
			base.OnMouseDown(e);
			if(e.Button == MouseButtons.Left && CanDragged) {
				dragStart = new Point(e.X, e.Y);
				Capture = true;
				SetDragging(true);
			}
		}
		protected override void OnMouseMove(MouseEventArgs e) {
			base.OnMouseMove(e);
			if(isFormDragging) Location = new Point(Left + e.X - dragStart.X, Top + e.Y - dragStart.Y);
		}
		protected override void OnMouseUp(MouseEventArgs e) {
			base.OnMouseUp(e);
			if(isFormDragging) {
				Capture = false;
				SetDragging(false);
			}
		}
		protected override void OnMouseCaptureChanged(EventArgs e) {
			base.OnMouseCaptureChanged(e);
			if(!Capture && isFormDragging) OnLostCapture();
		}
	}

	/// <summary>
	/// Dark strip along the right or bottom edge of a popup window. A list holds the shadows of one
	/// popup: the bottom one and the right one.
	/// </summary>
	public class Shadow : CustomTopForm {
		public const int DefaultShadowSize = 4;
		bool vertical;
		int size;
		Control owner;
		public Shadow(bool vertical, int size, Control owner) {
			this.vertical = vertical;
			this.size = size;
			this.owner = owner;
			BackColor = SystemColors.ControlDark;
			TopMost = true;
			// A shadow takes no input; a disabled window is also never activated, so showing it
			// leaves the focus where it is.
			Enabled = false;
			Size = new Size(size, size);
		}
		public bool Vertical { get { return vertical; } }
		/// <summary>
		/// Shows the two shadows of owner, with exclude (screen coordinates, usually the editor
		/// the popup hangs from) cut out of them.
		/// </summary>
		public static void CreateShadows(ArrayList shadows, int size, bool canShow, Control owner, Rectangle exclude) {
			if(!canShow || owner == null || !owner.Visible) {
				HideShadows(shadows);
				return;
			}
			if(shadows.Count < 2) {
				DestroyShadows(shadows);
				shadows.Add(new Shadow(false, size, owner));
				shadows.Add(new Shadow(true, size, owner));
			}
			Rectangle ob = owner.Bounds;
			for(int i = 0; i < 2; i++) {
				Shadow sh = shadows[i] as Shadow;
				sh.size = size;
				sh.RealBounds = sh.vertical ? new Rectangle(ob.Right, ob.Top + size, size, ob.Height) :
					new Rectangle(ob.Left + size, ob.Bottom, ob.Width, size);
			}
			UpdateShadows(shadows, exclude, size);
		}
		/// <summary>
		/// Moves every shadow to its RealBounds and cuts ownerRect out of it; a shadow left with
		/// nothing to show is hidden.
		/// </summary>
		public static void UpdateShadows(ArrayList shadows, Rectangle ownerRect, int size) {
			foreach(Shadow sh in shadows) {
				if(sh.IsDisposed) continue;
				Rectangle r = sh.RealBounds.IsEmpty ? sh.Bounds : sh.RealBounds;
				if(r.Width <= 0 || r.Height <= 0) { sh.Hide(); continue; }
				sh.Bounds = r;
				if(!ownerRect.IsEmpty && ownerRect.IntersectsWith(r)) {
					Region region = new Region(new Rectangle(Point.Empty, r.Size));
					Rectangle ex = ownerRect;
					ex.Offset(-r.X, -r.Y);
					region.Exclude(ex);
					sh.Region = region;
				}
				else sh.Region = null;
				if(!sh.Visible) sh.Show();
				sh.Update();
			}
		}
		public static void HideShadows(ArrayList shadows) {
			foreach(Shadow sh in shadows) if(!sh.IsDisposed && sh.Visible) sh.Hide();
		}
		public static void DestroyShadows(ArrayList shadows) {
			foreach(Shadow sh in shadows) if(!sh.IsDisposed) sh.Dispose();
			shadows.Clear();
		}
	}
}
