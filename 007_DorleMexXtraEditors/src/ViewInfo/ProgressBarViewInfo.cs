/*
 * Computes what PainterProgressBar draws: the filled scale rectangle, its gradient brush, the
 * region left in the back color for the broken style, and the optional caption with its string
 * format. Calc derives all of these from the position and the PersistentProgressBar settings.
 * CalcRegion and its horizontal and vertical helpers cut the broken-style squares out of the
 * client area. Compare treats any change in these values as a difference and adds the editor
 * bounds to UpdateRegion.
 */
namespace DorleMex.XtraEditors.ViewInfo {
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using System.Drawing.Drawing2D;

	using DorleMex.Utils;
	using DorleMex.XtraEditors;
	using DorleMex.XtraEditors.Drawing;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.Persistent;
	using DorleMex.Utils.Drawing;

	public class ProgressBarViewInfo : BaseEditViewInfo {
		internal Rectangle ScaleRect;
		internal Brush ScaleBrush;
		internal Region BrokenScaleRgn;
		internal string ProgressText;
		internal StringFormat ProgressStrFormat;
		internal bool VertKind, SolidViewStyle;
		public int Position {
			// Any edit value that cannot be converted to an int reads as position 0.
			get { int pos = 0; try { pos = Convert.ToInt32(EditValue); } catch { pos = 0; }  return pos; }
		}
		public ProgressBarViewInfo(PersistentBaseEdit persist) : base(persist) {
			EditValue = 0;
			ScaleRect = Rectangle.Empty;
			ScaleBrush = null;
			BrokenScaleRgn = new Region();
			ProgressText = string.Empty;
			ProgressStrFormat = new StringFormat();
			VertKind = false; SolidViewStyle = true;
		}

		protected override Size CalcBestFitCore(Graphics g) {
			Size displaySize = new Size(1, 1);
			// With no title there is no text to fit, so a 1 by 1 size is returned.
			if(!((PersistentProgressBar)Persistent).ShowTitle) return displaySize;
			return base.CalcBestFitCore(g);
		}

		public override void Assign(BaseEditViewInfo viewInfo) {
			base.Assign(viewInfo);
			if(viewInfo is ProgressBarViewInfo) {
				ProgressBarViewInfo vi = viewInfo as ProgressBarViewInfo;
				ScaleRect = vi.ScaleRect;
				ScaleBrush = vi.ScaleBrush;
				BrokenScaleRgn = vi.BrokenScaleRgn;
				ProgressText = vi.ProgressText;
				ProgressStrFormat = vi.ProgressStrFormat;
				VertKind = vi.VertKind;
				SolidViewStyle = vi.SolidViewStyle;
			}
		}
		public override bool Compare(BaseEditViewInfo viewInfo) {
			bool res = base.Compare(viewInfo);
			ProgressBarViewInfo vi = viewInfo as ProgressBarViewInfo;
			if(vi != null){
				if(vi.Position	   != Position  ||
				   vi.ScaleRect    != ScaleRect ||
				  !vi.ScaleBrush.Equals(ScaleBrush) ||
				  !vi.BrokenScaleRgn.Equals(BrokenScaleRgn) ||
				   vi.ProgressText != ProgressText ||
				   vi.VertKind != VertKind ||
				   vi.SolidViewStyle != SolidViewStyle ||
				  !vi.ProgressStrFormat.Equals(ProgressStrFormat)){
					if(UpdateRegion != null) UpdateRegion.Union(Bounds);
					res = false;
				}
			}
			return res;
		}
		public override void Calc(MouseButtons buttons, Point mousePosition, Rectangle bounds) {
			base.Calc(buttons, mousePosition, bounds);
			Rectangle clRect = Persistent.BorderStyleTranslated.ClientRectangle(Bounds);
			PersistentProgressBar p = Persistent as PersistentProgressBar;
			ScaleRect = clRect;
			VertKind = p.ProgressKind == ProgressKind.Vertical;
			SolidViewStyle = p.ProgressViewStyle == ProgressViewStyle.Solid;
			float scalePct;
			// For example, a range of 0 to 200, position 50 and client width 120 give a fraction
			// of 0.25 and a scale 30 pixels wide. A vertical scale grows from the bottom, so its
			// top moves down by the unfilled height.
			if(p.Maximum != p.Minimum && Position != p.Minimum) {
				scalePct = (float)(Position - p.Minimum)/(float)(p.Maximum - p.Minimum);
				if(!VertKind) ScaleRect.Width  = Convert.ToInt32(scalePct * clRect.Width); 
				else {
					ScaleRect.Height = Convert.ToInt32(scalePct * clRect.Height);
					ScaleRect.Y += clRect.Height - ScaleRect.Height;
				}
				if(p.ProgressViewStyle == ProgressViewStyle.Broken) CalcRegion(clRect, p.ProgressKind);
			}else {
				// At the minimum, or when the range is empty, nothing is filled and the whole
				// client area becomes the back-colored region.
				if(!VertKind) ScaleRect.Width = 0; else ScaleRect.Height = 0;
				BrokenScaleRgn = new Region(clRect);
			}
			// An angle of 270 degrees runs the gradient upward, which puts StartColor at the
			// bottom of a vertical bar.
			float angle = VertKind ? (float)270.0 : (float)0.0;
			clRect.Inflate(1, 1);
			// LinearGradientBrush does not accept an empty rectangle, so a zero-sized area falls
			// back to a plain brush in StartColor.
			if(clRect.Width > 0 && clRect.Height > 0)
				ScaleBrush = new LinearGradientBrush(clRect, p.StartColor, p.EndColor, angle);
			else ScaleBrush = BrushSetCollection.GetItem(p.StartColor).Normal.Brush;
			ProgressStrFormat = (StringFormat)Style.StrFormat.Clone();
			if(Style.HAlignment == HorzAlignment.Default) ProgressStrFormat.Alignment = StringAlignment.Center;
			if(VertKind) ProgressStrFormat.FormatFlags |= StringFormatFlags.DirectionVertical;
			else ProgressStrFormat.FormatFlags &= ~StringFormatFlags.DirectionVertical;
			ProgressText = string.Empty;
			if(p.ShowTitle) {
				if(p.PercentView) {
					// For example, a range of 0 to 200 at position 50 gives "25%". An empty range
					// shows "0%".
					float pos = p.Maximum != p.Minimum ? (float)(Position - p.Minimum)/(float)(p.Maximum -p.Minimum) : 0f;
					int percent = Convert.ToInt32(pos*100); 
					ProgressText = percent.ToString() + "%"; 
				}
				else ProgressText = Position.ToString();
			}
		}


