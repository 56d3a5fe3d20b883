/*
 * ColorEditViewInfo lays out a colour editor. Calc runs the base layout, carves a colour swatch
 * from the left of EditRect and moves EditRect's left edge past it, so the painter fills the
 * swatch and the text follows it. Compare invalidates the old and new swatch areas when the value
 * or the swatch moves. Assign copies the swatch bounds and brush.
 */
namespace DorleMex.XtraEditors.ViewInfo {
	using System.Drawing;
	using System.Drawing.Text;
	using DorleMex.XtraEditors;
	using DorleMex.Utils;
	using DorleMex.Utils.Drawing;
	using DorleMex.XtraEditors.Persistent;
	using DorleMex.XtraEditors.Controls;
	public class ColorEditViewInfo : PopupViewInfo {
		public Brush ColorBoxBrush;
		public Rectangle ColorBoxBounds;
		public Region ColorBoxFrame = null;
		public ColorEditViewInfo(PersistentBaseEdit pers) : base(pers) {}
		/// <summary>
		/// With ShowColorBox the colour of the value is shown in a box at the left of the text.
		/// </summary>
		public override void Calc(System.Windows.Forms.MouseButtons buttons, Point mousePosition, Rectangle bounds) {
			base.Calc(buttons, mousePosition, bounds);
			ColorBoxBounds = Rectangle.Empty;
			ColorBoxBrush = null;
			PersistentColorEdit p = Persistent as PersistentColorEdit;
			// There is no box when ShowColorBox is off or the edit area is under 6 pixels high;
			// the bounds and brush then stay cleared.
			if(p == null || !p.ShowColorBox || EditRect.Height < 6) return;
			Color color = Color.Empty;
			// Only a Color value or an int ARGB value gives a colour. Anything else, or
			// Color.Empty, shows no box.
			if(EditValue is Color) color = (Color)EditValue;
			else if(EditValue is int) color = Color.FromArgb((int)EditValue);
			if(color.IsEmpty) return;
			int h = EditRect.Height - 4;
			// The box sits 2 pixels in and is twice as wide as it is high, capped at the area
			// width less 4. For example, an EditRect of 100x20 gives h = 16 and a 32x16 box.
			ColorBoxBounds = new Rectangle(EditRect.Left + 2, EditRect.Top + 2, System.Math.Min(2 * h, EditRect.Width - 4), h);
			ColorBoxBrush = BrushSetCollection.GetItem(color).Normal.Brush;
			// The text area starts 4 pixels after the box but never past its own right edge; in
			// the example its left edge moves from L to L+38.
			EditRect = Rectangle.FromLTRB(System.Math.Min(EditRect.Right, ColorBoxBounds.Right + 4), EditRect.Top, EditRect.Right, EditRect.Bottom);
		}
		public override bool Compare(BaseEditViewInfo info) {
			bool res = base.Compare (info);
			ColorEditViewInfo o = info as ColorEditViewInfo;
			if(o != null) {
				// When the value or the box moves, both the old and the new box areas are
				// invalidated.
				if(EditValue != o.EditValue ||
					ColorBoxBounds != o.ColorBoxBounds) {
					if(UpdateRegion != null) {
						UpdateRegion.Union(o.ColorBoxBounds);
						UpdateRegion.Union(ColorBoxBounds);
					}
					res = false;
				}
			}
			return res;
		}
		public override void Assign(BaseEditViewInfo info) {
			base.Assign (info);
			if(info is ColorEditViewInfo) {
				ColorBoxBounds = (info as ColorEditViewInfo).ColorBoxBounds;
				ColorBoxBrush = (info as ColorEditViewInfo).ColorBoxBrush;
			}
		}
	}
}
