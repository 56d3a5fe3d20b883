/*
 * Lays out the quick customization link on a bar. It is highlighted while its link is Opened, and
 * it always uses the small right arrow. The arrow sits near the left edge on vertical bars and
 * near the bottom on horizontal ones. When DrawExpandMark is set, a mark rectangle of the same
 * width is placed opposite the arrow.
 */
namespace DorleMex.XtraBars.ViewInfo {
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
	using DorleMex.XtraEditors.Drawing;
	using System.Drawing.Drawing2D;
	public class BarQuickCustomizationLinkViewInfo : BarCustomContainerLinkViewInfo {
		public Rectangle RealMarkRect;
		public bool DrawExpandMark;
		public BarQuickCustomizationLinkViewInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters, link) {
			DrawExpandMark = false;
		}
		public override bool IsShowLinkHighlighted {
			get {
				bool res = base.IsShowLinkHighlighted;
				if(!res) {
					BarQuickCustomizationItemLink quickLink = ItemLink as BarQuickCustomizationItemLink;
					// Falls back to the link's Opened flag, so the link stays highlighted while
					// Opened is true.
					return quickLink.Opened;
				}
				return res;
			}
		}
		public override bool IsShowSmallRightArrow { get { return true; } }
		public override bool IsShowRightArrow { get { return false; } }
		protected override void CalcArrowRect(Rectangle r) {
			// Reset first, so the mark stays empty when the arrow is empty or DrawExpandMark is
			// false.
			RealMarkRect = Rectangle.Empty;
			base.CalcArrowRect(r);
			if(RealArrowRect.IsEmpty) return;
			bool vertical = (BarControl.BarViewInfo as BarControlViewInfo).IsVertical;
			if(vertical) {
				RealArrowRect.X = r.Left + 2;
				// The arrow is centered vertically; for example, r.Y 0, height 20 and arrow width
				// 8 give Y 6.
				RealArrowRect.Y =  r.Y + (r.Height - DrawParameters.BarRealArrowWidth) / 2;
			}
			else {
				// For example, r.Bottom 24 with arrow width 8 gives Y 14.
				RealArrowRect.Y = r.Bottom - DrawParameters.BarRealArrowWidth - 2; 
			}
			if(DrawExpandMark) {
				RealMarkRect = RealArrowRect;
				if(vertical) {
					// For example, r.Right 30 with arrow width 8 gives X 18, on the side opposite
					// the arrow.
					RealMarkRect.X = r.Right - RealArrowRect.Width - 4;
					RealMarkRect.Y -= 1;
					RealMarkRect.Width = RealArrowRect.Width;
				} else {
					RealMarkRect.X -= 1;
					// On horizontal bars the mark sits 4 pixels below the top, shifted 1 pixel
					// left of the arrow.
					RealMarkRect.Y = r.Y + 4;
					RealMarkRect.Width = RealArrowRect.Width;
				}
			}
		}
	}
}
