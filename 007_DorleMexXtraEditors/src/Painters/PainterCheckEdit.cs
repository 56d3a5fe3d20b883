/*
 * Paints a check editor's foreground from its view info. It first fills the area, then draws
 * either a picture chosen by check state or a standard check box or radio button, and finally the
 * caption. When no picture exists for the current state, the picture path falls back to the box.
 * The pushed state is shown by drawing the picture twice with a one-pixel offset.
 */
namespace DorleMex.XtraEditors.Painters {
	using System.Drawing;
	using System.Windows.Forms;
	using System.Drawing.Imaging;
	using System.Drawing.Drawing2D;
	using DorleMex.Utils;
	using DorleMex.Utils.Paint;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.Repository;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Persistent;

	public class PainterCheckEdit : PainterBaseEdit {
		/// <summary>
		/// Returns true when a picture exists for the state and was drawn, and false so that the
		/// caller draws a box instead.
		/// </summary>
		private bool DrawImage(Graphics g, CheckEditViewInfo vi, Rectangle rect) {
			Image img = null;
			PersistentCheckEdit p = vi.Persistent as PersistentCheckEdit;
			bool needStretch = false;
			switch(vi.CheckState) {
				case CheckState.Checked: img = p.PictureChecked; break;
				case CheckState.Unchecked: img = p.PictureUnchecked; break;
				// Without a grayed picture the checked one is used, drawn centred at its natural
				// size and ignoring StretchImage.
				case CheckState.Indeterminate:
					if(p.PictureGrayed == null) {
						img = p.PictureChecked;
						needStretch = true;
					} else {
						img = p.PictureGrayed;
					}
					break;
			}
			if(img != null) {
				// When pushed, the picture is drawn centred, then rect moves one pixel up and left
				// and the picture is drawn again. For a 20x20 rect at (0,0) and a 16x16 image, the
				// first draw lands at (2,2) and a centred second draw at (1,1).
				if(vi.CheckPushed) {
					XPaint.Graphics.DrawImage(g, img, new Rectangle(rect.X + (rect.Width - img.Width) / 2, rect.Y + (rect.Height - img.Height) / 2, img.Width, img.Height),
						new Rectangle(0, 0, img.Width, img.Height), false);
					rect.X -= 1; rect.Y -= 1;
				}
				// Integer division centres the image. An image larger than rect gets a negative
				// offset and extends past its edges.
				if(needStretch)
					XPaint.Graphics.DrawImage(g, img, new Rectangle(rect.X + (rect.Width - img.Width) / 2, rect.Y + (rect.Height - img.Height) / 2, img.Width, img.Height),
						new Rectangle(0, 0, img.Width, img.Height), false);
				else if(p.StretchImage)
					XPaint.Graphics.DrawImage(g, img, rect);
				else
					XPaint.Graphics.DrawImage(g, img, new Rectangle(rect.X + (rect.Width - img.Width) / 2, rect.Y + (rect.Height - img.Height) / 2, img.Width, img.Height));
				return true;
			}
			return false;
		}
		/// <summary>
		/// Native painting is used when UseXPPaint is set, with the Kind member choosing between
		/// check box and radio; otherwise XPaint draws using NullState. Styles other than Standard
		/// and Radio draw nothing in this method.
		/// </summary>
		private void DrawCheckBox(Graphics g, Rectangle bounds, CheckEditViewInfo viewInfo) {
			Controls.NativeControlPaintArgs args = null;
			if(viewInfo.UseXPPaint) {
				args = new Controls.NativeCheckControlPaintArgs(g, bounds, ButtonPredefines.MdiMinimize, viewInfo.State, viewInfo.BackBrush,
					viewInfo.Enabled, viewInfo.CheckState);
			}
			switch((viewInfo.Persistent as PersistentCheckEdit).CheckStyle) {
				case CheckStyles.Standard:
					if(args != null) {
						args.Kind = ButtonPredefines.MdiMinimize;
						Controls.NativeControlPaint.DrawControl(args);
					} else 
						XPaint.Graphics.DrawCheckBox(g, bounds, viewInfo.NullState);
					break;
				case CheckStyles.Radio:
					if(args != null) {
						args.Kind = ButtonPredefines.MdiMaximize;
						Controls.NativeControlPaint.DrawControl(args);
					} else
						XPaint.Graphics.DrawRadioButton(g, bounds, viewInfo.NullState);
					break;
			}
		}

		/// <summary>
		/// The base painter supplies the rectangle, which is filled with the back brush before
		/// anything else. When there is no picture, the box goes into CheckRectNoStretch unless
		/// StretchImage is set.
		/// </summary>
		public override Rectangle PaintForeground(Graphics g, BaseEditViewInfo vi) {
			CheckEditViewInfo viewInfo = vi as CheckEditViewInfo;
			Rectangle r = base.PaintForeground(g, vi);
			XPaint.Graphics.FillRectangle(g, viewInfo.BackBrush, r);
			if(viewInfo.UseImage) {
				if(!DrawImage(g, viewInfo, viewInfo.CheckRect)) {
					if(!(viewInfo.Persistent as PersistentCheckEdit).StretchImage)
						DrawCheckBox(g, viewInfo.CheckRectNoStretch, viewInfo);
					else
						DrawCheckBox(g, viewInfo.CheckRect, viewInfo);
				}
			} else {
				DrawCheckBox(g, viewInfo.CheckRect, viewInfo);
			}

			// The caption is drawn only when its rectangle starts to the right of x = 0.
			if(viewInfo.TextRect.X > 0)
				vi.Style.DrawString(g, (viewInfo.Persistent as PersistentCheckEdit).Caption, viewInfo.TextRect, viewInfo.ForeBrush);
			return r;
		}
	}
}
