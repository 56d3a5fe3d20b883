using System;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraEditors.Repository;
using DorleMex.XtraEditors.ViewInfo;

namespace DorleMex.XtraBars.ViewInfo {
	/// <summary>
	/// Layout of an edit link: the caption on the left and the editor, of the link's width, on the
	/// right. EditViewInfo is the editor's own view info, computed at the origin so that the painter
	/// can draw it off-screen and copy it into EditRectangle.
	/// </summary>
	public class BarEditLinkViewInfo : BarLinkViewInfo {
		public BaseEditViewInfo EditViewInfo;
		public Rectangle EditRectangle;
		public BarEditLinkViewInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters, link) { }
		BarEditItemLink EditLink { get { return (BarEditItemLink)ItemLink; } }
		int EditHeight { get { return Math.Max(ItemLink.Font.Height + 6, 20); } }
		public override void Clear() {
			EditRectangle = Rectangle.Empty;
			EditViewInfo = null;
			base.Clear();
		}
		public override Size CalcLinkSize(object sourceObject, Graphics g) {
			Size res = base.CalcLinkSize(sourceObject, g);
			res.Width += EditLink.EditWidth + ItemLink.RealBarItemHorzIndent;
			res.Height = Math.Max(res.Height, EditHeight + 4);
			return res;
		}
		public override void CalcViewInfo(Graphics g, object sourceObject, Rectangle r) {
			base.CalcViewInfo(g, sourceObject, r);
			Rectangle sr = SelectRect;
			int indent = ItemLink.RealBarItemHorzIndent;
			int h = Math.Min(EditHeight, sr.Height);
			EditRectangle = new Rectangle(sr.Right - indent - EditLink.EditWidth, sr.Y + (sr.Height - h) / 2, EditLink.EditWidth, h);
			if(!TextRect.IsEmpty) {
				// The caption starts after the glyph and stops before the editor.
				int left = IsLinkInMenu ? TextRect.X : (IsShowGlyph ? GlyphRect.Right + DrawParameters.BarCaptionGlyphIndent : sr.X + indent);
				TextRect.X = left;
				TextRect.Width = Math.Max(0, EditRectangle.X - indent - left);
			}
			UpdateEditViewInfo();
		}
		/// <summary>
		/// Makes the editor's view info again for the item's current value.
		/// </summary>
		internal void UpdateEditViewInfo() {
			EditViewInfo = null;
			RepositoryItem edit = EditLink.Item.Edit;
			if(edit == null || EditRectangle.Width <= 0 || EditRectangle.Height <= 0) return;
			EditViewInfo = edit.Properties.CreateViewInfo();
			EditViewInfo.Update();
			EditViewInfo.DetailLevel = DetailLevel.Full;
			EditViewInfo.EditValue = EditLink.Item.EditValue;
			EditViewInfo.Calc(MouseButtons.None, BarManager.zeroPoint, new Rectangle(Point.Empty, EditRectangle.Size));
		}
	}
}
