/*
 * Lays out a combo box whose items show an image before the text. Update picks the image list,
 * preferring SmallImages over LargeImages; Calc splits the edit area into an image column and a
 * narrower text area; best fit grows to make room for the images. Assign and Compare carry
 * ImageRect and UsedImages, so a change of value, image column or list marks both old and new
 * image columns for repaint.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.ViewInfo {
	public class PickImageViewInfo : ComboBoxViewInfo {

		public Rectangle ImageRect;
		public ImageList UsedImages;

		public PickImageViewInfo(PersistentBaseEdit persist) : base(persist) {
			ImageRect = Rectangle.Empty;
			UsedImages = null;
		}

		public override void Update(PersistentBaseEdit p) {
			base.Update(p);
			PersistentPickImage pickImage = p as PersistentPickImage;
			if(pickImage != null) {
				if(pickImage.SmallImages == null) 
					UsedImages = pickImage.LargeImages;
				else UsedImages = pickImage.SmallImages;
			} else UsedImages = null;
		}
		/// <summary>
		/// The image of the item takes the left of the text area.
		/// </summary>
		public override void Calc(MouseButtons buttons, Point mousePosition, Rectangle bounds) {
			base.Calc(buttons, mousePosition, bounds);
			// Reset first so a missing image list leaves no column from an earlier layout.
			ImageRect = Rectangle.Empty;
			if(UsedImages == null) return;
			// The column is the image width capped at the edit width, and text starts 2 pixels
			// after it but never past the right edge: EditRect (10,0,100,20) with 16-wide images
			// gives ImageRect from 10 to 26 and text from 28 to 110.
			int w = Math.Min(UsedImages.ImageSize.Width, EditRect.Width);
			ImageRect = new Rectangle(EditRect.Left, EditRect.Top, w, EditRect.Height);
			EditRect = Rectangle.FromLTRB(Math.Min(EditRect.Right, ImageRect.Right + 2), EditRect.Top, EditRect.Right, EditRect.Bottom);
		}
		protected override Size CalcBestFitCore(Graphics g) {
			Size res = base.CalcBestFitCore(g);
			if(UsedImages != null) {
				res.Height = Math.Max(UsedImages.ImageSize.Height, res.Height);
				res.Width += UsedImages.ImageSize.Width + 5;
			}
			return res;
		}
		public override void Assign(BaseEditViewInfo viewInfo) {
			base.Assign(viewInfo);
			if(viewInfo is PickImageViewInfo) {
				ImageRect = (viewInfo as PickImageViewInfo).ImageRect;
				UsedImages = (viewInfo as PickImageViewInfo).UsedImages;
			}
		}
		public override bool Compare(BaseEditViewInfo viewInfo) {
			bool res = base.Compare(viewInfo);
			PickImageViewInfo src = viewInfo as PickImageViewInfo;
			if(src != null) {
				// EditValue is compared by reference, not by Equals.
				if((EditValue != src.EditValue) || (!ImageRect.Equals(src.ImageRect)) ||
					(UsedImages != src.UsedImages)) {
					if(UpdateRegion != null) {
						UpdateRegion.Union(src.ImageRect);
						UpdateRegion.Union(ImageRect);
					}
					res = false;
				}
			}
			return res;
		}
	}
}