		/// <summary>
		/// The region starts as the whole client area, and the squares over the filled part are
		/// excluded from it. That leaves the gaps and the unreached part for the back brush.
		/// Squares sit 2 pixels in from the edges and 2 pixels apart. A horizontal square is as
		/// tall as the client height minus 4 and 62 percent as wide, so a height of 20 gives 16 by
		/// 9 squares placed 11 pixels apart.
		/// </summary>
		private void CalcRegion(Rectangle clientRect, ProgressKind kind) {
			int w, h;
			int indent = 2;
			BrokenScaleRgn = new Region(clientRect);
			if(kind == ProgressKind.Horizontal) {
				h = Math.Max(0, clientRect.Height - indent * 2);
				w = (int)(h * 0.62f);
				CalcHorzRegion(clientRect, new Size(w, h), indent);
			}
			else {
				w = Math.Max(0, clientRect.Width - indent * 2);
				h = (int)(w * 0.62f);
				CalcVertRegion(clientRect, new Size(w, h), indent);
			}
		}
		private void CalcHorzRegion(Rectangle clientRect, Size szSquare, int indent) {
			int x = ScaleRect.Left + indent;
			int y = ScaleRect.Top + indent;
			Rectangle rect = new Rectangle(new Point(x, y), szSquare);
			// Squares are placed left to right while their left edge stays within the inner right
			// edge of the scale, so the last square can reach past the filled width.
			while(x <= ScaleRect.Right - indent) {
				BrokenScaleRgn.Exclude(rect);
				x += szSquare.Width + indent;
				rect.Location = new Point(x, y);
			}
			// Steps back to the last square placed. If it reaches past the inner right edge of the
			// client area, a rectangle cut off at that edge is excluded.
			x -= (szSquare.Width + indent);
			rect.Location = new Point(x, y);
			if(rect.Right > clientRect.Right - indent) {
				rect.Size = new Size(clientRect.Right - indent - rect.Left, szSquare.Height);
				BrokenScaleRgn.Exclude(rect);
			}
		}
		private void CalcVertRegion(Rectangle clientRect, Size szSquare, int indent) {
			int x = ScaleRect.Left + indent;
			// Vertical squares start at the bottom of the scale and move upward, mirroring the
			// horizontal case.
			int y = ScaleRect.Bottom - indent - szSquare.Height;
			Rectangle rect = new Rectangle(new Point(x, y), szSquare);
			while(y + szSquare.Height + indent >= ScaleRect.Top + indent) {
				BrokenScaleRgn.Exclude(rect);
				y -= szSquare.Height + indent;
				rect.Location = new Point(x, y);
			}
			y += (szSquare.Height + indent);
			rect.Location = new Point(x, y);
			if(rect.Top < clientRect.Top + indent) {
				rect.Size = new Size(szSquare.Width, rect.Bottom - clientRect.Top - indent);
				rect.Y = rect.Y + (szSquare.Height - rect.Size.Height);
				BrokenScaleRgn.Exclude(rect);
			}
		}
	}
}
