/*
 * Lays out a popup menu as one column of links and answers link lookups over it. The shared Layout
 * measures every visible link and takes the widest line as the menu width. When applying, it
 * places each link, widens it to that width, and records the separators and the glyph column
 * width. CalcViewInfo clears the old layout first, and the measuring calls ignore any width passed
 * in.
 */
using System;
using System.Collections;
using System.Drawing;
using DorleMex.XtraBars.Controls;

namespace DorleMex.XtraBars.ViewInfo {
	/// <summary>
	/// Layout of a menu: one link per line, all as wide as the widest, with a separator line before a
	/// link that begins a group.
	/// </summary>
	public class SubMenuControlViewInfo : CustomBarControlViewInfo {
		public ArrayList Links = new ArrayList();
		public ArrayList Separators = new ArrayList();
		/// <summary>
		/// The widest glyph of any link plus the glyph indent on both sides.
		/// </summary>
		public int GlyphColumnWidth;
		public SubMenuControlViewInfo(BarDrawParameters parameters, CustomBarControl bar) : base(parameters, bar) { }
		public override void Clear() {
			if(Links != null) Links.Clear();
			if(Separators != null) Separators.Clear();
			GlyphColumnWidth = 0;
			base.Clear();
		}
		public override Size CalcBarSize(Graphics g, object sourceObject, int width) {
			return Layout(g, sourceObject, Point.Empty, false);
		}
		internal override Size CalcMinSize(Graphics g, object sourceObject) { return CalcBarSize(g, sourceObject, -1); }
		public override void CalcViewInfo(Graphics g, object sourceObject, Rectangle r) {
			Clear();
			SourceObject = sourceObject;
			BarRect = r;
			Layout(g, sourceObject, r.Location, true);
			ready = true;
		}
		Size Layout(Graphics g, object sourceObject, Point origin, bool apply) {
			int indent = DrawParameters.SubMenuBorderIndent;
			ArrayList infos = new ArrayList();
			// The content of a menu is never narrower than 100 pixels.
			int width = 100, height = 0;
			foreach(BarItemLink link in BarControl.VisibleLinks) {
				BarLinkViewInfo vi = link.CreateViewInfoCore();
				vi.ParentViewInfo = this;
				Size size = vi.CalcLinkSize(sourceObject, g);
				// The arrow column is kept free on every line so shortcuts and arrows line up, and a
				// shortcut keeps a gap from its caption.
				int gap = link.ShortCut != System.Windows.Forms.Keys.None ? DrawParameters.SubMenuShortCutIndent : 0;
				// A 120-pixel link with a shortcut needs 120 + 20 + 12 = 152 pixels with the
				// default indents.
				width = Math.Max(width, size.Width + gap + DrawParameters.SubMenuArrowWidth);
				// The first link gets no separator even when it begins a group.
				int sep = link.BeginGroup && infos.Count > 0 ? DrawParameters.SubMenuSeparatorHeight : 0;
				infos.Add(new object[] { vi, height + sep, size, sep });
				height += sep + size.Height;
			}
			// An empty menu still gets the height of one line.
			if(infos.Count == 0) height = BarControl.Manager.ItemsFontCore.Height + 2 * DrawParameters.SubMenuItemVertIndent;
			Size res = new Size(width + 2 * indent, height + 2 * indent);
			if(!apply) return res;
			foreach(object[] item in infos) {
				BarLinkViewInfo vi = (BarLinkViewInfo)item[0];
				Size size = (Size)item[2];
				int y = origin.Y + indent + (int)item[1];
				// A separator fills the gap above its link across the full menu width.
				if((int)item[3] > 0) Separators.Add(new Rectangle(origin.X + indent, y - (int)item[3], width, (int)item[3]));
				vi.CalcViewInfo(g, sourceObject, new Rectangle(origin.X + indent, y, size.Width, size.Height));
				// Each link is laid out at its own size first, then given the common width through
				// UpdateLinkWidthInSubMenu.
				vi.UpdateLinkWidthInSubMenu(width);
				vi.ItemLink.linkViewInfo = vi;
				vi.ItemLink.barControl = BarControl;
				GlyphColumnWidth = Math.Max(GlyphColumnWidth, vi.GlyphRect.Width + DrawParameters.SubMenuGlyphHorzIndent * 2);
				Links.Add(vi);
			}
			return res;
		}
		public override BarLinkViewInfo GetLinkViewInfo(BarItemLink link, LinkViewInfoRange infoRange) {
			foreach(BarLinkViewInfo vi in Links) if(vi.ItemLink == link) return vi;
			return null;
		}
		public override BarLinkViewInfo GetLinkViewInfoByPoint(Point p, bool includeSeparator) {
			// Only link rectangles are tested, so a point on a separator finds no link.
			foreach(BarLinkViewInfo vi in Links) if(vi.LinkRect.Contains(p)) return vi;
			return null;
		}
		internal override BarLinkViewInfo GetNextLinkViewInfo(BarItemLink link) {
			// Moving past the last link wraps to the first, and an unknown link also gives the
			// first.
			for(int i = 0; i < Links.Count; i++) if(((BarLinkViewInfo)Links[i]).ItemLink == link) return (BarLinkViewInfo)Links[(i + 1) % Links.Count];
			return Links.Count > 0 ? (BarLinkViewInfo)Links[0] : null;
		}
		public override Brush BarBackBrush { get { return DrawParameters.SubMenuBackGroundBrush; } }
	}
}
