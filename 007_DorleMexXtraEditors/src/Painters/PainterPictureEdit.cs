/*
 * Paints a picture editor: border, background and the image placed by size mode, using rectangles
 * worked out beforehand by PictureEditViewInfo. When the background is not fully erased,
 * DrawControlNew draws the border and fills only the strips between the client area and the image,
 * so the image area is not painted twice. PaintForeground picks either a full fill or just the
 * client area inside the border, draws the image for the current mode or a placeholder text when
 * there is none, and finally redraws the border edges in the layer colour. It returns the client
 * rectangle it used.
 */
using System.Drawing;
using DorleMex.Utils;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.Painters {
	public class PainterPictureEdit : PainterBaseEdit {
		/// <summary>
		/// Fills up to four strips of r outside irect, which overlap at the corners: r (0,0,100,50)
		/// and irect (30,10,40,30) give a 30-wide left strip, 10-high top strip, 30-wide right
		/// strip and 10-high bottom strip. A side is skipped when irect reaches or passes that
		/// edge.
		/// </summary>
		internal static Rectangle DrawControlNew(Graphics g, BaseEditViewInfo vi, ButtonStates state, Rectangle irect) {
			Rectangle r = vi.Persistent.BorderStyleTranslated.DrawEdges(g, vi.Bounds, state, SystemColors.Window);
			if(irect.Left > r.Left)
				XPaint.Graphics.FillRectangle(g, vi.Style.BackBrush, new Rectangle(r.Left, r.Top, irect.Left - r.Left, r.Height));
			if(irect.Top > r.Top)
				XPaint.Graphics.FillRectangle(g, vi.Style.BackBrush, new Rectangle(r.Left, r.Top, r.Width, irect.Top - r.Top));
			if(irect.Right < r.Right)
				XPaint.Graphics.FillRectangle(g, vi.Style.BackBrush, new Rectangle(irect.Right, r.Top, r.Right - irect.Right, r.Height));
			if(irect.Bottom < r.Bottom)
				XPaint.Graphics.FillRectangle(g, vi.Style.BackBrush, new Rectangle(r.Left, irect.Bottom, r.Width, r.Bottom - irect.Bottom));
			return r;
		}

		/// <summary>
		/// Classic painting draws the border and fills with the back colour, showing the disabled
		/// state; XP painting goes through the native control painter. Both return the inner
		/// rectangle.
		/// </summary>
		protected Rectangle FillBackGround(Graphics g, BaseEditViewInfo vi) {
			if(!vi.UseXPPaint)
				return vi.Persistent.BorderStyleTranslated.Draw(g, vi.Bounds,
					vi.Enabled ? vi.State : ButtonStates.Disabled, 
					vi.Style.BackColor);
			Rectangle clRect = NativeControlPaint.DrawControl(new NativeControlPaintArgs(g, vi.Bounds, 
					ButtonPredefines.Glyph, vi.State, vi.Style.BackBrush, vi.Enabled));
			return clRect;
		}

		public override Rectangle PaintForeground(Graphics g, BaseEditViewInfo vi) {
			PictureEditViewInfo pViewInfo = vi as PictureEditViewInfo;
			PersistentPictureEdit p = vi.Persistent as PersistentPictureEdit;
			bool isLess;
			int df, dr;
			Rectangle rr = vi.Bounds;
			if(pViewInfo.Image != null) {
				// isLess means the image is smaller than the picture area in width or height, and
				// is considered only when erasebackgroundEx is set.
				isLess = (p.erasebackgroundEx) ?
					((pViewInfo.Image.Width < pViewInfo.picRect.Width) || 
					(pViewInfo.Image.Height < pViewInfo.picRect.Height)) : false;
				// A full fill is needed when EraseBackground is on, or when a smaller image
				// outside Clip mode would leave uncovered gaps; otherwise only the client
				// rectangle is taken.
				if(p.EraseBackground || (isLess && p.SizeMode != PictureSizeMode.Clip))
					rr = FillBackGround(g, vi);
				else
					rr = vi.Persistent.BorderStyleTranslated.ClientRectangle(vi.Bounds);
				switch (p.SizeMode){
					case PictureSizeMode.Clip :
						if(!p.EraseBackground)
							DrawControlNew(g, vi, vi.State, 
								new Rectangle(pViewInfo.X, pViewInfo.Y, pViewInfo.Image.Width, pViewInfo.Image.Height));
						// df and dr are the image origin's offsets from the client origin. A
						// positive offset moves where drawing starts; a negative one, from an
						// image larger than the area, becomes the source start instead: df = -10
						// draws at rr.X from source x 10.
						df = pViewInfo.X - rr.X;
						dr = pViewInfo.Y - rr.Y;
						XPaint.Graphics.DrawImage(g, pViewInfo.Image, rr.X + ((df > 0) ? df : 0),
							rr.Y + ((dr > 0) ? dr : 0), new Rectangle(-((df < 0) ? df : 0), -((dr < 0) ? dr : 0), rr.Width, rr.Height));
						break;
					case PictureSizeMode.Zoom :
						// Zoom draws into imgRect, already scaled by the view info.
						if((!p.EraseBackground) && (!isLess))
							DrawControlNew(g, vi, vi.State, pViewInfo.imgRect);
						XPaint.Graphics.DrawImage(g, pViewInfo.Image, pViewInfo.imgRect);
						break;
					case PictureSizeMode.StretchHorizontal :
						if(!p.EraseBackground)
							DrawControlNew(g, vi, vi.State,
								new Rectangle(rr.X, pViewInfo.Y, rr.Width, pViewInfo.Image.Height));
						// The width is stretched to the client width, the height kept, and the
						// vertical offset handled the same way as in Clip.
						dr = pViewInfo.Y - rr.Y;
						XPaint.Graphics.DrawImage(g, pViewInfo.Image, 
							new Rectangle(rr.X, rr.Y + ((dr > 0) ? dr : 0), rr.Width, rr.Height),
							new Rectangle(0, -((dr < 0) ? dr : 0), pViewInfo.Image.Width, rr.Height), true);
						break;
					case PictureSizeMode.StretchVertical :
						if(!p.EraseBackground)
							DrawControlNew(g, vi, vi.State,
							new Rectangle(pViewInfo.X, rr.Y, pViewInfo.Image.Width, rr.Height));
						// The height is stretched to the client height, and the horizontal offset
						// handled as in Clip.
						df = pViewInfo.X - rr.X;
						XPaint.Graphics.DrawImage(g, pViewInfo.Image, new Rectangle(rr.X + ((df > 0) ? df : 0), rr.Y, rr.Width, rr.Height),
							new Rectangle(-((df < 0) ? df : 0), 0, rr.Width, pViewInfo.Image.Height), true);
						break;
					default :
						// Stretch and any other mode scale the image into the whole picRect.
						if((!p.EraseBackground) && (!isLess))
							DrawControlNew(g, vi, vi.State, pViewInfo.picRect);
						XPaint.Graphics.DrawImage(g, pViewInfo.Image, pViewInfo.picRect);
						break;
				}
			}
			else {
				// With no image the whole area is filled and the placeholder text is drawn.
				rr = FillBackGround(g, vi);
				if(pViewInfo.Image != null)
				vi.Style.DrawString(g, "Unknown picture format", pViewInfo.picRect);
				else
				vi.Style.DrawString(g, "Data empty", pViewInfo.picRect);
			}
			vi.Persistent.BorderStyleTranslated.DrawEdges(g, vi.Bounds, vi.State, vi.LayerColor);
			return rr;
		}
	}
}
