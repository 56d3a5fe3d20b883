/*
 * Lays out an expander link as a short strip at the bottom of its link rectangle, with an arrow
 * mark centered in that strip; it reports no caption width or glyph height and is flagged as a
 * recent link. The mark is placed again whenever the submenu width changes.
 */
using DorleMex.XtraBars;
namespace DorleMex.XtraBars.ViewInfo {
	using System.Drawing;
	using System.Windows.Forms;

	public class BarRecentExpanderItemLinkViewInfo : BarLinkViewInfo {
		public BarRecentExpanderItemLinkViewInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters, link) {
		}
		public Rectangle RealMarkRect;
		public override void UpdateLinkWidthInSubMenu(int linkWidth) {
			base.UpdateLinkWidthInSubMenu(linkWidth);
			CalcArrowRect(LinkRect);
		}
		
		protected override void CalcRects(Graphics g, object sourceObject, ref Rectangle r, bool horz) {
			LinkRect = r;
			// The strip height is two arrow widths plus 2, so an arrow width of 4 gives 10, plus
			// the vertical border sizes when a border is drawn.
			int arrowW = DrawParameters.BarRealArrowWidth * 2 + 2;
			if(BorderStyle != BarItemBorderStyle.None) arrowW += BorderSize.Y + BorderSize.Height;
			r.Height = arrowW;
			r.Y = LinkRect.Bottom - arrowW;
			if(BorderStyle != BarItemBorderStyle.None) {
				BorderRect = r;
				r.X += BorderSize.X;
				r.Width -= (BorderSize.X + BorderSize.Width);
				r.Y += BorderSize.Y;
				r.Height -= (BorderSize.Y + BorderSize.Height);
			}
			SelectRect = r;
		}

		protected override Size CalcCaptionSize(Graphics g) {
			return new Size(0, DrawParameters.BarRealArrowWidth * 2 + 2);
		}
		
		public override Size GlyphSize { get { return new Size(base.GlyphSize.Width, 0); } }
		
		protected override void CalcArrowRect(Rectangle r) { 
			RealMarkRect = r;
			// Centering example: for a rect 20 wide and an arrow width of 4, X moves right by 8.
			RealMarkRect.X += (r.Width - DrawParameters.BarRealArrowWidth) / 2;
			RealMarkRect.Width = DrawParameters.BarRealArrowWidth;
			RealMarkRect.Height = DrawParameters.BarRealArrowWidth;
			RealMarkRect.Y = r.Bottom - (DrawParameters.BarRealArrowWidth + 4);
		}
		
		protected override void UpdateLinkInfo(object sourceObject) {
			base.UpdateLinkInfo(sourceObject);
			IsRecentLink = true;
		}
	}
}
