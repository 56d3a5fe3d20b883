namespace DorleMex.XtraEditors.Painters {
	using System.Drawing;
	using System.Windows.Forms;

	using DorleMex.Utils;
	using DorleMex.XtraEditors;
	using DorleMex.XtraEditors.Frames;
	using DorleMex.XtraEditors.Drawing;
	using DorleMex.Utils.Drawing;
	using DorleMex.XtraEditors.ViewInfo;
    using DorleMex.Utils.Paint;

    public class PainterProgressBar : PainterBaseEdit {
		#region DrawForeground
		public override Rectangle PaintForeground(Graphics g, BaseEditViewInfo vi) {
			// The scale is drawn before the caption so the text stays on top.
			Rectangle textRect = base.PaintForeground(g, vi);
			ProgressBarViewInfo pbvi = vi as ProgressBarViewInfo;
			if(pbvi.SolidViewStyle)
				DrawSolidProgressBarScale(g, pbvi, textRect);
			else DrawBrokenProgressBarScale(g, pbvi, textRect);
			if(pbvi.ProgressText != string.Empty)
                XPaint.Graphics.DrawString(g, pbvi.ProgressText, pbvi.Style.Font, pbvi.Style.ForeBrush, textRect, pbvi.ProgressStrFormat);
			return textRect;
		}
		protected virtual void DrawSolidProgressBarScale(Graphics g, ProgressBarViewInfo pbvi, Rectangle clientRect) {
			// An empty scale rectangle, with the position at Minimum, is skipped.
			if(!pbvi.ScaleRect.IsEmpty) XPaint.Graphics.FillGradientRectangle(g, pbvi.ScaleBrush, pbvi.ScaleRect);
			// The unreached part, to the right of a horizontal scale or above a vertical one, is
			// filled with the back color.
			if(!pbvi.VertKind && pbvi.ScaleRect.Right != clientRect.Right)
				XPaint.Graphics.FillGradientRectangle(g, pbvi.Style.BackBrush, new Rectangle(pbvi.ScaleRect.Right, 
					clientRect.Top, clientRect.Right - pbvi.ScaleRect.Right, clientRect.Height));
			else if(pbvi.VertKind && pbvi.ScaleRect.Top != clientRect.Top)
				XPaint.Graphics.FillGradientRectangle(g, pbvi.Style.BackBrush, new Rectangle(pbvi.ScaleRect.Left, 
					clientRect.Top, pbvi.ScaleRect.Width, pbvi.ScaleRect.Top - clientRect.Top));
		}
		protected virtual void DrawBrokenProgressBarScale(Graphics g, ProgressBarViewInfo pbvi, Rectangle clientRect) {
			if(pbvi.BrokenScaleRgn != null) {
                // The region holds the gaps between squares plus the unreached part. Everything
                // else in the client area keeps the scale brush, so the area is filled with it
                // first and the region is painted over it (combining two regions is unreliable
                // in the GDI+ of Mono).
                XPaint.Graphics.FillRectangle(g, pbvi.ScaleBrush, clientRect);
                XPaint.Graphics.FillRegion(g, pbvi.Style.BackBrush, pbvi.BrokenScaleRgn);
			}
		}
		#endregion PaintForeground
	}
}
