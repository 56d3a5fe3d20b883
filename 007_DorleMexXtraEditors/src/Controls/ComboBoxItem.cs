/*
 * Defines a combo box item that wraps a description object and reports changes through a Changed
 * event carrying the item's index and the property name, plus an attribute that names a list field
 * on a property. The base item uses its description as both its Value and its display text, and
 * shows a null description as an empty string.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using DorleMex.Utils.Editors;
using DorleMex.Utils;

namespace DorleMex.XtraEditors.Controls {
	[TypeConverter("DorleMex.XtraEditors.TypeConverters.ComboBoxItemTypeConverter, DorleMex.XtraEditors.Design"), DefaultProperty("Description")]
	public class ComboBoxItem {
		event PropertiesChangedEventHandler onChanged = null;
		public event PropertiesChangedEventHandler Changed {
			// Synchronized add and remove lock on the item instance, so concurrent subscriptions
			// don't lose handlers.
			[MethodImpl(MethodImplOptions.Synchronized)] add { onChanged += value; }
			[MethodImpl(MethodImplOptions.Synchronized)] remove { onChanged -= value; }
		}
		protected void RaiseChanged(int index, string name) {
			if(onChanged != null) onChanged(this, new PropertiesChangedEventArgs(index, name));
		}

		protected object description;
		/// <summary>
		/// Starts at -1 and is passed unchanged as the index of every Changed event.
		/// </summary>
		internal int index;

		public ComboBoxItem() : this(null) {}
		public ComboBoxItem(object desc) {
			this.onChanged = null;
			this.index = -1;
			this.description = desc;
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual object Value { get { return description; } set {} }
		
		[TypeConverter(typeof(System.ComponentModel.StringConverter))]
		public virtual object Description { get { return description; } set { if (value == description) return;
			description = value; RaiseChanged(index, "Description"); } }

		public override string ToString() {
			if(description == null) return "";
			return description.ToString();
		}
	}

	[AttributeUsage(AttributeTargets.Property)]
	public class ListFields : Attribute {
		string name;

		public ListFields(string name){
			this.name = name;
		}

		public string Name { 
			get { return name; } 
			set { name = value; } 
		}
	}
}
