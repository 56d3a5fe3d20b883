/*
 * Passes the value chosen when a popup closes, with a flag saying whether to accept it; the
 * one-argument constructor accepts by default.
 */
using System;
using System.Drawing.Design;
using DorleMex.Utils.Editors;
using DorleMex.Utils;

namespace DorleMex.XtraEditors.Controls {
	public class CloseUpEventArgs : EventArgs {
		bool acceptValue = true;
		object value = null;

		public CloseUpEventArgs(object val) : this(val, true) {}
		public CloseUpEventArgs(object val, bool accept) {
			this.value = val;
			this.acceptValue = accept;
		}

		/// <summary>
		/// Only code in the same assembly can read the accept flag.
		/// </summary>
		internal bool AcceptValue { get { return acceptValue; } }
		public object Value { get {return value;} }
	}
}
