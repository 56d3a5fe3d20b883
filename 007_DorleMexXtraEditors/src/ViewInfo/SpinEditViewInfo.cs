/*
 * Lays out the chosen spin button as two adjacent halves with a one-pixel divider and reports
 * which half is active. Calc clears the recorded state before each layout. AddButton records where
 * the lower half landed in Buttons, and GetButtonsNumber reserves the extra slot that the second
 * half needs.
 */
namespace DorleMex.XtraEditors.ViewInfo {
	using System.Drawing;
	using System.Windows.Forms;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.Persistent;

	public class SpinEditViewInfo : ButtonEditViewInfo {
		private Rectangle middleLine = Rectangle.Empty;
		public SpinEditViewInfo(PersistentBaseEdit persist) : base(persist) { }
		/// <summary>
		/// Position in Buttons of the lower half, with the upper half right after it; -1 when no
		/// spin button was laid out.
		/// </summary>
		private int firstSpinButton = -1;
		public Rectangle MiddleLine { get { return middleLine; }}
		public int ActiveSpinButton { 
			get {
				// A manually pressed button wins and is reported as its offset from the lower
				// half. Otherwise the half not marked Disabled is active, and the result is 0 when
				// neither half is disabled.
				if(firstSpinButton != -1) {
					if(ManualPressedButton >= 0) {
						return ManualPressedButton - firstSpinButton;
					}
					if(Buttons[firstSpinButton].State != ButtonStates.Disabled) return 0;
					if(Buttons[firstSpinButton + 1].State != ButtonStates.Disabled) return 1;
				}
				return -1; 
			} 
		}
		public override void Calc(MouseButtons buttons, Point mousePosition, Rectangle bounds) {
			firstSpinButton = -1;
			middleLine = Rectangle.Empty;
			base.Calc(buttons, mousePosition, bounds);
		}
		/// <summary>
		/// The spin button becomes two halves in two slots: the lower (or left) one steps down,
		/// the upper (or right) one steps up, with a line between them. While one half is under
		/// the mouse the other is marked Disabled, which ActiveSpinButton reads.
		/// </summary>
		protected override int AddButton(EditorButton button, Point mousePos, MouseButtons mouseButtons, int realNum, int orderNum) {
			PersistentSpinEdit p = Persistent as PersistentSpinEdit;
			if(p == null || realNum != p.SpinButtonIndex) return base.AddButton(button, mousePos, mouseButtons, realNum, orderNum);
			Rectangle r = button.Bounds;
			EditorButton down = button, up = button.Clone();
			down.BeginUpdates();
			up.BeginUpdates();
			if(p.SpinStyle == SpinStyles.Vertical) {
				// A width of 17 gives two 8-pixel halves at offsets 0 and 9, with the divider at
				// 8. The horizontal case does the same with heights.
				int w = (r.Width - 1) / 2;
				down.Bounds = new Rectangle(r.X, r.Y, w, r.Height);
				up.Bounds = Rectangle.FromLTRB(down.Bounds.Right + 1, r.Y, r.Right, r.Bottom);
				middleLine = new Rectangle(down.Bounds.Right, r.Y, 1, r.Height);
				down.Kind = ButtonPredefines.Left;
				up.Kind = ButtonPredefines.Right;
			}
			else {
				int h = (r.Height - 1) / 2;
				up.Bounds = new Rectangle(r.X, r.Y, r.Width, h);
				down.Bounds = Rectangle.FromLTRB(r.X, up.Bounds.Bottom + 1, r.Right, r.Bottom);
				middleLine = new Rectangle(r.X, up.Bounds.Bottom, r.Width, 1);
				down.Kind = ButtonPredefines.Down;
				up.Kind = ButtonPredefines.Up;
			}
			down.EndUpdates();
			up.EndUpdates();
			// Recorded before adding, since base AddButton returns the next position. The halves
			// go to orderNum and orderNum + 1.
			firstSpinButton = orderNum;
			orderNum = base.AddButton(down, mousePos, mouseButtons, realNum, orderNum);
			orderNum = base.AddButton(up, mousePos, mouseButtons, realNum, orderNum);
			EditorButton lower = Buttons[firstSpinButton], upper = Buttons[firstSpinButton + 1];
			if(upper.State == ButtonStates.Hot || upper.State == ButtonStates.Pressed) lower.State = ButtonStates.Disabled;
			else if(lower.State == ButtonStates.Hot || lower.State == ButtonStates.Pressed) upper.State = ButtonStates.Disabled;
			return orderNum;
		}
		protected override int GetButtonsNumber() {
			int bnum = base.GetButtonsNumber();
			// Adds one more slot for the split spin button when there are buttons and a spin index
			// is set.
			if(bnum > 0 && (Persistent as PersistentSpinEdit).SpinButtonIndex >= 0) bnum ++;
			return bnum;
		}
	}
}
