using System.Drawing;
using System.Windows.Forms;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.ViewInfo;

namespace DorleMex.XtraEditors.Painters {
	/// <summary>
	/// Draws an editor from its view info: the frame first, then (in the subclasses) what lies
	/// inside it, and the focus frame last.
	/// </summary>
	public class PainterBaseEdit {
		public virtual void Paint(Graphics g, BaseEditViewInfo vi) {
			if(g == null || vi == null) return;
			XPaint.Graphics.BeginPaint(g);
			vi.CreateResources();
			try {
				PaintForeground(g, vi);
				if(vi.Focused && vi.DrawFocusRect && vi.Persistent.AllowFocused && !vi.FocusRect.IsEmpty)
					ControlPaint.DrawFocusRectangle(g, vi.FocusRect, vi.ForeColor, vi.BackColor);
			}
			finally {
				vi.ReleaseResources();
				XPaint.Graphics.EndPaint(g);
			}
		}
		/// <summary>
		/// Draws the border in the editor's state and returns the area inside it, which is left
		/// for the subclasses to fill.
		/// </summary>
		public virtual Rectangle PaintForeground(Graphics g, BaseEditViewInfo vi) {
			ButtonStates state = vi.Enabled ? vi.State : ButtonStates.Disabled;
			if(vi.Focused && state == ButtonStates.Normal) state = ButtonStates.Hot;
			return vi.Persistent.BorderStyleTranslated.DrawEdges(g, vi.Bounds, state, vi.BackColor);
		}
	}
}
