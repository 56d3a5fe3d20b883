/*
 * Typed list of editor buttons: the indexer casts stored items to EditorButton, and Assign
 * replaces the contents with clones of another list's buttons.
 */
using System.Drawing.Design;
using DorleMex.Utils.Editors;
using DorleMex.Utils;

namespace DorleMex.XtraEditors.Controls {
	public class Buttons : XtraArrayList {
		public override int Add(object item) {
			return base.Add(item);
		}
		public new EditorButton this[int index] { 
			// Returns null rather than throwing when the stored item is not an EditorButton.
			get { return base[index] as EditorButton; } 
			set { base[index] = value; } 
		}
		protected virtual void AddRange(EditorButton[] eb) { base.AddRange(eb); }

		public void Assign(Buttons sample) {
			MessageCenter.BeginUpdate();
			Clear();
			for(int i = 0; i < sample.Count; i++) {
				Add(sample[i].Clone());
			}
			MessageCenter.EndUpdate();
		}
	}
}
