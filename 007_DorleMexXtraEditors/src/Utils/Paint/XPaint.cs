/*
 * Routes the suite's drawing through one replaceable painter, XPaint.Graphics, whose virtual
 * methods skip the call when the Graphics, brush or pen is null or the target area is empty, then
 * hand the work to GDI+. The non-virtual overloads forward to the virtual ones, so a painter put
 * in its place changes all drawing by overriding those. MultiColorDrawString draws parts of a text
 * in their own colours by measuring the text before each part to find where it starts. The Begin
 * and End methods do nothing here and are left for other painters to override.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace DorleMex.Utils.Paint {
	/// <summary>
	/// A part of the text drawn with its own fore and back brush.
	/// </summary>
	public class CharacterRangeWithFormat {
		/// <summary>
		/// First and Length are character positions in the Text of a MultiColorDrawStringParams.
		/// MultiColorDrawString clamps them to that text, so a range that runs past the end is
		/// shortened and one that lies wholly outside it is skipped.
		/// </summary>
		public int First, Length;
		public Brush ForeBrush, BackBrush;
		public CharacterRangeWithFormat(int first, int length, Brush foreBrush, Brush backBrush) {
			First = first; Length = length; ForeBrush = foreBrush; BackBrush = backBrush;
		}
	}
	public class MultiColorDrawStringParams {
		public string Text;
		public Rectangle Bounds;
		public Font Font;
		public Brush BackBrush;
		public StringFormat Format;
		public CharacterRangeWithFormat[] Ranges;
	}

	/// <summary>
	/// The drawing calls every painter of the suite goes through. XPaint.Graphics is the painter
	/// in use; a caller may put another in its place for a while (the bars do so while drawing an
	/// editor off screen).
	/// </summary>
	public class XPaint {
		static XPaint graphics = new XPaint();
		public static XPaint Graphics {
			get { return graphics; }
			// Assigning null puts a new default painter in place, so Graphics never returns null.
			set { graphics = value == null ? new XPaint() : value; }
		}
		public XPaint() { }
		public virtual void BeginPaint(System.Drawing.Graphics g) { }
		public virtual void EndPaint(System.Drawing.Graphics g) { }
		public virtual void BeginCalc(System.Drawing.Graphics g) { }
		public virtual void EndCalc(System.Drawing.Graphics g) { }

		public virtual void FillRectangle(System.Drawing.Graphics g, Brush brush, Rectangle r) {
			// Zero or negative sizes are skipped here, while DrawRectangle below lets a width or
			// height of zero through and rejects only negative ones.
			if(g == null || brush == null || r.Width <= 0 || r.Height <= 0) return;
			g.FillRectangle(brush, r);
		}
		public void FillRectangle(System.Drawing.Graphics g, Brush brush, int x, int y, int width, int height) {
			FillRectangle(g, brush, new Rectangle(x, y, width, height));
		}
		/// <summary>
		/// A gradient brush is laid over the whole rectangle it was built for, so only the given
		/// part of it is filled.
		/// </summary>
		public virtual void FillGradientRectangle(System.Drawing.Graphics g, Brush brush, Rectangle r) {
			FillRectangle(g, brush, r);
		}
		public virtual void FillRegion(System.Drawing.Graphics g, Brush brush, Region region) {
			if(g == null || brush == null || region == null) return;
			g.FillRegion(brush, region);
		}
		public virtual void DrawRectangle(System.Drawing.Graphics g, Pen pen, Rectangle r) {
			if(g == null || pen == null || r.Width < 0 || r.Height < 0) return;
			g.DrawRectangle(pen, r);
		}
		public void DrawImage(System.Drawing.Graphics g, Image image, Point location) {
			if(image == null) return;
			// The whole image is the source and it is drawn at its own size, so it is not scaled.
			DrawImage(g, image, new Rectangle(location, image.Size), new Rectangle(Point.Empty, image.Size), true);
		}
		public void DrawImage(System.Drawing.Graphics g, Image image, Rectangle dest) {
			if(image == null) return;
			DrawImage(g, image, dest, new Rectangle(Point.Empty, image.Size), true);
		}
		public void DrawImage(System.Drawing.Graphics g, Image image, int x, int y, Rectangle source) {
			// The destination takes the size of the source part, so that part is copied without
			// scaling.
			DrawImage(g, image, new Rectangle(x, y, source.Width, source.Height), source, true);
		}
		/// <summary>
		/// A disabled image is drawn in grey.
		/// </summary>
		public virtual void DrawImage(System.Drawing.Graphics g, Image image, Rectangle dest, Rectangle source, bool enabled) {
			if(g == null || image == null || dest.Width <= 0 || dest.Height <= 0) return;
			if(enabled) {
				g.DrawImage(image, dest, source, GraphicsUnit.Pixel);
				return;
			}
			// Each output channel becomes 0.3 R + 0.59 G + 0.11 B, and alpha is halved. For
			// example, opaque pure red (255, 0, 0) comes out as grey of about 77 at alpha 127.5.
			ColorMatrix cm = new ColorMatrix(new float[][] {
				new float[] {0.3f, 0.3f, 0.3f, 0, 0}, new float[] {0.59f, 0.59f, 0.59f, 0, 0},
				new float[] {0.11f, 0.11f, 0.11f, 0, 0}, new float[] {0, 0, 0, 0.5f, 0}, new float[] {0, 0, 0, 0, 1}});
			using(ImageAttributes attr = new ImageAttributes()) {
				attr.SetColorMatrix(cm);
				g.DrawImage(image, dest, source.X, source.Y, source.Width, source.Height, GraphicsUnit.Pixel, attr);
			}
		}
		public virtual void DrawString(System.Drawing.Graphics g, string s, Font font, Brush foreBrush, Rectangle bounds, StringFormat format) {
			if(g == null || string.IsNullOrEmpty(s) || font == null || foreBrush == null || bounds.Width <= 0 || bounds.Height <= 0) return;
			if(format == null) g.DrawString(s, font, foreBrush, bounds);
			else g.DrawString(s, font, foreBrush, bounds, format);
		}
		/// <summary>
		/// Each range gets its back brush under it and its fore brush for the letters; the text
		/// between the ranges is drawn with nothing behind it.
		/// </summary>
		public virtual void MultiColorDrawString(System.Drawing.Graphics g, MultiColorDrawStringParams p) {
			if(g == null || p == null || string.IsNullOrEmpty(p.Text) || p.Font == null) return;
			if(p.BackBrush != null) FillRectangle(g, p.BackBrush, p.Bounds);
			// The format is cloned so that the caller's StringFormat is left untouched when its
			// alignment and flags are overwritten. Near alignment with no wrapping keeps the
			// measured widths in line with where the glyphs land, and MeasureTrailingSpaces makes
			// a prefix such as "ab " count its space.
			StringFormat format = p.Format == null ? new StringFormat() : (StringFormat)p.Format.Clone();
			format.Alignment = StringAlignment.Near;
			format.FormatFlags |= StringFormatFlags.NoWrap | StringFormatFlags.MeasureTrailingSpaces;
			float x = p.Bounds.X;
			// With no ranges, only the back brush is applied.
			if(p.Ranges == null) return;
			foreach(CharacterRangeWithFormat range in p.Ranges) {
				// Clamping example: for Text "Hello", a range with First 3 and Length 10 gives
				// first 3 and length 2, which is "lo". A First of -2 becomes 0.
				int first = Math.Max(0, Math.Min(range.First, p.Text.Length));
				int length = Math.Max(0, Math.Min(range.Length, p.Text.Length - first));
				if(length == 0) continue;
				string prefix = p.Text.Substring(0, first);
				string part = p.Text.Substring(first, length);
				float start = p.Bounds.X + (prefix.Length == 0 ? 0 : MeasureWidth(g, prefix, p.Font, format));
				float width = MeasureWidth(g, part, p.Font, format);
				// The width is cut at the right edge of Bounds. A part that starts at or past that
				// edge gets a width of zero or less and is skipped.
				RectangleF r = new RectangleF(start, p.Bounds.Y, Math.Min(width, p.Bounds.Right - start), p.Bounds.Height);
				if(r.Width <= 0) continue;
				if(range.BackBrush != null) g.FillRectangle(range.BackBrush, r);
				if(range.ForeBrush != null) g.DrawString(part, p.Font, range.ForeBrush, r, format);
				x = r.Right;
			}
		}
		static float MeasureWidth(System.Drawing.Graphics g, string s, Font font, StringFormat format) {
			return g.MeasureString(s, font, new PointF(0, 0), format).Width;
		}
		public virtual void DrawCheckBox(System.Drawing.Graphics g, Rectangle r, ButtonState state) {
			if(g == null || r.Width <= 0 || r.Height <= 0) return;
			ControlPaint.DrawCheckBox(g, r, state);
		}
		public virtual void DrawRadioButton(System.Drawing.Graphics g, Rectangle r, ButtonState state) {
			if(g == null || r.Width <= 0 || r.Height <= 0) return;
			ControlPaint.DrawRadioButton(g, r, state);
		}
	}
}
