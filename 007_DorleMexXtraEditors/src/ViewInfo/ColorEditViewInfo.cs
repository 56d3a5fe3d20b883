namespace DorleMex.XtraEditors.ViewInfo {
	using System.Drawing;
	using System.Drawing.Text;
	using DorleMex.XtraEditors;
	using DorleMex.Utils;
	using DorleMex.Utils.Drawing;
	using DorleMex.XtraEditors.Persistent;
	using DorleMex.XtraEditors.Controls;
	/// <summary>
	/// Adds the color swatch brush, bounds and frame to the popup editor's display state.
	/// </summary>
	public class ColorEditViewInfo : PopupViewInfo {
		public Brush ColorBoxBrush;
		public Rectangle ColorBoxBounds;
		public Region ColorBoxFrame = null;
		public ColorEditViewInfo(PersistentBaseEdit pers) : base(pers) {}
		public override bool Compare(BaseEditViewInfo info) {
			bool res = base.Compare (info);
			ColorEditViewInfo o = info as ColorEditViewInfo;
			if(o != null) {
				if(EditValue != o.EditValue ||
					ColorBoxBounds != o.ColorBoxBounds) {
					if(UpdateRegion != null) {
						// Old and new swatch bounds are both invalidated so a moved or resized
						// swatch leaves no trace.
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
				// The brush reference is shared, not copied; ColorBoxFrame is not carried over.
				ColorBoxBrush = (info as ColorEditViewInfo).ColorBoxBrush;
			}
		}
	}
}
