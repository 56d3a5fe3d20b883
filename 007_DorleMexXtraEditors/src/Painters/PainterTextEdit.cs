/*
 * Draws text editors and button editors from their view-info objects. PaintForeground runs the
 * base painter, then fills the editor background and draws the display text. The button painter
 * fills the indent strips and the buttons first, then hands over to the text painter, so the text
 * area is drawn last.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using DorleMex.XtraEditors.Controls;
using DorleMex.Utils;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors.Drawing;
using DorleMex.Utils.Drawing;

namespace DorleMex.XtraEditors.Painters  {
	public class PainterTextEdit : PainterBaseEdit {
		public virtual void PaintEditorBackground(Graphics g, TextEditViewInfo vi) {
			XPaint.Graphics.FillRectangle(g, vi.BackBrush, vi.EditRect);
		}
		public virtual void PaintEditorForeground(Graphics g, TextEditViewInfo vi) {
			Rectangle r = vi.EditRect;
			// Insets the text by one pixel on each side, horizontally only; an EditRect 100 wide
			// draws text in 98.
			r.Inflate(-1, 0);
			vi.Style.DrawString(g, vi.DisplayText, r, vi.ForeBrush);
		}
		public virtual void PaintEditorArea(Graphics g, TextEditViewInfo vi) {
			PaintEditorBackground(g, vi);
			// While the text box is active, only the background is filled and the display text is
			// not drawn.
			if(vi.IsTextBoxActive) return;
			PaintEditorForeground(g, vi);
		}
		public override Rectangle PaintForeground(Graphics g, BaseEditViewInfo vi) {
			Rectangle r = base.PaintForeground (g, vi);
			PaintEditorArea(g, vi as TextEditViewInfo);
			return r;
		}
	}
	public class PainterButtonEdit : PainterTextEdit {
		protected virtual void PaintButton(Graphics g, ButtonEditViewInfo viButtons, int buttonIndex) {
			if(viButtons.Buttons == null || buttonIndex < 0 || buttonIndex >= viButtons.Buttons.Length) return;
			EditorButton btn = viButtons.Buttons[buttonIndex];
			if(btn != null) {
				Color backColor;
				// A simple border on either the editor or this button fills behind the button with
				// the editor's BackColor; otherwise LayerColor is used.
				if(viButtons.Persistent.BorderStyleTranslated.Value == BorderStyles.Simple || btn.realBorderStyle.Value == BorderStyles.Simple)
					backColor = viButtons.BackColor; 
				else backColor = viButtons.LayerColor;
				btn.DoDraw(g, backColor);
			}
		}
		protected virtual Brush DrawAdditionalRectangles(Graphics g, ButtonEditViewInfo bvi) {
			Brush b = bvi.BackBrush;
			if(!bvi.LeftIndent.IsEmpty) XPaint.Graphics.FillRectangle(g, b, bvi.LeftIndent);
			if(!bvi.RightIndent.IsEmpty)  XPaint.Graphics.FillRectangle(g, b, bvi.RightIndent);
			return b;
		}
		public override Rectangle PaintForeground(Graphics g, BaseEditViewInfo vi) {
			ButtonEditViewInfo bvi = vi as ButtonEditViewInfo;
			DrawAdditionalRectangles(g, bvi);
			if(bvi.ShowButtons && bvi.Buttons != null) {
				int i;
				// Buttons in the Regular state are drawn first and all others second, so pressed
				// or hot buttons paint over their neighbours. SetButtonState may widen those
				// buttons by one pixel per side.
				for (i = 0; i < bvi.Buttons.Length; i ++) {
					if (bvi.Buttons[i] != null && bvi.Buttons[i].State == ButtonStates.Regular)
						PaintButton(g, bvi, i);
				}
				for (i = 0; i < bvi.Buttons.Length; i ++) {
					if (bvi.Buttons[i] != null && bvi.Buttons[i].State != ButtonStates.Regular)
						PaintButton(g, bvi, i);
				}
			}
			return base.PaintForeground (g, vi);
		}
	}
}
