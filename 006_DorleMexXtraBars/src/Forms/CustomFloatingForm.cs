using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DorleMex.XtraBars.Forms {
	/// <summary>
	/// Borderless window of the bar system that takes no focus when shown and can be dragged with the
	/// left button where CanDragged allows it.
	/// </summary>
	[ToolboxItem(false)]
	public class CustomFloatingForm : Form {
		bool isFormDragging;
		Point dragOffset;
		public CustomFloatingForm() {
			SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
			FormBorderStyle = FormBorderStyle.None;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.Manual;
			ControlBox = false;
			MinimizeBox = false;
			KeyPreview = true;
		}
		protected override bool ShowWithoutActivation { get { return true; } }
		/// <summary>
		/// True from the press that starts a drag until the button is released or the capture is lost.
		/// </summary>
		protected bool IsFormDragging { get { return isFormDragging; } }
		protected virtual bool CanDragged(MouseEventArgs e) { return true; }
		protected virtual void DraggingChanged() { }
		protected virtual void OnLostCapture() {
			if(!isFormDragging) return;
			isFormDragging = false;
			DraggingChanged();
		}
		/// <summary>
		/// Keeps the window above the others of the program after it moved.
		/// </summary>
		protected virtual void UpdateZOrder(IntPtr after) {
			if(Visible && Owner != null) BringToFront();
		}
		protected override void OnMouseDown(MouseEventArgs e) {
			base.OnMouseDown(e);
			if(e.Button != MouseButtons.Left || !CanDragged(e)) return;
			dragOffset = new Point(Control.MousePosition.X - Left, Control.MousePosition.Y - Top);
			isFormDragging = true;
			Capture = true;
			DraggingChanged();
		}
		protected override void OnMouseMove(MouseEventArgs e) {
			base.OnMouseMove(e);
			if(!isFormDragging) return;
			Point p = Control.MousePosition;
			Location = new Point(p.X - dragOffset.X, p.Y - dragOffset.Y);
		}
		protected override void OnMouseUp(MouseEventArgs e) {
			base.OnMouseUp(e);
			if(!isFormDragging) return;
			isFormDragging = false;
			Capture = false;
			DraggingChanged();
		}
		protected override void OnMouseCaptureChanged(EventArgs e) {
			base.OnMouseCaptureChanged(e);
			if(!Capture) OnLostCapture();
		}
	}
}
