/*
 * Sizes an image editor: the text line is one font height tall, and best fit matches the
 * configured image list's size.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using DorleMex.Utils;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.ViewInfo
{
	public class ImageEditViewInfo : PopupViewInfo {
		public ImageEditViewInfo(PersistentBaseEdit persistent) : base(persistent) {}

		protected override int TextHeightByFont(int calculatedHeight) { return Style.Font.Height; }

		protected override Size CalcBestFitCore(Graphics g) {
			Size defSize = base.CalcBestFitCore (g);
			// Width becomes the image width, and height is at least the image height, so a 32x32
			// image gives a 32-wide best fit.
			defSize.Width = (Persistent as PersistentImageEdit).mainImages.ImageSize.Width;
			defSize.Height = Math.Max(defSize.Height, (Persistent as PersistentImageEdit).mainImages.ImageSize.Height);
			return defSize;
		}
	}
}
