/*
 * Paints bar links that host an in-place editor. The link chrome is drawn by the base painter
 * steps, then DrawEdit paints the editor on top. The manager's painter for the editor view info
 * draws into an off-screen bitmap, which is copied unscaled onto the edit rectangle. The static
 * XPaint.Graphics is swapped for a private instance during that paint and restored afterwards.
 */
namespace DorleMex.XtraBars.Painters {
    using System;
    using System.Drawing;
    using System.Windows.Forms;
    using DorleMex.Utils;

    using DorleMex.XtraEditors;

    using DorleMex.XtraBars.ViewInfo;
    using XB = DorleMex.XtraBars;
    
    public class BarEditLinkPainter : BarLinkPainter {
        /// <summary>
        /// One instance shared by all edit links; it is installed as XPaint.Graphics only while an
        /// editor paints into its bitmap.
        /// </summary>
        static DorleMex.Utils.Paint.XPaint standardPainter = new DorleMex.Utils.Paint.XPaint();
        protected override void DrawBarLinkInMenu(Graphics g, BarLinkViewInfo link, object sourceInfo) {
            BarUtils.DrawBarLinkBorder(g, link);
            InternalDrawBarLinkInMenu(g, link, sourceInfo, false);
            DrawEdit(g, link);
            BarUtils.DrawBarLinkDropMark(g, link);
        }

       protected override void DrawBarLink(Graphics g, BarLinkViewInfo link, object sourceInfo) {
            BarUtils.DrawBarLinkBorder(g, link);
            DrawBarLinkBackGround(g, link, sourceInfo);
            PaintDrawBarLink(g, link, sourceInfo);
            DrawEdit(g, link);
        }

        /// <summary>
        /// link must be a BarEditLinkViewInfo; nothing is painted when it carries no editor view
        /// info.
        /// </summary>
        protected void DrawEdit(Graphics g, BarLinkViewInfo link) {
            XB.ViewInfo.BarEditLinkViewInfo editInfo = link as XB.ViewInfo.BarEditLinkViewInfo;
            if(editInfo.EditViewInfo != null) {
                System.Drawing.Region region = null;
                bool clip = false;
                // For the selected link, output is clipped to SelectRect shrunk by 2 pixels per
                // side, e.g. 100x22 becomes 96x18; the previous clip is saved here and put back at
                // the end.
                if(link.DrawParameters.SelectionInfo.SelectedLink == link.ItemLink) {
                    Rectangle rect = link.SelectRect;
                    rect.Inflate(-2, -2);
                    region = g.Clip;
                    g.SetClip(rect);
                    clip = true;
                }
                Size size = editInfo.EditViewInfo.Bounds.Size;
                // A zero size skips painting, because a Bitmap cannot be created with a zero width
                // or height.
                if(size.Width > 0 && size.Height > 0) {
                    Bitmap image = new Bitmap(size.Width, size.Height, g);
                    Graphics gImage = Graphics.FromImage(image);
                    DorleMex.Utils.Paint.XPaint oldXPaint = DorleMex.Utils.Paint.XPaint.Graphics;
                    DorleMex.Utils.Paint.XPaint.Graphics = standardPainter;
                    // The finally block restores the previous XPaint.Graphics even if the editor
                    // painter throws.
                    try {
                        link.ItemLink.Manager.GetPainter(editInfo.EditViewInfo.Persistent).Paint(gImage, editInfo.EditViewInfo);
                        g.DrawImageUnscaled(image, editInfo.EditRectangle);
                    }
                    finally {
                        DorleMex.Utils.Paint.XPaint.Graphics = oldXPaint;
                    }
                    gImage.Dispose();
                    image.Dispose();
                }
                if(clip) g.SetClip(region, System.Drawing.Drawing2D.CombineMode.Replace);
            }
        }
    }
}
