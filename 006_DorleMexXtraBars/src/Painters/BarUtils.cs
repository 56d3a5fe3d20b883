using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using DorleMex.XtraBars.ViewInfo;
using ArrowDirection = DorleMex.XtraBars.ViewInfo.ArrowDirection;

namespace DorleMex.XtraBars.Painters {
	/// <summary>
	/// Drawing steps the link painters share.
	/// </summary>
	public class BarUtils {
		BarUtils() { }
		public static void FillRectangle(Graphics g, Brush brush, Rectangle r) {
			if(r.Width <= 0 || r.Height <= 0) return;
			g.FillRectangle(brush, r);
		}
		/// <summary>
		/// The outline lies inside r: a 10x10 rectangle gets its lines on pixels 0 and 9.
		/// </summary>
		public static void DrawRectangle(Graphics g, Pen pen, Rectangle r) {
			if(r.Width <= 0 || r.Height <= 0) return;
			g.DrawRectangle(pen, r.X, r.Y, r.Width - 1, r.Height - 1);
		}
		public static void DrawLine(Graphics g, Pen pen, Point p1, Point p2) { g.DrawLine(pen, p1, p2); }
		public static void DrawString(Graphics g, string s, Font font, Brush brush, Rectangle r, StringFormat format) {
			if(s == null || s.Length == 0 || r.Width <= 0 || r.Height <= 0) return;
			g.DrawString(s, font, brush, r, format);
		}
		/// <summary>
		/// Size of the text in one line; maxWidth 0 means no limit.
		/// </summary>
		public static SizeF CalcTextSize(Graphics g, string s, Font font, int maxWidth, StringFormat format) {
			if(s == null) s = "";
			SizeF area = new SizeF(maxWidth > 0 ? maxWidth : 100000, 100000);
			SizeF res = g.MeasureString(s, font, area, format);
			return new SizeF((float)Math.Ceiling(res.Width), (float)Math.Ceiling(res.Height));
		}
		/// <summary>
		/// A filled triangle inside the size x size square at p, pointing the given way.
		/// </summary>
		public static void DrawArrow(Graphics g, Brush brush, Point p, int size, ArrowDirection direction) {
			int half = (size + 1) / 2;
			Point[] pts;
			switch(direction) {
				case ArrowDirection.Down: {
					int y = p.Y + (size - half) / 2;
					pts = new Point[] { new Point(p.X, y), new Point(p.X + size, y), new Point(p.X + size / 2, y + half) };
					break;
				}
				case ArrowDirection.Up: {
					int y = p.Y + (size - half) / 2 + half;
					pts = new Point[] { new Point(p.X, y), new Point(p.X + size, y), new Point(p.X + size / 2, y - half) };
					break;
				}
				case ArrowDirection.Right: {
					int x = p.X + (size - half) / 2;
					pts = new Point[] { new Point(x, p.Y), new Point(x, p.Y + size), new Point(x + half, p.Y + size / 2) };
					break;
				}
				default: {
					int x = p.X + (size - half) / 2 + half;
					pts = new Point[] { new Point(x, p.Y), new Point(x, p.Y + size), new Point(x - half, p.Y + size / 2) };
					break;
				}
			}
			g.FillPolygon(brush, pts);
		}
		/// <summary>
		/// Two chevrons pointing the given way, the mark of hidden links.
		/// </summary>
		public static void DrawMark(Graphics g, Pen pen, Point p, int size, ArrowDirection direction) {
			int half = Math.Max(2, size / 2);
			for(int k = 0; k < 2; k++) {
				int o = k * 3;
				if(direction == ArrowDirection.Right) {
					g.DrawLine(pen, p.X + o, p.Y, p.X + o + half, p.Y + half);
					g.DrawLine(pen, p.X + o + half, p.Y + half, p.X + o, p.Y + 2 * half);
				}
				else {
					g.DrawLine(pen, p.X, p.Y + o, p.X + half, p.Y + o + half);
					g.DrawLine(pen, p.X + half, p.Y + o + half, p.X + 2 * half, p.Y + o);
				}
			}
		}
		/// <summary>
		/// A lowered frame around the link when its item has a border.
		/// </summary>
		public static void DrawBarLinkBorder(Graphics g, BarLinkViewInfo info) {
			Rectangle r = info.BorderRect;
			if(r.IsEmpty || info.BorderStyle == BarItemBorderStyle.None) return;
			BarDrawParameters dp = info.DrawParameters;
			g.DrawLine(dp.ItemBorderDarkPen, r.X, r.Y, r.Right - 1, r.Y);
			g.DrawLine(dp.ItemBorderDarkPen, r.X, r.Y, r.X, r.Bottom - 1);
			g.DrawLine(dp.ItemBorderLightPen, r.X, r.Bottom - 1, r.Right - 1, r.Bottom - 1);
			g.DrawLine(dp.ItemBorderLightPen, r.Right - 1, r.Y, r.Right - 1, r.Bottom - 1);
		}
		/// <summary>
		/// A thick line before the link a dragged link would be dropped in front of.
		/// </summary>
		public static void DrawBarLinkDropMark(Graphics g, BarLinkViewInfo info) {
			if(info.DrawParameters.SelectionInfo.DropSelectedLink != info.ItemLink) return;
			Rectangle r = info.LinkRect;
			using(Pen pen = new Pen(SystemColors.ControlText, 2)) {
				if(info.IsLinkInMenu || info.IsVertical) g.DrawLine(pen, r.X, r.Y + 1, r.Right, r.Y + 1);
				else g.DrawLine(pen, r.X + 1, r.Y, r.X + 1, r.Bottom);
			}
		}
		/// <summary>
		/// While the bars are customized, the selected link gets a black frame and r shrinks inside it.
		/// </summary>
		public static void DrawSelectedFrame(Graphics g, BarLinkViewInfo info, ref Rectangle r) {
			if(!info.ItemLink.Manager.IsCustomizing || info.DrawParameters.SelectionInfo.SelectedLink != info.ItemLink) return;
			using(Pen pen = new Pen(SystemColors.ControlText, 2)) g.DrawRectangle(pen, r.X + 1, r.Y + 1, r.Width - 2, r.Height - 2);
			r.Inflate(-2, -2);
		}
		/// <summary>
		/// The item's image, grey when the link is disabled; a checked menu link without an image shows a
		/// check mark, one with an image a frame around it.
		/// </summary>
		public static void DrawBarLinkGlyph(Graphics g, BarLinkViewInfo info, bool highlighted, bool check) {
			Rectangle r = info.GlyphRect;
			if(r.IsEmpty) return;
			Image image = info.ItemLink.Image;
			BarDrawParameters dp = info.DrawParameters;
			if(check) {
				Rectangle cr = r;
				cr.Inflate(1, 1);
				BarUtils.FillRectangle(g, highlighted ? dp.BarItemCheckedPressedBackBrush : dp.BarItemCheckedBackBrush, cr);
				BarUtils.DrawRectangle(g, dp.BarItemHighLightBorderPen, cr);
			}
			if(image == null) {
				if(check) DrawCheckMark(g, info.ItemLink.Enabled ? dp.BarItemForeBrush : dp.BarItemDisabledForeBrush, r);
				return;
			}
			int x = r.X + (r.Width - dp.ImageShadowIndent - image.Width) / 2, y = r.Y + (r.Height - dp.ImageShadowIndent - image.Height) / 2;
			if(!info.ItemLink.Enabled) ControlPaint.DrawImageDisabled(g, image, x, y, Color.Transparent);
			else g.DrawImage(image, x, y, image.Width, image.Height);
		}
		static void DrawCheckMark(Graphics g, Brush brush, Rectangle r) {
			int cx = r.X + r.Width / 2, cy = r.Y + r.Height / 2;
			Point[] pts = new Point[] { new Point(cx - 4, cy - 1), new Point(cx - 2, cy + 1), new Point(cx + 3, cy - 4), new Point(cx + 3, cy - 1), new Point(cx - 2, cy + 4), new Point(cx - 4, cy + 2) };
			g.FillPolygon(brush, pts);
		}
		public static void DrawBarLinkCaption(Graphics g, BarLinkViewInfo info) {
			if(!info.IsShowCaption || info.TextRect.IsEmpty) return;
			Brush brush = info.ItemLink.Enabled ? info.DrawParameters.BarItemForeBrush : info.DrawParameters.BarItemDisabledForeBrush;
			DrawString(g, info.ItemLink.DisplayCaption, info.ItemLink.Font, brush, info.TextRect, info.LinkCaptionStringFormat);
		}
		/// <summary>
		/// Fills the link's extra rectangles with the background of their kind.
		/// </summary>
		public static void DrawRectangles(Graphics g, BarLinkViewInfo info, object sourceInfo) {
			foreach(RectInfo ri in info.Rectangles) {
				Brush brush = ri.Type == RectInfoType.SubMenuBackGround ? info.DrawParameters.SubMenuBackGroundBrush : info.BarBackBrush;
				FillRectangle(g, brush, ri.Rect);
			}
		}
		/// <summary>
		/// A highlighted drop-down button on a bar shows the line between its button and its arrow.
		/// </summary>
		public static void DrawBarLinkRectangles(Graphics g, BarLinkViewInfo info, object sourceInfo) {
			if(info.ArrowRect.IsEmpty || info.IsLinkInMenu || !(info.IsShowLinkHighlighted || info.IsShowLinkPressed)) return;
			Rectangle r = info.ArrowRect;
			g.DrawLine(info.DrawParameters.BarItemHighLightBorderPen, r.X, r.Y + 1, r.X, r.Bottom - 2);
		}
		static KeysConverter keysConverter = new KeysConverter();
		internal static string GetShortCutText(Keys keys) {
			if(keys == Keys.None) return "";
			return keysConverter.ConvertToString(keys);
		}
	}
}
