/*
 * PainterColorEdit draws the colour box that ColorEditViewInfo laid out, then lets the base class
 * paint the rest of the foreground. PainterPopup adds nothing to PainterButtonEdit.
 */
namespace DorleMex.XtraEditors.Painters {
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;
	using System.ComponentModel.Design;
	using DorleMex.Utils;
	using DorleMex.Utils.Theme;
	using DorleMex.Utils.Internal;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.Utils.Paint;
	using DorleMex.Utils.Drawing;
	using DorleMex.XtraEditors.Drawing;
	public class PainterPopup : PainterButtonEdit {
		public PainterPopup() {}
	}
	public class PainterColorEdit : PainterPopup {
		public override void PaintEditorForeground(Graphics g, TextEditViewInfo vi) {
			DorleMex.XtraEditors.ViewInfo.ColorEditViewInfo info = vi as DorleMex.XtraEditors.ViewInfo.ColorEditViewInfo;
			// The box is drawn only when Calc produced a brush and non-empty bounds, which needs
			// ShowColorBox and a value with a colour.
			if(info != null && info.ColorBoxBrush != null && !info.ColorBoxBounds.IsEmpty) {
				XPaint.Graphics.FillRectangle(g, info.ColorBoxBrush, info.ColorBoxBounds);
				XPaint.Graphics.DrawRectangle(g, SystemPens.WindowText, info.ColorBoxBounds);
				if(info.ColorBoxFrame != null) {
					// When a frame region is set, it is filled with the background brush over the
					// box.
					XPaint.Graphics.FillRegion(g, info.BackBrush, info.ColorBoxFrame);
				}
			}
			base.PaintEditorForeground(g, vi);
		}
	}
}
