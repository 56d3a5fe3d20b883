namespace DorleMex.XtraEditors.ViewInfo {
	using System.Drawing;
	using System.Windows.Forms;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.Persistent;

	public class SpinEditViewInfo : ButtonEditViewInfo {
		private Rectangle middleLine = Rectangle.Empty;
		public SpinEditViewInfo(PersistentBaseEdit persist) : base(persist) { }
		private int firstSpinButton = -1;
		public Rectangle MiddleLine { get { return middleLine; }}
		public int ActiveSpinButton { 
			get {
				if(firstSpinButton != -1) {
					if(ManualPressedButton >= 0) {
						// Gives the pressed button relative to the first spin slot: 0 for the
						// lower half, 1 for the upper.
						return ManualPressedButton - firstSpinButton;
					}
					if(Buttons[firstSpinButton].State != ButtonStates.Disabled) return 0;
					if(Buttons[firstSpinButton + 1].State != ButtonStates.Disabled) return 1;
				}
				return -1; 
			} 
		}
		protected override int GetButtonsNumber() {
			int bnum = base.GetButtonsNumber();
			// The spin pair takes two layout slots for one entry in Buttons.
			if(bnum > 0 && (Persistent as PersistentSpinEdit).SpinButtonIndex >= 0) bnum ++;
			return bnum;
		}
	}
}
