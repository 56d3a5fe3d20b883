using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorleMex.Utils {
	public class ControlUtils {
		ControlUtils() { }
		/// <summary>
		/// Places a window of the given size at bottom (the point under its owner). If it would
		/// leave the working area there, it goes above top instead, and it is moved left until it
		/// fits. A point on no screen (the parking place of closed popups) is kept as it is.
		/// </summary>
		public static Point CalcLocation(Point bottom, Point top, Size size) {
			Rectangle wa = Screen.GetWorkingArea(bottom);
			if(!wa.Contains(bottom) && !wa.Contains(top)) return bottom;
			Point res = bottom;
			if(res.Y + size.Height > wa.Bottom && top.Y - size.Height >= wa.Top) res.Y = top.Y - size.Height;
			if(res.X + size.Width > wa.Right) res.X = wa.Right - size.Width;
			if(res.X < wa.Left) res.X = wa.Left;
			return res;
		}
	}
	/// <summary>
	/// Background colours of flat buttons when hot and when pressed.
	/// </summary>
	public class ColorUtils {
		ColorUtils() { }
		static Color Mix(Color a, Color b, int percentA) {
			return Color.FromArgb((a.R * percentA + b.R * (100 - percentA)) / 100,
				(a.G * percentA + b.G * (100 - percentA)) / 100,
				(a.B * percentA + b.B * (100 - percentA)) / 100);
		}
		public static Color FlatBarItemHighLightBackColor { get { return Mix(SystemColors.Highlight, SystemColors.Window, 30); } }
		public static Color FlatBarItemPressedBackColor { get { return Mix(SystemColors.Highlight, SystemColors.Window, 50); } }
	}

	/// <summary>
	/// An editor with a drop-down window.
	/// </summary>
	public interface IPopupControl {
		void ClosePopup();
		bool AllowMouseClick(Control control, Point mousePosition);
		Control PopupWindow { get; }
	}
	/// <summary>
	/// Service shared by the drop-down editors: it is told when a popup opens and closes, and may
	/// take over showing, z-order and messages of the popup window. A dummy service takes over
	/// nothing, and the popup then closes on its own through the events of its form.
	/// </summary>
	public interface IPopupServiceControl {
		bool IsDummy { get; }
		void PopupShowing(IPopupControl popup);
		void PopupClosed(IPopupControl popup);
		bool SetVisibleCore(IntPtr handle, bool visible);
		void UpdateTopMost(IntPtr handle);
		bool WndProc(ref Message m);
	}
	/// <summary>
	/// Keeps at most one popup open: opening a popup closes the one open before. No system hook is
	/// installed, so it reports itself as dummy and the popups watch their own forms.
	/// </summary>
	public class HookPopupController : IPopupServiceControl {
		IPopupControl current;
		public bool IsDummy { get { return true; } }
		public void PopupShowing(IPopupControl popup) {
			IPopupControl prev = current;
			current = popup;
			if(prev != null && prev != popup) prev.ClosePopup();
		}
		public void PopupClosed(IPopupControl popup) {
			if(current == popup) current = null;
		}
		public bool SetVisibleCore(IntPtr handle, bool visible) { return false; }
		public void UpdateTopMost(IntPtr handle) { }
		public bool WndProc(ref Message m) { return false; }
	}
}

namespace DorleMex.Utils {
	/// <summary>
	/// Names the property of the same object that holds the image list an image index refers to.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property)]
	public class ImageListAttribute : Attribute {
		string imageList;
		public ImageListAttribute(string imageList) { this.imageList = imageList; }
		public string ImageList { get { return imageList; } }
	}
}
