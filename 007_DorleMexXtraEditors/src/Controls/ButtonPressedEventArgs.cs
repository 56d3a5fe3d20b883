/*
 * Carries a pressed button's number and its X and Y coordinates to event handlers; the constructor
 * sets all three, and they are read-only afterwards.
 */
using System;
using System.Drawing.Design;
using DorleMex.Utils.Editors;
using DorleMex.Utils;

namespace DorleMex.XtraEditors.Controls {
	public class ButtonPressedEventArgs : EventArgs {
		int	button = -1;
		int x = -1;
		int y = -1;

		public ButtonPressedEventArgs(int b, int xx, int yy) {
			this.button = b;
			this.x = xx;
			this.y = yy;
		}

		public int Button { get { return button; } }
		public int X { get { return x; } }
		public int Y { get { return y; } }
	}
}
