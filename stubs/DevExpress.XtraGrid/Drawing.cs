// Stand-in for the outside grid library DevExpress.XtraGrid (not available): the helper that
// draws a header button, for handlers that paint column headers themselves.
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid.Drawing {
	/// <summary>How a header button is drawn: its bounds and state.</summary>
	public class DrawButtonArgs {
		public DrawButtonArgs(ColumnHeaderCustomDrawEventArgs e) {
			Graphics = e.Graphics;
			Bounds = e.Bounds;
		}
		public Graphics Graphics { get; set; }
		public Rectangle Bounds { get; set; }
		public bool Down { get; set; }
		public bool HotTracked { get; set; }
		/// <summary>Draw with the system theme when it is available.</summary>
		public bool XP { get; set; }
	}

	public static class GridDrawing {
		/// <summary>Draws a raised (or pressed) button over bounds.</summary>
		public static void DrawButton(DrawButtonArgs args, Rectangle bounds) {
			if(args.XP && Application.RenderWithVisualStyles) {
				PushButtonState state = args.Down ? PushButtonState.Pressed : (args.HotTracked ? PushButtonState.Hot : PushButtonState.Normal);
				ButtonRenderer.DrawButton(args.Graphics, bounds, state);
			} else {
				ControlPaint.DrawButton(args.Graphics, bounds, args.Down ? ButtonState.Pushed : ButtonState.Normal);
			}
		}
	}
}
