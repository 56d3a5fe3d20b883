/*
 * Adds popup hit testing to the button view info. For the calculator editor it also tracks whether
 * the popup is open, which changes the display text and the comparison.
 */
using System;
using System.Drawing;
using DorleMex.XtraEditors.Registrator;
using DorleMex.Utils;
using DorleMex.XtraEditors.Controls;
using System.Windows.Forms;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.Repository;
using DorleMex.Utils.Paint;
using DorleMex.Utils.Drawing;

namespace DorleMex.XtraEditors.ViewInfo {
	public class PopupViewInfo : ButtonEditViewInfo {
		public Rectangle PopupRect;

		public override ObjectType HitTestInfo(int x, int y) {
			ObjectType ot = base.HitTestInfo (x, y);
			// The popup rectangle is tested only when the point hits neither the edit area nor a
			// button.
			if(ot == ObjectType.Disposed && PopupRect.Contains(x, y)) ot = ObjectType.PopupWindow;
			return ot;
		}

		public PopupViewInfo(PersistentBaseEdit persist) : base (persist) {}
	}
	public class CalcEditViewInfo : PopupViewInfo {
		internal bool isPopupOpen;

		public CalcEditViewInfo(PersistentBaseEdit persist) : base(persist) {
			isPopupOpen = false;
		}

		protected override void SetDisplayText() {
			if(isPopupOpen) {
				// While the popup is open, the raw value's ToString() is shown and the base
				// formatting is skipped. Null and DBNull show empty text.
				displayText = EditValue == null || EditValue == DBNull.Value ? string.Empty : EditValue.ToString();
			} else {
				base.SetDisplayText();
			}
		}
		public override void Assign(BaseEditViewInfo viewInfo) {
			base.Assign (viewInfo);
			if(viewInfo is CalcEditViewInfo) {
				isPopupOpen = ((CalcEditViewInfo)viewInfo).isPopupOpen;
			};
		}
		public override bool Compare(BaseEditViewInfo viewInfo) {
			bool res = base.Compare(viewInfo);
			CalcEditViewInfo vi = viewInfo as CalcEditViewInfo;
			if(vi != null) {
				// A different open state only makes the result false; no area is added to
				// UpdateRegion for it.
				if(res)  res = isPopupOpen == vi.isPopupOpen;
			}
			return res;
		}
	}
}
