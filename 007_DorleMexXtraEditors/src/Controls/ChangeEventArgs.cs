/*
 * Carries the name and new value of a changed property to change handlers, which test the name
 * case-insensitively.
 */
using System;

namespace DorleMex.XtraEditors.Controls {
	public class ChangeEventArgs: EventArgs {
		string name = "";
		public string Name { get { return name; } }
		object value = null;
		public object Value { get { return value; } }
		public ChangeEventArgs() { }
		public ChangeEventArgs(string name, object value) {
			this.name = name;
			this.value = value;
		}
		public bool NameEquals(string name) {
			return string.Compare(this.name, name, true) == 0;
		}
		/// <summary>
		/// True if any given name matches; an empty list gives false.
		/// </summary>
		public bool NameEquals(params string[] names) {
			foreach(string name in names)
				if(NameEquals(name)) return true;
			return false;
		}
	}
}
