/*
 * Painters turn a view info computed elsewhere into drawing on the paint Graphics, in a fixed
 * order, so later steps draw over earlier ones. Bar and menu painters paint the background and
 * separators first, then hand each link to its own painter, skipping links that miss the clip
 * rectangle. The form painter fills and frames the window and leaves the caption to the form's
 * title bar element. Each painter casts the view info to its own kind.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars.ViewInfo;

namespace DorleMex.XtraBars.Painters {
	/// <summary>
	/// Draws an element from its view info; sourceInfo is the object the element belongs to.
	/// </summary>
	public class CustomPainter {
		/// <summary>
		/// Draws nothing; subclasses cast info to their own view info type, so passing another kind
		/// throws an InvalidCastException.
		/// </summary>
		public virtual void Draw(PaintEventArgs e, CustomViewInfo info, object sourceInfo) { }
	}

	/// <summary>
	/// A bar: background, drag border, group separators, then each link with its own painter.
	/// </summary>
	public class BarControlPainter : CustomPainter {
		public override void Draw(PaintEventArgs e, CustomViewInfo info, object sourceInfo) {
			BarControlViewInfo vi = (BarControlViewInfo)info;
			Graphics g = e.Graphics;
			BarUtils.FillRectangle(g, vi.BarBackBrush, vi.BarRect);
			if(!vi.DragBorderRect.IsEmpty) DrawDragBorder(g, vi);
			// Separators are drawn before the links, so a link painted over the same pixels hides
			// them.
			foreach(Rectangle sep in vi.Separators) DrawSeparator(g, vi, sep);
			foreach(BarControlViewInfo.BarRowViewInfo row in vi.Rows)
				foreach(BarLinkViewInfo link in row.Links) DrawLink(e, link, sourceInfo);
			// The quick customization link is not in any row and is drawn after them all.
			if(vi.QuickCustomizationLinkInfo != null) DrawLink(e, vi.QuickCustomizationLinkInfo, sourceInfo);
		}
		protected void DrawLink(PaintEventArgs e, BarLinkViewInfo link, object sourceInfo) {
			// Links without a painter or outside the clip rectangle are skipped, so a partial
			// repaint redraws only the links it touches.
			if(link.Painter == null || !e.ClipRectangle.IntersectsWith(link.LinkRect)) return;
			link.Painter.Draw(e, link, sourceInfo);
		}
		/// <summary>
		/// The grip is a column of dots along the drag border.
		/// </summary>
		protected virtual void DrawDragBorder(Graphics g, BarControlViewInfo vi) {
			Rectangle r = vi.DragBorderRect;
			bool vertical = vi.IsVertical;
			// Dots run every 2 pixels from 3 past the start to 3 before the end: a horizontal
			// bar's grip with Y 0 and Bottom 20 gets dots at 3, 5, and so on up to 15, seven in
			// all.
			int start = (vertical ? r.X : r.Y) + 3, end = (vertical ? r.Right : r.Bottom) - 3;
			int center = vertical ? r.Y + r.Height / 2 : r.X + r.Width / 2;
			for(int p = start; p < end; p += 2) {
				if(vertical) BarUtils.DrawLine(g, vi.DrawParameters.DragBorderPen, new Point(p, center - 1), new Point(p, center));
				else BarUtils.DrawLine(g, vi.DrawParameters.DragBorderPen, new Point(center - 1, p), new Point(center, p));
			}
		}
		protected virtual void DrawSeparator(Graphics g, BarControlViewInfo vi, Rectangle r) {
			// A dark line with a light line beside it: across the middle of a vertical bar's
			// separator, inset 2 and 3 pixels at the ends.
			if(vi.IsVertical) {
				int y = r.Y + r.Height / 2;
				BarUtils.DrawLine(g, vi.DrawParameters.SeparatorPen, new Point(r.X + 2, y), new Point(r.Right - 3, y));
				BarUtils.DrawLine(g, vi.DrawParameters.SeparatorLightPen, new Point(r.X + 2, y + 1), new Point(r.Right - 3, y + 1));
			}
			else {
				int x = r.X + r.Width / 2 - 1;
				BarUtils.DrawLine(g, vi.DrawParameters.SeparatorPen, new Point(x, r.Y + 2), new Point(x, r.Bottom - 3));
				BarUtils.DrawLine(g, vi.DrawParameters.SeparatorLightPen, new Point(x + 1, r.Y + 2), new Point(x + 1, r.Bottom - 3));
			}
		}
	}

	/// <summary>
	/// A menu: background with the glyph column, separator lines, then the links.
	/// </summary>
	public class SubMenuControlPainter : CustomPainter {
		public override void Draw(PaintEventArgs e, CustomViewInfo info, object sourceInfo) {
			SubMenuControlViewInfo vi = (SubMenuControlViewInfo)info;
			Graphics g = e.Graphics;
			Image background = vi.BarControl.Manager.SubMenuBackgroundImage;
			// A background image is stretched over the whole menu and replaces the plain fill.
			if(background != null) g.DrawImage(background, vi.BarRect);
			else BarUtils.FillRectangle(g, vi.DrawParameters.SubMenuBackGroundBrush, vi.BarRect);
			Rectangle glyphColumn = new Rectangle(vi.BarRect.X + vi.DrawParameters.SubMenuBorderIndent, vi.BarRect.Y, vi.GlyphColumnWidth, vi.BarRect.Height);
			BarUtils.FillRectangle(g, vi.DrawParameters.SubMenuGlyphBackGroundBrush, glyphColumn);
			foreach(Rectangle sep in vi.Separators) {
				int y = sep.Y + sep.Height / 2;
				// Menu separators start past the glyph column plus its indent and stop one pixel
				// before the right edge.
				BarUtils.DrawLine(g, vi.DrawParameters.SeparatorPen, new Point(glyphColumn.Right + vi.DrawParameters.SubMenuGlyphHorzIndent, y), new Point(sep.Right - 1, y));
			}
			foreach(BarLinkViewInfo link in vi.Links) {
				if(link.Painter == null || !e.ClipRectangle.IntersectsWith(link.LinkRect)) continue;
				link.Painter.Draw(e, link, sourceInfo);
			}
		}
	}

	/// <summary>
	/// The window around a floating bar or a menu: background, border and, when shown, the title bar.
	/// </summary>
	public class BarControlFormPainter : CustomPainter {
		public override void Draw(PaintEventArgs e, CustomViewInfo info, object sourceInfo) {
			BarControlFormViewInfo vi = (BarControlFormViewInfo)info;
			Graphics g = e.Graphics;
			BarUtils.FillRectangle(g, vi.FormBackBrush, vi.WindowRect);
			BarUtils.DrawRectangle(g, vi.DrawParameters.FloatingBorderPen, vi.WindowRect);
			// The caption is drawn only when the view info asks for it and the form has a title
			// bar element.
			if(vi.IsShowCaption && vi.ControlForm != null && vi.ControlForm.TitleBar != null) vi.ControlForm.TitleBar.Draw(g);
		}
	}
}
