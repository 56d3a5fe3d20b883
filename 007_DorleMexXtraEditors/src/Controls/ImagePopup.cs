/*
 * Shows an ImageEdit's picture in a drop-down popup and drives its OK button and right-click menu.
 * ShowPopup turns OK off, and ImageEdit calls ImageChanged to turn it back on whenever the image
 * is set while the popup exists. Painting asks the owning editor for the image, so the popup keeps
 * no copy of it. The pcount field makes the base background paint run only on the first paint
 * after the popup is hidden.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;		
using DorleMex.Utils;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors.ViewInfo;
using System.ComponentModel.Design;
using DorleMex.XtraEditors.Persistent;
using System.Drawing.Design;

namespace DorleMex.XtraEditors.Controls {
	public class ImagePopup : BlobPopup, IPersisters {
		/// <summary>
		/// Zero means the base background has not been painted since the last HidePopup; it is set
		/// to -1 after the first full paint.
		/// </summary>
		int pcount = 0;
		public ImagePopup(PopupBase be) : base(be) {
		}
		public override void HidePopup() {
			base.HidePopup ();
			pcount = 0;
		}
		public override void ShowPopup() {
			// OK stays disabled until ImageChanged reports a new image while the popup is open.
			btnOk.Enabled = false;
			base.ShowPopup();
		}
		public void ImageChanged() {
			btnOk.Enabled = true;
			base.Invalidate();
		}
		protected override void PaintImageRect(Graphics g) {
			PersistentImageEdit persist = Properties as PersistentImageEdit;
			Image image;
			if(editor != null && editor is ImageEdit) image = (editor as ImageEdit).Image;
			else image = null;
			// With no image, the base area is painted and a centred "Data empty" caption is drawn
			// in place of a picture.
			if(image == null) {
				base.PaintImageRect(g);
				ViewStyle sty = new ViewStyle("Paint", "");
				sty.HAlignment = HorzAlignment.Center;
				sty.DrawString(g, "Data empty", ImageRect);
				return;
			}
			if(pcount == 0) {
				base.PaintImageRect(g);
				pcount = -1;
			}
			Rectangle rect = ImageRect;
			// Despite the name, this fits the image inside ImageRect and keeps its aspect ratio:
			// 200x100 area, 400x100 image gives ratios 0.5 and 1.0, so min 0.5 and a 200x50
			// rectangle at the top-left.
			if(persist.DrawUnscaled) {
				float wrat = (float)rect.Width / (float)image.Width;
				float hrat = (float)rect.Height / (float)image.Height;
				float minrat = Math.Min(wrat, hrat);
				rect.Height =(int)(minrat * image.Height);
				rect.Width = (int)(minrat * image.Width);
			}
			XPaint.Graphics.DrawImage(g, image, rect);
			// The XOR of the full area and the drawn rectangle is the uncovered margin, which is
			// filled with the window colour to clear any earlier image.
			Region r = new Region(ImageRect);
			r.Xor(rect);
			XPaint.Graphics.FillRegion(g, SystemBrushes.Window, r);
		}
		protected override void OnMouseUp(MouseEventArgs e) {
			if((e.Button & MouseButtons.Right) != 0) {
				Point point = new Point(e.X, e.Y);
				BlobHitTest newHitTest = MouseHitTest(point);
				// The menu opens only when both the press and the release of the right button
				// landed on the image.
				if(mouseDownInfo.hitTest == BlobHitTest.Image && newHitTest == BlobHitTest.Image) {
					if(ShowPopupMenu && editor != null) {
						if(editor is ImageEdit) {
							ImageEdit edit = editor as ImageEdit;
							// The click point goes to screen coordinates and then to the editor's
							// client space, because the menu is shown relative to the editor.
							edit.ShowContextMenu(this.editor, this.editor.PointToClient(PointToScreen(point)));
						}
					}
				}
			}
			base.OnMouseUp(e);
		}
		bool ShowPopupMenu { 
			get { 
				// A read-only editor never shows the menu; otherwise the PersistentImageEdit
				// setting decides, and other property types allow it.
				if(Properties is PersistentImageEdit) 
					return (Properties as PersistentImageEdit).ShowPopupMenu && !Properties.ReadOnly; 
				else return !Properties.ReadOnly; 
			} 
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		new public PersistentBaseEdit Properties { get { return base.Properties; } }
	}
}
