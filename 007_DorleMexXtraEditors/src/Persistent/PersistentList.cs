/*
 * Keeps the lookup editor's column list and data-binding settings, and finds values in a bound
 * list. FieldsList holds LookUpColumnInfo columns and can copy them column by column into another
 * list. LookUpDataInfo stores data source, key field, display field and key value, and reports
 * each change through one internal PropertyChanged delegate. When its source is an IBindingList or
 * DataTable, it listens for list changes and passes them on as "ListChanged". LookUpDataAdapter is
 * a static helper that resolves field names through property descriptors and searches or reads
 * rows of a PersistentLookUpEdit's DataSource.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Resources;
using System.Runtime.CompilerServices;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Persistent;
using System.Drawing.Design;
using System.Runtime.Serialization;

namespace DorleMex.XtraEditors.Persistent {
	// list of LookUpColumnInfo
	[Editor("DorleMex.XtraEditors.Design.LookUpFieldsCollectionEditor, DorleMex.XtraEditors.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
	public class FieldsList : XtraArrayList {
	
		/// <summary>
		/// Owning lookup properties; Reset uses it, and a list without an owner has nothing to
		/// reset.
		/// </summary>
		internal PersistentLookUpEdit persistent;

		public FieldsList() { persistent = null; }

		public LookUpColumnInfo this[int index] { 
			get { return base[index] as LookUpColumnInfo; }
			set { base[index] = value; }
		}

		/// <summary>
		/// Linear, case-sensitive search returning the first column with that field name, skipping
		/// items of other types, or null when there is none.
		/// </summary>
		public LookUpColumnInfo this[string name] {	
			get {
				for(int i = 0; i < this.Count; i++) {
					LookUpColumnInfo ci = base[i] as LookUpColumnInfo;
					if(ci == null) continue;
					if(ci.FieldName == name) return ci;
				}
				return null;
			}
		}

		/// <summary>
		/// Builds new column objects, so the target does not share instances with this list; the
		/// update bracket makes the clear and all the adds one batch of notices.
		/// </summary>
		public void CopyTo(FieldsList dest) {
			if (dest == null) return;
			if (dest.MessageCenter!=null) dest.MessageCenter.BeginUpdate();
			dest.Clear();
			foreach(LookUpColumnInfo ci in this) {
				LookUpColumnInfo newCi = new LookUpColumnInfo();
				newCi.Caption = ci.Caption;
				newCi.FieldName = ci.FieldName;
				newCi.Width = ci.Width;
				newCi.LeftSide = ci.LeftSide;
				newCi.FormatType = ci.FormatType;
				newCi.FormatString = ci.FormatString;
				newCi.Alignment = ci.Alignment;
				// orderIndex is copied together with the public settings, so the target keeps the
				// same column order.
				newCi.orderIndex = ci.orderIndex;
				newCi.Visible = ci.Visible;
				dest.Add(newCi);
			}
			if (dest.MessageCenter!=null) dest.MessageCenter.EndUpdate();
		}

		public void Reset() { if(persistent != null) persistent.PopulateColumns(); }
	}

	public class LookUpDataInfo {
		string keyField, displayField;
		object keyValue;
		object dataSource;
		FieldsList listFields;

		/// <summary>
		/// Add and remove are marked Synchronized so that subscribers changing from several threads
		/// do not lose each other's handlers.
		/// </summary>
		internal event PropertyChangedHandler iChanged {
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { PropertyChanged += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { PropertyChanged -= value; }
		}

		public LookUpDataInfo() {
			dataSource = null;
			keyField = "";
			displayField = "";
			keyValue = null;
			listFields = new FieldsList();
			PropertyChanged = null;
		}
		/// <summary>
		/// Copies values directly into the fields, so no PropertyChanged is raised; the columns are
		/// copied only when canAssignSavedOptions is true.
		/// </summary>
		public void Assign(LookUpDataInfo ldi, bool canAssignSavedOptions) {
			this.keyField = ldi.keyField;
			this.displayField = ldi.displayField;
			this.keyValue = ldi.keyValue;
			// Must come before dataSource is replaced: GetListChanged reads the current DataSource
			// to unhook its ListChanged handler first.
			GetListChanged(ldi.dataSource);
			this.dataSource = ldi.dataSource;
			if(canAssignSavedOptions) ldi.listFields.CopyTo(listFields);
		}
		[DefaultValue(null), 
		TypeConverter("System.Windows.Forms.Design.DataSourceConverter, System.Design")
		]
		public object DataSource { 
			get { return dataSource; } 
			set {
				if(DataSource != value) {
					GetListChanged(value);
					dataSource = value; 
					RaisePropertyChanged(this, "DataSource");
				}
			}
		}

		[
		ListFields("DataSource"),
		DefaultValue(""),
		Editor("DorleMex.XtraEditors.Design.LookUpFieldsEditor, DorleMex.XtraEditors.Design", typeof(UITypeEditor))
		]
		public string KeyField {
			get { return keyField; } 
			set {
				// Null is stored as an empty string, so an unset field always reads as "".
				if(value == null) value = "";
				if(KeyField != value) {
					keyField = value; 
					RaisePropertyChanged(this, "KeyField");
				}

			}
		}

		[
		ListFields("DataSource"),
		DefaultValue(""),
		Editor("DorleMex.XtraEditors.Design.LookUpFieldsEditor, DorleMex.XtraEditors.Design", typeof(UITypeEditor))
		]
		public string DisplayField { 
			get { return displayField; } 
			set {
				if(value == null) value = "";
				if(DisplayField != value) {
					displayField = value; 
					RaisePropertyChanged(this, "DisplayField");
				}
			}
		}

		[DefaultValue(null),
		Editor("DorleMex.Utils.Editors.UIObjectEditor, DorleMex.Utils", typeof(UITypeEditor))
		]
		public object KeyValue { 
			get { return keyValue; } 
			set {
				if(KeyValue != value) {
					keyValue = value; 
					RaisePropertyChanged(this, "KeyValue");
				}
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public FieldsList ListFields { 
			get { return listFields; }
		}

		internal delegate void PropertyChangedHandler(object sender, string name);
		PropertyChangedHandler PropertyChanged;
		
		void RaisePropertyChanged(object sender, string name) {
			if(PropertyChanged != null) PropertyChanged(sender, name);
		}

		/// <summary>
		/// A DataTable is watched through its DefaultView; any other source that is not an
		/// IBindingList gives null and is not listened to.
		/// </summary>
		System.ComponentModel.IBindingList GetBindingList(object ds) {
			System.ComponentModel.IBindingList res = null;
			if(ds != null) {
				if(ds is System.ComponentModel.IBindingList) res = ds as System.ComponentModel.IBindingList;
				else if(ds is System.Data.DataTable) res = (ds as System.Data.DataTable).DefaultView;
			}
			return res;
		}

		/// <summary>
		/// Moves the ListChanged subscription from the current DataSource to ds; for a source that
		/// is neither an IBindingList nor a DataTable, the matching step is skipped.
		/// </summary>
		void GetListChanged(object ds) {
			System.ComponentModel.IBindingList list = GetBindingList(DataSource);
			if(list != null) list.ListChanged -= new System.ComponentModel.ListChangedEventHandler(OnListChanged);
			list = GetBindingList(ds);
			if(list != null) list.ListChanged += new System.ComponentModel.ListChangedEventHandler(OnListChanged);
		}

		protected virtual void OnListChanged(object sender, System.ComponentModel.ListChangedEventArgs e) {
			RaisePropertyChanged(this, "ListChanged");
		}
	}
}

namespace DorleMex.XtraEditors.Persistent {
	internal class LookUpDataAdapter {
		protected LookUpDataAdapter() {
		}
		internal static int LocateValue(PersistentLookUpEdit ple, string propName, object obj) {
			return LocateValue(ple, propName, obj, 0);
		}
		/// <summary>
		/// Returns the first row index at or after indexFrom whose propName value matches obj, or
		/// -1; a negative start is treated as 0.
		/// </summary>
		internal static int LocateValue(PersistentLookUpEdit ple, string propName, object obj, int indexFrom) {
			IList data = ple.DataSource;
			if(data == null || data.Count == 0) return -1;
			if(indexFrom < 0) indexFrom = 0;

			PropertyDescriptor pdd = GetPropertyDescriptor(data, propName);
			// No matching descriptor: ask the editor for a not-in-list value per row if it has
			// any, else compare each whole row item with obj.
			if(pdd != null) {
				for(int i = indexFrom; i < data.Count; i++) {
					object val = data[i];
					if(SameValue(obj, pdd.GetValue(val))) return i;
				}
			}
			else {
				if(ple.GetNotInListValueExists) {
					for(int i = indexFrom; i < data.Count; i++) {
						object ne = ple.InternalGetNotInListValue(propName, i);
						if(SameValue(obj, ne)) return i;
					}
				}
				else  
					for(int i = indexFrom; i < data.Count; i++) {
						object val = data[i];
						if(SameValue(obj, val)) return i;
					}
			}

			return -1;
		}

		/// <summary>
		/// Equal values; a number also equals the same number of another numeric type (an Integer
		/// key finds the Short of its row).
		/// </summary>
		static bool SameValue(object obj, object val) {
			if(obj.Equals(val)) return true;
			return IsNumber(obj) && IsNumber(val) && Convert.ToDecimal(obj) == Convert.ToDecimal(val);
		}

		static bool IsNumber(object obj) {
			// TypeCode runs SByte through Decimal over every integer and floating type, and leaves
			// out Boolean and Char.
			TypeCode code = Convert.GetTypeCode(obj);
			return code >= TypeCode.SByte && code <= TypeCode.Decimal;
		}

		/// <summary>
		/// Out-of-range indexes give the list's null value; a field that is not a list property is
		/// read from the editor's not-in-list values.
		/// </summary>
		internal static object GetValueByIndex(PersistentLookUpEdit ple, string dispFieldName, int index) {
			IList data = ple.DataSource;
			if(data == null) return Null(data);
			if(index < 0 || index > data.Count - 1) return Null(data);
			if(!PropertyIsInList(data, dispFieldName)) return ple.InternalGetNotInListValue(dispFieldName, index);
			
			object obj = data[index];
			PropertyDescriptor pdd = GetPropertyDescriptor(data, dispFieldName);
			if(pdd != null) obj = pdd.GetValue(obj);
			return obj;
		}

		/// <summary>
		/// Null and DBNull give an empty string; DateTime and Numeric formats use the current
		/// culture and apply only to IFormattable values.
		/// </summary>
		internal static string GetStringByObject(object obj, LookUpColumnInfo ci) {
			string val = string.Empty;
			if(obj != null && !DBNull.Value.Equals(obj)) {
				IFormattable fr = obj as IFormattable;
				if(ci.FormatType == LookUpFormatType.DateTime && fr != null)
					val = fr.ToString(ci.FormatString, CultureInfo.CurrentCulture.DateTimeFormat);
				else if(ci.FormatType == LookUpFormatType.Numeric && fr != null)
					val = fr.ToString(ci.FormatString, CultureInfo.CurrentCulture.NumberFormat);
				else val = obj.ToString();
			}
			return val;
		}

		/// <summary>
		/// Typed lists describe their own properties; other lists use the properties of their first
		/// item, so an empty untyped list gives null.
		/// </summary>
		internal static PropertyDescriptorCollection GetPropertyCollection(IList lst) {
			if(lst != null) {
				if(lst is ITypedList) return (lst as ITypedList).GetItemProperties(null);
				else {
					if(lst.Count > 0) {
						PropertyDescriptorCollection res = TypeDescriptor.GetProperties(lst[0]);
						if(res == null || res.Count == 0) return null;
						return res;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Looks names up case-sensitively and returns the first match, or null when the list
		/// offers no properties.
		/// </summary>
		static private PropertyDescriptor GetPropertyDescriptor(IList list, string propName) {
			PropertyDescriptorCollection pdc = GetPropertyCollection(list);
			if(pdc == null) return null;
			for(int i = 0; i < pdc.Count; i++) {
				PropertyDescriptor pd = pdc[i];
				if(pd.Name != propName) continue;
				return pd;
			}
			return null;
		}

		internal static Type GetFieldType(IList list, string propName) {
			PropertyDescriptor pd = GetPropertyDescriptor(list, propName);
			if(pd != null) return pd.PropertyType;
			// Unknown fields report object as their type.
			return typeof(object);
		}

		internal static bool PropertyIsInList(IList list, string propName) {
			PropertyDescriptor pd = GetPropertyDescriptor(list, propName);
			return pd != null;
		}

		/// <summary>
		/// Views over DataTables use DBNull for a missing value; every other list uses null.
		/// </summary>
		internal static object Null(IList list) {
			if(list is DataView) return System.DBNull.Value;
			else return null;
		}
	}
}
