/*
 * Paints a combo-box editor whose items each carry an image index. The foreground pass looks for
 * the first item whose Value equals the edit value, swaps the view info's Bounds for its EditRect
 * for a moment, and calls DrawItem, which draws that item's image centred vertically in ImageRect
 * and then the base combo-box foreground. The background pass fills ImageRect with the back brush
 * so the image column is cleared first.
 */
using System;
using System.Drawing;
using DorleMex.Utils;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.Painters {
	public class PainterPickImage : PainterComboBox {
		public void DrawItem(Graphics g, BaseEditViewInfo vi, int index) {
			PickImageViewInfo viInfo = vi as PickImageViewInfo;
			PersistentPickImage p = vi.Persistent as PersistentPickImage;
			// Every bound is checked, so an index of -1, a missing image list or an out-of-range
			// ImageIndex skips the image but still draws the text.
			if((viInfo.UsedImages != null) && (index >= 0) && 
				(index < p.Items.Count) && (p.Items[index].ImageIndex >= 0) &&
				(p.Items[index].ImageIndex < viInfo.UsedImages.Images.Count)) {
				int stY = (viInfo.ImageRect.Height - viInfo.UsedImages.ImageSize.Height) / 2;
				// The offset centres the image vertically: a 20-high rect with 16-high images
				// gives 2; a taller image is pinned to the top.
				if(stY < 0) stY = 0;
				Rectangle dest = new Rectangle(viInfo.ImageRect.Left, viInfo.ImageRect.Top + stY, 
					viInfo.UsedImages.ImageSize.Width, viInfo.UsedImages.ImageSize.Height); 
				Rectangle src = new Rectangle(0, 0, viInfo.UsedImages.ImageSize.Width, viInfo.UsedImages.ImageSize.Height);
				XPaint.Graphics.DrawImage(g, viInfo.UsedImages.Images[p.Items[index].ImageIndex], dest, src, viInfo.Enabled);
			}
			base.PaintEditorForeground(g, vi as ButtonEditViewInfo);
		}

		public override void PaintEditorBackground(Graphics g, TextEditViewInfo vi) {
			base.PaintEditorBackground(g, vi);
			XPaint.Graphics.FillRectangle(g, vi.BackBrush, (vi as PickImageViewInfo).ImageRect);
		}

		public override void PaintEditorForeground(Graphics g, TextEditViewInfo vi) {
			int index = -1;
			PersistentPickImage p = vi.Persistent as PersistentPickImage;
			if(p.Items != null) {
				for(int i = 0; i < p.Items.Count; i++) {
					if((vi.EditValue != null)  && vi.EditValue.Equals(p.Items[i].Value)) {
						index = i;
						break;
					}
				}
				Rectangle srect = vi.Bounds;
				vi.Bounds = vi.EditRect;
				DrawItem(g, vi, index);
				// Bounds is restored so the swap is seen only by DrawItem.
				vi.Bounds = srect;
			}
		}
	}
}
