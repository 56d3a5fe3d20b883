/*
 * Measures a memo editor's height, either from a fixed line count or from its text wrapped to a
 * given width.
 */
using System.Drawing;
using DorleMex.Utils;
using DorleMex.XtraEditors.Base;
using DorleMex.XtraEditors.Registrator;
using DorleMex.Utils.Handler;
using DorleMex.XtraEditors.Drawing;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.ViewInfo {
	internal class MemoEditViewInfo: TextEditViewInfo, IHeightAdaptable {
		public MemoEditViewInfo(PersistentBaseEdit persistent) : base(persistent) { }
		protected override int TextHeightByFont(int calculatedHeight) {
			// Example: a 13-pixel font and LinesCount 4 give 52.
			if ((Persistent as PersistentMemoEdit).LinesCount > 0)
				return Style.Font.Height * (Persistent as PersistentMemoEdit).LinesCount;
			return calculatedHeight;
		}
		int IHeightAdaptable.CalcHeight(System.Drawing.Graphics g, int width) {
			// Returns -1 without a Graphics; otherwise takes the border indent off the width and
			// returns the wrapped text height.
			if(g == null) return -1;
			Size size = new Size(width, 0);
			size = Persistent.BorderStyleTranslated.TransformSize(size, -BorderIndent);
			width = size.Width;
			size = CalcTextSize(g, width);
			return size.Height;
		}
	}
}
