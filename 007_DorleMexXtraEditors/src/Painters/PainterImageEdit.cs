/*
 * Draws one of two status icons, centred in the edit area, for an image editor, and falls back to
 * the base painting when icons are off.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors;

namespace DorleMex.XtraEditors.Painters {
	public class PainterImageEdit : PainterPopup {
		public override void PaintEditorForeground(Graphics g, TextEditViewInfo vi) {
			PersistentImageEdit i = vi.Persistent as PersistentImageEdit;
			if(vi != null && i.ShowIcon && i.mainImages != null) {
				// Icon 0 marks a value, and icon 1 a null or DBNull one.
				int num = vi.EditValue != null && ! vi.EditValue.Equals(System.DBNull.Value) ? 0 : 1;
				// Example: a 100-wide area and 16-wide icon give X + (100 - 16 + 1) / 2 = X + 42.
				Point p = new Point(vi.EditRect.X + (vi.EditRect.Width - i.mainImages.ImageSize.Width + 1) / 2, vi.EditRect.Y + (vi.EditRect.Height - i.mainImages.ImageSize.Height + 1) / 2);
				if(vi.EditRect.Width > i.mainImages.ImageSize.Width - 2) XPaint.Graphics.DrawImage(g, i.mainImages.Images[num], p);
			}
			else
				base.PaintEditorForeground(g, vi);
		}
	}
}
