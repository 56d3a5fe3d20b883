namespace DorleMex.XtraEditors.ViewInfo {
	using DorleMex.Utils;
	using DorleMex.Utils.Text;
	using DorleMex.Utils.Text.Internal;
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using DorleMex.Utils.Drawing;
	using DorleMex.Utils.Win.Hook;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.Drawing;
	/// <summary>
	/// Display state of a check box editor: which box rectangle, text rectangle and button state
	/// the painter draws.
	/// </summary>
	public class CheckEditViewInfo : BaseEditViewInfo {
		public ButtonState NullState;
		public ButtonStates State;
		CheckState checkState;
		public bool CheckPushed, UseImage;
		public Rectangle CheckRect = Rectangle.Empty;
		public Rectangle CheckRectNoStretch = Rectangle.Empty;
		public Rectangle TextRect = Rectangle.Empty;
		int defaultSize = 13;
		public CheckEditViewInfo(DorleMex.XtraEditors.Persistent.PersistentBaseEdit persist) : base(persist) {}
		/// <summary>
		/// Maps the check state to a ButtonState; a null or DBNull value counts as indeterminate
		/// regardless of CheckState, and NullStyle picks how that looks.
		/// </summary>
		ButtonState CalcNullState() {
			ButtonState res = ButtonState.Normal;
			CheckState state = CheckState;
			if(EditValue == null || EditValue == DBNull.Value) state = CheckState.Indeterminate;
			switch(state) {
				case CheckState.Checked : res = ButtonState.Checked;break;
				case CheckState.Unchecked : res = ButtonState.Normal;break;
				case CheckState.Indeterminate : 
				switch((Persistent as DorleMex.XtraEditors.Persistent.PersistentCheckEdit).NullStyle) {
						case StyleIndeterminate.Inactive: res = ButtonState.Inactive;break;
						case StyleIndeterminate.Unchecked: res = ButtonState.Normal;break;
						case StyleIndeterminate.InactiveChecked: res = ButtonState.Inactive | ButtonState.Checked;break;
					}
					break;
			}
			// Pushed and Flat are added as flags on top of the state, so a checked box can also be
			// pushed and flat.
			if(CheckPushed) res |= ButtonState.Pushed;
			if(!(this.Persistent as DorleMex.XtraEditors.Persistent.PersistentCheckEdit).Border3D) {
				res |= ButtonState.Flat;
			}
			return res;
		}
		public CheckState CheckState {
			get { return checkState; }
			set {
				checkState = value;
			}
		}
		public override object EditValue {
			get { return base.EditValue; }
			set {
				// Reference comparison, so a boxed value equal in content but a different instance
				// still recomputes CheckState.
				if(base.EditValue != value) {
					base.EditValue = value;
					CheckState = (Persistent as DorleMex.XtraEditors.Persistent.PersistentCheckEdit).GetCheckState(value);
				}
			}
		}
		public override void Assign(BaseEditViewInfo info) {
			CheckEditViewInfo vi = info as CheckEditViewInfo;
			base.Assign(info);
			if(info is CheckEditViewInfo) {
				this.CheckState = vi.CheckState;
				this.CheckPushed= vi.CheckPushed;
				this.CheckRect = vi.CheckRect;
				this.TextRect = vi.TextRect;
				this.CheckRectNoStretch = vi.CheckRectNoStretch;
				this.State = vi.State;
				this.NullState= vi.NullState;
			}
		}
		/// <summary>
		/// Returns false when anything drawn differs, and adds the changed areas to UpdateRegion so
		/// only those are repainted.
		/// </summary>
		public override bool Compare(BaseEditViewInfo info) {
			bool res = base.Compare(info);
			CheckEditViewInfo o = info as CheckEditViewInfo;
			if(o != null) {
				if(NullState != o.NullState ||
					State != o.State ||
					CheckState != o.CheckState ||
					CheckPushed != o.CheckPushed ||
					CheckRect != o.CheckRect ||
					EditValue != o.EditValue) {
					if(UpdateRegion != null) {
						Rectangle rect = this.CheckRect;
						// Inflated by one pixel on each side so the box outline is repainted too;
						// a 13x13 box becomes 15x15.
						rect.Inflate(1, 1);
						UpdateRegion.Union(rect);
					}
					res = false;
				}
				if(TextRect != o.TextRect) {
					if(UpdateRegion != null) {
						// Both the old and the new text rectangles are added, so text that moved
						// is erased at its old place.
						UpdateRegion.Union(o.TextRect);
						UpdateRegion.Union(this.TextRect);
					}
					res = false;
				}
				if(CheckRectNoStretch != o.CheckRectNoStretch){ 
					if(UpdateRegion != null) {
						UpdateRegion.Union(o.CheckRectNoStretch);
						UpdateRegion.Union(this.CheckRectNoStretch);
					}
					res = false;
				}
			}
			return res;
		}
		protected override Size CalcBestFitCore(Graphics g) {
			Size res = base.CalcBestFitCore(g);
			int includeHeight = ((Persistent as DorleMex.XtraEditors.Persistent.PersistentCheckEdit).MaxImageHeight);
			// User-defined check images get two extra pixels of height beyond the largest image.
			if(((Persistent as DorleMex.XtraEditors.Persistent.PersistentCheckEdit)).CheckStyle == CheckStyles.UserDefined) includeHeight += 2;
			res.Height = Math.Max(res.Height, includeHeight);
			return res;
		}
	}
}
