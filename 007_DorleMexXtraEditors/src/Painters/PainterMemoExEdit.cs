/*
 * Paints a centered icon in place of the text when ShowIcon is set and images exist, drawing
 * nothing if the rectangle is too narrow; otherwise paints as the popup base does.
 */
using System.Drawing;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.Utils;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors.Repository;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.Painters {
  public class PainterMemoExEdit : PainterPopup {
    public override void PaintEditorForeground(Graphics g, TextEditViewInfo vi) {
        PersistentMemoExEdit p = vi.Persistent as PersistentMemoExEdit;
      if(vi != null && p.ShowIcon && p.mainImages != null) {
        // Image 1 marks empty display text, image 0 any other text.
        int index = vi.DisplayText == "" ? 1:0;
        // Centering rounds up: a 20-pixel rect and a 16-pixel image give offset (20 - 16 + 1) / 2
        // = 2.
        Point imgLocation = new Point(
          vi.EditRect.X + (vi.EditRect.Width - p.mainImages.ImageSize.Width + 1) / 2,
          vi.EditRect.Y + (vi.EditRect.Height - p.mainImages.ImageSize.Height + 1) / 2);
        if(vi.EditRect.Width > p.mainImages.ImageSize.Width - 2)
          XPaint.Graphics.DrawImage(g, p.mainImages.Images[index], imgLocation);
      }
      else {
        base.PaintEditorForeground(g, vi);
      }
    }
    public PainterMemoExEdit()
      : base() {
    }
  }
}
