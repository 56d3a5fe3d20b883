/*
 * Works out where a picture editor draws its image. Setting EditValue turns a value that is not an
 * Image into one through ImageConverter's byte-array round trip. Calc takes the area inside the
 * border as picRect, moves the drawing origin X and Y by PictureAlignment, and in Zoom mode sets
 * imgRect to the scaled image. The painter reads these values, and Compare marks changed
 * rectangles in the update region and treats a moved origin as a change.
 */
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.ViewInfo {
	public class PictureEditViewInfo : BaseEditViewInfo, IHeightAdaptable {
		/// <summary>
		/// picRect is the client area inside the border; imgRect equals it except in Zoom mode,
		/// where it is the scaled image.
		/// </summary>
		public Rectangle picRect, imgRect;
		private Image image = null;
		/// <summary>
		/// The origin is kept as a float so the halving for centring is not rounded until read
		/// through X and Y, which truncate.
		/// </summary>
		float x;
		float y;
		
		public int X { get { return (int)x; } }
		public int Y { get { return (int)y; } }

		public PictureEditViewInfo(PersistentBaseEdit persist) : base(persist) {
		}

		public override void Assign(BaseEditViewInfo viewInfo) {
			PictureEditViewInfo info = viewInfo as PictureEditViewInfo;
			base.Assign(viewInfo);
			if(info != null) {
				picRect = info.picRect;
				imgRect = info.imgRect;
				image = info.image;
				x = info.x;
				y = info.y;
			}
		}
		/// <summary>
		/// Free space along an axis divided by m: m = 2 centres and m = 1 pushes to the far edge.
		/// It goes negative when the image is larger, moving the origin left or up.
		/// </summary>
		float dX(float w, float c, int m) { return (picRect.Width - w * c) / m;  }
		float dY(float h, float c, int m) { return (picRect.Height - h * c) / m;  }

		public override bool Compare(BaseEditViewInfo viewInfo) {
			bool res = base.Compare(viewInfo);
			PictureEditViewInfo src = viewInfo as PictureEditViewInfo;
			if(src != null) {
				if(imgRect != src.imgRect) {
					if(UpdateRegion != null) {
						UpdateRegion.Union(src.imgRect);
						UpdateRegion.Union(imgRect);
					}
					res = false;
				}
				if(picRect != src.picRect) {
					if(UpdateRegion != null) {
						UpdateRegion.Union(src.picRect);
						UpdateRegion.Union(picRect);
					}
					res = false;
				}
				// A moved origin needs repainting but adds nothing to the update region.
				if(x != src.x || y != src.y) {
					res = false;
				}
			}
			return res;
		}
		public override object EditValue {
			get { return base.EditValue; }
			set {
				base.EditValue = value;
				if(!(EditValue is Image))
					image = DorleMex.XtraEditors.Controls.ImageConverter.FromByteArray(DorleMex.XtraEditors.Controls.ImageConverter.ToByteArray(EditValue));
				else
					image = EditValue as Image;
			}
		}
		
		/// <summary>
		/// The picture area is the inside of the border. The drawing position follows
		/// PictureAlignment; Zoom scales the image to fit the area, keeping its proportions.
		/// </summary>
		public override void Calc(MouseButtons buttons, Point mousePosition, Rectangle bounds) {
			base.Calc(buttons, mousePosition, bounds);
			picRect = Persistent.BorderStyleTranslated.ClientRectangle(bounds);
			imgRect = picRect;
			x = picRect.X;
			y = picRect.Y;
			// A missing or zero-size image stays at the top-left of picRect, unscaled.
			if(image == null || image.Width == 0 || image.Height == 0) return;
			PersistentPictureEdit p = Persistent as PersistentPictureEdit;
			float c = 1;
			// Zoom uses the smaller ratio so both sides fit: a 200x100 image in a 100x100 area
			// gives c = 0.5, a 100x50 imgRect, and with MiddleCenter y moves down (100 - 50) / 2 =
			// 25.
			if(p.SizeMode == PictureSizeMode.Zoom) c = System.Math.Min((float)picRect.Width / image.Width, (float)picRect.Height / image.Height);
			int mx = 0, my = 0;
			// Left and top alignments leave m at 0, so the origin stays at the area's edge.
			switch(p.PictureAlignment) {
				case ContentAlignment.TopCenter: case ContentAlignment.MiddleCenter: case ContentAlignment.BottomCenter: mx = 2; break;
				case ContentAlignment.TopRight: case ContentAlignment.MiddleRight: case ContentAlignment.BottomRight: mx = 1; break;
			}
			switch(p.PictureAlignment) {
				case ContentAlignment.MiddleLeft: case ContentAlignment.MiddleCenter: case ContentAlignment.MiddleRight: my = 2; break;
				case ContentAlignment.BottomLeft: case ContentAlignment.BottomCenter: case ContentAlignment.BottomRight: my = 1; break;
			}
			if(mx > 0) x += dX(image.Width, c, mx);
			if(my > 0) y += dY(image.Height, c, my);
			if(p.SizeMode == PictureSizeMode.Zoom) imgRect = new Rectangle(X, Y, (int)(image.Width * c), (int)(image.Height * c));
		}
		public Image Image {
			get { return image; }
		}
		protected override Size CalcBestFitCore(Graphics g) {
			Size res;
			// Without an image the best fit is 16x16; a positive CustomHeight replaces the height
			// either way.
			if(Image == null || Image.Size.IsEmpty) res = new Size(16, 16);
			else res = Image.Size;
			if((Persistent as PersistentPictureEdit).CustomHeight > 0)
				res.Height = (Persistent as PersistentPictureEdit).CustomHeight;
			return res;
		}

		/// <summary>
		/// The width is ignored; the height is the minimum height.
		/// </summary>
		int IHeightAdaptable.CalcHeight(Graphics g, int width) {
			return CalcMinHeight(g);
		}
	}
}
