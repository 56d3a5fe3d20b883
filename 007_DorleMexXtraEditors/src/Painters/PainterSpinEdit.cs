/*
 * Paints the spin editor like a button editor, then fills the one-pixel divider between the spin
 * halves, as computed by SpinEditViewInfo, with the system control colour.
 */
namespace DorleMex.XtraEditors.Painters {
	using System.Drawing;
	using System.Windows.Forms;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.Utils.Paint;
	
	public class PainterSpinEdit : PainterButtonEdit {
		protected override Brush DrawAdditionalRectangles(Graphics g, DorleMex.XtraEditors.ViewInfo.ButtonEditViewInfo bvi) {
			Brush res = base.DrawAdditionalRectangles(g, bvi);
			if(!(bvi as SpinEditViewInfo).MiddleLine.IsEmpty) 
				XPaint.Graphics.FillRectangle(g, SystemBrushes.Control,  (bvi as SpinEditViewInfo).MiddleLine);
			return res;
		}
	}	
}
