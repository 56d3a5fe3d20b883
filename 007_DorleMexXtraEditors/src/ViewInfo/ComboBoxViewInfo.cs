/*
 * Adds the current search text to a popup editor's view info. Assign copies that text, and Compare
 * reports a difference and adds the edit area to the update region whenever the text differs.
 */
using System.Windows.Forms;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.ViewInfo {
	public class ComboBoxViewInfo : PopupViewInfo {
		public string FindString;
		public ComboBoxViewInfo(PersistentBaseEdit persist) : base(persist) {
		}
		public override void Assign(BaseEditViewInfo viewInfo) {
			base.Assign(viewInfo);
			if(viewInfo is ComboBoxViewInfo) {
				FindString = (viewInfo as ComboBoxViewInfo).FindString;
			}
		}
		public override bool Compare(BaseEditViewInfo viewInfo) {
			bool res = base.Compare(viewInfo);
			ComboBoxViewInfo src = viewInfo as ComboBoxViewInfo;
			if(src != null) {
				if(FindString != src.FindString) {
					if(UpdateRegion != null) UpdateRegion.Union(EditRect);
					res = false;
				}
			}
			return res;
		}
	}
}
