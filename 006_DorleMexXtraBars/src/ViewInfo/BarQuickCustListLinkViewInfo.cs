/*
 * Measures and lays out a menu link that embeds a second view info, built from the item's
 * customizing link and drawn as an in-menu link with its glyph always shown. The inner view info
 * gets this link's width and rectangle minus the base glyph width. The reported glyph area is
 * widened to span both glyphs.
 */
using System;
using System.Drawing;
using DorleMex.Utils;
using System.Windows.Forms;
using DorleMex.Utils.Drawing;
using DorleMex.Utils.Paint;
using DorleMex.Skins;
using DorleMex.Utils.Menu;
using DorleMex.Utils.Drawing.Helpers;
using DorleMex.XtraBars.Utils;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Repository;
namespace DorleMex.XtraBars.ViewInfo {
	public class BarQuickCustListLinkViewInfo : BarButtonLinkViewInfo {
		internal BarLinkViewInfo linkViewInfo;
		public BarQuickCustListLinkViewInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters, link) {
			this.linkViewInfo = ItemLink.CustomizingLink.CreateViewInfoCore();
			this.linkViewInfo.IsLinkInMenu = true;
			this.linkViewInfo.AlwaysDrawGlyph = true;
		}
		BarQuickCustListItemLink ItemLink { get { return base.ItemLink as BarQuickCustListItemLink; } }
		public override void UpdateLinkWidthInSubMenu(int linkWidth) {
			// The inner link gets the width minus the base glyph column. GlyphRect is narrowed
			// only after the base call, by the inner glyph width plus 2.
			this.linkViewInfo.UpdateLinkWidthInSubMenu(linkWidth - base.GlyphSize.Width);
			base.UpdateLinkWidthInSubMenu(linkWidth);
			GlyphRect.Width -= this.linkViewInfo.GlyphSize.Width + 2;
		}
		public override Size CalcLinkSize(object sourceObject, Graphics g) {
			// The parent is passed on before measuring, so the inner link is measured against the
			// same parent.
			linkViewInfo.ParentViewInfo = ParentViewInfo;
			Size size = this.linkViewInfo.CalcLinkSize(sourceObject, g);
			// Height is at least 22. For example, an inner size of 100x18 with a 16-wide base
			// glyph gives 116x22.
			size.Height = Math.Max(size.Height, 22);
			size.Width += base.GlyphSize.Width;
			return size;
		}
		public override void CalcViewInfo(Graphics g, object sourceObject, Rectangle r) {
			Rectangle rr = r;
			rr.Width -= base.GlyphSize.Width;
			this.linkViewInfo.CalcViewInfo(g, sourceObject, rr);
			base.CalcViewInfo(g, sourceObject, r);
		}
		public override Size GlyphSize {
			get {
				Size rs = base.GlyphSize;
				// With base and inner glyphs both 16 wide, this gives 33 before the glyph size
				// event handlers adjust it.
				rs.Width += this.linkViewInfo.GlyphSize.Width + 1;
				rs = RaiseGlyphSizeEvent(rs);
				return rs;
			}
		}
	}
}
