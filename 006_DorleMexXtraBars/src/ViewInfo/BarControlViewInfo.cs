/*
 * Lays out the links of a bar for a given rectangle and answers hit tests and link lookups over
 * the result. CalcBarSize and CalcMinSize run the shared Layout only to measure, and get a size
 * back. CalcViewInfo clears the old state and runs Layout again to fill Rows, Separators, the drag
 * border and the quick customization link. Each placed link view info is also stored on its
 * BarItemLink along with the bar control. The lookups search only what the last CalcViewInfo
 * placed.
 */
using System;
using System.Collections;
using System.Drawing;
using DorleMex.XtraBars.Controls;

namespace DorleMex.XtraBars.ViewInfo {
	/// <summary>
	/// Layout of a bar: a drag border, then the links in one line, or in several when the bar is
	/// multi-line and the width runs out. A separator goes before a link that begins a group, spring
	/// links share the free width and the quick customization arrow sits at the end.
	/// </summary>
	public class BarControlViewInfo : CustomBarControlViewInfo {
		/// <summary>
		/// One line of links; it is the parent view info of its links.
		/// </summary>
		public class BarRowViewInfo : CustomViewInfo {
			public ArrayList Links = new ArrayList();
			public Rectangle RowRect;
			public BarRowViewInfo(BarDrawParameters parameters, BarControlViewInfo owner) : base(parameters) { ParentViewInfo = owner; }
		}
		public ArrayList Rows = new ArrayList();
		public ArrayList Separators = new ArrayList();
		public Rectangle DragBorderRect, ContentRect;
		public BarLinkViewInfo QuickCustomizationLinkInfo;
		public BarControlViewInfo(BarDrawParameters parameters, CustomBarControl bar) : base(parameters, bar) { }
		/// <summary>
		/// Captions turn with the bar when it is docked left or right.
		/// </summary>
		public bool IsRotateWhenVertical { get { return !BarControl.IsMainMenu; } }
		public override void Clear() {
			if(Rows != null) Rows.Clear();
			if(Separators != null) Separators.Clear();
			DragBorderRect = ContentRect = Rectangle.Empty;
			QuickCustomizationLinkInfo = null;
			base.Clear();
		}
		public override Size CalcBarSize(Graphics g, object sourceObject, int width) {
			// The height is zero, so a vertical bar is measured with no length limit, while a
			// horizontal one is limited to width.
			return Layout(g, sourceObject, new Rectangle(0, 0, width, 0), false);
		}
		/// <summary>
		/// A width of 1 leaves no room on a multi-line horizontal bar, so every link after the
		/// first starts a line of its own.
		/// </summary>
		internal override Size CalcMinSize(Graphics g, object sourceObject) { return CalcBarSize(g, sourceObject, 1); }
		internal override int CalcMinWidth(Graphics g, object sourceObject) { return CalcMinSize(g, sourceObject).Width; }
		public override void CalcViewInfo(Graphics g, object sourceObject, Rectangle r) {
			Clear();
			SourceObject = sourceObject;
			BarRect = r;
			Layout(g, sourceObject, r, true);
			ready = true;
		}
		/// <summary>
		/// Lays the links out in r; width -1 (or r.Width below 1 when measuring) means no limit. With
		/// apply false only the size is worked out.
		/// </summary>
		Size Layout(Graphics g, object sourceObject, Rectangle r, bool apply) {
			bool vertical = IsVertical;
			int indent = DrawParameters.BarIndent;
			// The drag border is reserved only when the bar asks for it and is docked; a bar with
			// DockStyle None gets none.
			int drag = BarControl.Bar != null && BarControl.Bar.DrawDragBorder && BarControl.Bar.DockStyle != BarDockStyle.None ? DrawParameters.BarDragBorderWidth : 0;
			int limit = vertical ? r.Height : r.Width;
			bool unlimited = limit <= 0;
			ArrayList links = new ArrayList(BarControl.VisibleLinks);
			BarItemLink quickLink = BarControl.QuickCustomizationLink;
			BarLinkViewInfo quickInfo = null;
			Size quickSize = Size.Empty;
			if(quickLink != null) {
				quickInfo = quickLink.CreateViewInfoCore();
				quickInfo.ParentViewInfo = this;
				quickSize = quickInfo.CalcLinkSize(sourceObject, g);
				// The measured width is replaced by the arrow width plus 2, which is 13 pixels
				// with the default 11.
				quickSize.Width = DrawParameters.BarArrowWidth + 2;
			}
			int start = indent + drag;
			// Links may run up to end, which keeps the far indent and the quick link free: a
			// 200-pixel horizontal bar with a quick link gives 200 - 2 - 13 = 185.
			int end = unlimited ? int.MaxValue : limit - indent - (quickLink != null ? (vertical ? quickSize.Height : quickSize.Width) : 0);
			ArrayList lines = new ArrayList();
			ArrayList line = null;
			int pos = start, across = 0, maxAlong = 0, lineAcross = 0;
			foreach(BarItemLink link in links) {
				BarLinkViewInfo vi = link.CreateViewInfoCore();
				Size size = vi.CalcLinkSize(sourceObject, g);
				int along = vertical ? size.Height : size.Width;
				// A separator counts only when the line already holds a link, so a group that
				// starts a line gets none.
				int sep = link.BeginGroup && line != null && line.Count > 0 ? DrawParameters.BarSeparatorWidth : 0;
				// Wrapping needs a multi-line bar and a non-empty line, so a link too wide for the
				// room still gets a line to itself. With start 9 and end 185, a grouped 40-pixel
				// link at pos 160 needs 160 + 6 + 40 = 206. The line closes, and the link opens
				// the next line at 9 without its separator.
				if(line != null && line.Count > 0 && BarControl.MultiLine && pos + sep + along > end) {
					lines.Add(line);
					across += lineAcross;
					line = null;
					sep = 0;
				}
				if(line == null) { line = new ArrayList(); pos = start; lineAcross = 0; }
				// Each entry holds the view info, its offset along the bar after its separator,
				// its measured size and the separator width.
				line.Add(new object[] { vi, pos + sep, size, sep });
				pos += sep + along;
				maxAlong = Math.Max(maxAlong, pos);
				lineAcross = Math.Max(lineAcross, vertical ? size.Width : size.Height);
			}
			if(line != null) { lines.Add(line); across += lineAcross; }
			// An empty bar still gets one caption line: the font height plus twice the vertical
			// item indent plus 2.
			if(lines.Count == 0) across = BarControl.Manager.ItemsFontCore.Height + 2 * DrawParameters.BarItemVertIndent + 2;
			across = Math.Max(across, quickLink != null ? (vertical ? quickSize.Width : quickSize.Height) : 0);
			int total = maxAlong + indent + (quickLink != null ? (vertical ? quickSize.Height : quickSize.Width) : 0);
			// With a limit, the length is the limit itself and not the length of the content.
			if(!unlimited) total = limit;
			Size res = vertical ? new Size(across + 2 * indent, total) : new Size(total, across + 2 * indent);
			// DockedWidth and DockedHeight only enlarge a horizontal bar.
			if(BarControl.Bar != null && BarControl.Bar.DockedWidth > 0 && !vertical) res.Width = Math.Max(res.Width, BarControl.Bar.DockedWidth);
			if(BarControl.Bar != null && BarControl.Bar.DockedHeight > 0 && !vertical) res.Height = Math.Max(res.Height, BarControl.Bar.DockedHeight);
			if(!apply) return res;

			ContentRect = Rectangle.Inflate(r, -indent, -indent);
			// The drag border is a strip after the indent: at the left of a horizontal bar, or at
			// the top of a vertical one.
			if(drag > 0) DragBorderRect = vertical ? new Rectangle(r.X, r.Y + indent, r.Width, drag) : new Rectangle(r.X + indent, r.Y, drag, r.Height);
			int acrossPos = (vertical ? r.X : r.Y) + indent;
			foreach(ArrayList l in lines) {
				BarRowViewInfo row = new BarRowViewInfo(DrawParameters, this);
				int rowAcross = 0;
				foreach(object[] item in l) rowAcross = Math.Max(rowAcross, vertical ? ((Size)item[2]).Width : ((Size)item[2]).Height);
				// A single line is stretched to the bar's thickness inside the indents.
				if(lines.Count == 1) rowAcross = Math.Max(rowAcross, (vertical ? r.Width : r.Height) - 2 * indent);
				// Spring links share what the line leaves free.
				int springCount = 0, used = 0;
				foreach(object[] item in l) {
					BarLinkViewInfo vi = (BarLinkViewInfo)item[0];
					// After the loop, used is the far edge of the last link, where the line ends.
					used = (int)item[1] + (vertical ? ((Size)item[2]).Height : ((Size)item[2]).Width);
					if(IsSpring(vi.ItemLink)) springCount++;
				}
				// Springs share free space only when there is a limit.
				int free = !unlimited && springCount > 0 ? Math.Max(0, end - used) : 0;
				int shift = 0;
				foreach(object[] item in l) {
					BarLinkViewInfo vi = (BarLinkViewInfo)item[0];
					Size size = (Size)item[2];
					int along = vertical ? size.Height : size.Width;
					// Each spring takes an equal share of what is left, and the last one gets the
					// remainder: 101 free pixels over two springs give 50 and then 51.
					if(IsSpring(vi.ItemLink)) { int add = free / springCount; along += add; free -= add; springCount--; }
					int p = (int)item[1] + shift + (vertical ? r.Y : r.X);
					Rectangle lr = vertical ? new Rectangle(acrossPos, p, rowAcross, along) : new Rectangle(p, acrossPos, along, rowAcross);
					// shift carries the width added to earlier springs, so the links after them
					// move along by that much.
					shift += along - (vertical ? size.Height : size.Width);
					// The separator lies just before its link, as thick as the separator and as
					// wide as the line.
					if((int)item[3] > 0) Separators.Add(vertical ? new Rectangle(acrossPos, p - (int)item[3], rowAcross, (int)item[3]) : new Rectangle(p - (int)item[3], acrossPos, (int)item[3], rowAcross));
					vi.ParentViewInfo = row;
					vi.CalcViewInfo(g, sourceObject, lr);
					vi.ItemLink.linkViewInfo = vi;
					vi.ItemLink.barControl = BarControl;
					row.Links.Add(vi);
					row.RowRect = Rectangle.Union(row.RowRect.IsEmpty ? lr : row.RowRect, lr);
				}
				Rows.Add(row);
				// Lines are stacked across the bar, each as thick as its thickest link.
				acrossPos += rowAcross;
			}
			if(quickInfo != null) {
				// The quick link takes the far end of the bar over its whole thickness, outside
				// the rows.
				Rectangle qr = vertical ? new Rectangle(r.X, r.Bottom - quickSize.Height, r.Width, quickSize.Height) : new Rectangle(r.Right - quickSize.Width, r.Y, quickSize.Width, r.Height);
				quickInfo.CalcViewInfo(g, sourceObject, qr);
				quickLink.linkViewInfo = quickInfo;
				quickLink.barControl = BarControl;
				QuickCustomizationLinkInfo = quickInfo;
			}
			return res;
		}
		static bool IsSpring(BarItemLink link) {
			BarStaticItem item = link.Item as BarStaticItem;
			return item != null && item.AutoSize == BarStaticItemSize.Spring;
		}
		public override BarLinkViewInfo GetLinkViewInfo(BarItemLink link, LinkViewInfoRange infoRange) {
			foreach(BarRowViewInfo row in Rows)
				foreach(BarLinkViewInfo vi in row.Links) {
					if(vi.ItemLink != link) continue;
					// For Visible, a link not wholly inside the bar gives null at once, and the
					// search goes no further.
					if(infoRange == LinkViewInfoRange.Visible && !BarRect.Contains(vi.LinkRect)) return null;
					return vi;
				}
			if(QuickCustomizationLinkInfo != null && QuickCustomizationLinkInfo.ItemLink == link) return QuickCustomizationLinkInfo;
			return null;
		}
		public override BarLinkViewInfo GetLinkViewInfoByPoint(Point p, bool includeSeparator) {
			// The quick link is tested first.
			if(QuickCustomizationLinkInfo != null && QuickCustomizationLinkInfo.LinkRect.Contains(p)) return QuickCustomizationLinkInfo;
			foreach(BarRowViewInfo row in Rows)
				foreach(BarLinkViewInfo vi in row.Links) {
					Rectangle r = vi.LinkRect;
					// A link that begins a group also takes the separator gap before it, widened
					// backwards by the separator width.
					if(includeSeparator && vi.ItemLink.BeginGroup) {
						if(IsVertical) { r.Y -= DrawParameters.BarSeparatorWidth; r.Height += DrawParameters.BarSeparatorWidth; }
						else { r.X -= DrawParameters.BarSeparatorWidth; r.Width += DrawParameters.BarSeparatorWidth; }
					}
					if(r.Contains(p)) return vi;
				}
			return null;
		}
		internal override BarLinkViewInfo GetNextLinkViewInfo(BarItemLink link) {
			ArrayList all = new ArrayList();
			foreach(BarRowViewInfo row in Rows) all.AddRange(row.Links);
			// Links are walked across rows in order, and the last one wraps to the first. The
			// quick link is never in this cycle.
			for(int i = 0; i < all.Count; i++) if(((BarLinkViewInfo)all[i]).ItemLink == link) return (BarLinkViewInfo)all[(i + 1) % all.Count];
			// A link that is not found gives the first link, or null on an empty bar.
			return all.Count > 0 ? (BarLinkViewInfo)all[0] : null;
		}
	}
}
