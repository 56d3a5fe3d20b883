/*
 * Declares click event arguments that add nothing to their base, passing all three constructor
 * integers to it unchanged and in order.
 */
using System.Windows.Forms;
namespace DorleMex.XtraEditors.Controls {
	public class ButtonClickEventArgs : ButtonPressedEventArgs {
		public ButtonClickEventArgs(int b, int xx, int yy) : base(b, xx, yy) { }
	}
}
