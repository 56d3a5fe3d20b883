/*
 * Typed list of combo box items with lookups by description text or by value, plus a conversion
 * that wraps plain strings into items.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using DorleMex.Utils.Editors;
using DorleMex.Utils;

namespace DorleMex.XtraEditors.Controls {
	public class ComboBoxItems : XtraArrayList {
		public new ComboBoxItem this[int index] { 
			get { return base[index] as ComboBoxItem; } 
			set { base[index] = value; } 
		}
		public virtual int IndexOf(string description) {
			for(int i = 0; i < Count; i++) {
				// Matches only items whose description is a string, compared case-sensitively;
				// non-string descriptions never match.
				if(this[i].Description is string && (this[i].Description as string).Equals(description)) return i;
			}
			return -1;
		}
		public virtual int IndexByValue(object Value) {
			for(int i = 0; i < Count; i++) {
				// Reference equality handles the case where both are null; otherwise Equals on the
				// stored value decides.
				if(this[i].Value == Value || (this[i].Value != null && this[i].Value.Equals(Value))) return i;
			}
			return -1;
		}

		protected virtual void AddRange(ComboBoxItem[] cbi) { base.AddRange(cbi); }
		
		protected override object CreateFriendlyObject(object item) {
			ComboBoxItem cbi = null;
			// Any item that is neither a string nor a ComboBoxItem yields null.
			if(item is string) cbi = new ComboBoxItem(item as string);
			if(item is ComboBoxItem) cbi = item as ComboBoxItem;
			return cbi;
		}
	}
}
