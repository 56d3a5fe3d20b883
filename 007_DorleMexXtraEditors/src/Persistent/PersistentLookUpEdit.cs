using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Repository;
using DorleMex.XtraEditors.ViewInfo;

namespace DorleMex.XtraEditors.Persistent {
	/// <summary>
	/// Settings of a lookup editor: LookUpData names the data source, the key field whose value
	/// is the editor's value, the display field whose text is shown, and the columns of the
	/// drop-down list. Changes of LookUpData are reported as changes of these settings.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class PersistentLookUpEdit : PersistentPopup {
		LookUpDataInfo lookUpData;
		int popupWidth, dropDownRows, autoSearchColumnIndex;
		bool autoComplete, caseSensitiveSearch, immediatePopup, showLines, showHeader, showFooter, hotTrackRows, sizeable;
		bool throwExceptionOnInvalidLookUpEditValueType;
		string nullString;
		/// <summary>
		/// Set once the user has sized the popup or its columns, so the sizes are kept.
		/// </summary>
		internal bool _wasUserModified;
		[Browsable(false)]
		public event GetNotInListValueEventHandler GetNotInListValue;
		[Browsable(false)]
		public event ProcessNewValueEventHandler ProcessNewValue;

		protected override void InitializeComponent() {
			base.InitializeComponent();
			ClassNameCore = "LookUpEdit";
			// A lookup keeps no text editor unless its TextEditStyle asks for one; with one, text
			// typed that is in no row goes to ProcessNewValue.
			LockTextEditStyle = false;
			lookUpData = new LookUpDataInfo();
			lookUpData.ListFields.persistent = this;
			lookUpData.iChanged += new LookUpDataInfo.PropertyChangedHandler(OnLookUpDataChanged);
			popupWidth = 250;
			dropDownRows = 7;
			autoSearchColumnIndex = 0;
			autoComplete = true;
			caseSensitiveSearch = false;
			immediatePopup = false;
			showLines = true;
			showHeader = true;
			showFooter = true;
			hotTrackRows = false;
			sizeable = true;
			throwExceptionOnInvalidLookUpEditValueType = false;
			nullString = "";
			_wasUserModified = false;
		}
		void OnLookUpDataChanged(object sender, string name) {
			MessageCenter.RaiseChanged(this, name);
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public LookUpDataInfo LookUpData { get { return lookUpData; } }
		/// <summary>
		/// The rows of LookUpData.DataSource as a list (a table gives its default view).
		/// </summary>
		[Browsable(false)]
		public IList DataSource {
			get {
				object ds = lookUpData.DataSource;
				if(ds is IList) return (IList)ds;
				IListSource src = ds as IListSource;
				if(src != null) return src.GetList();
				return null;
			}
		}
		[Browsable(false)]
		public int RecordCount { get { IList list = DataSource; return list == null ? 0 : list.Count; } }

		#region options
		void Set(ref int field, int value, string name) {
			if(field == value) return;
			field = value;
			MessageCenter.RaiseChanged(this, name);
		}
		void Set(ref bool field, bool value, string name) {
			if(field == value) return;
			field = value;
			MessageCenter.RaiseChanged(this, name);
		}
		[DefaultValue(250)]
		public int PopupWidth { get { return popupWidth; } set { Set(ref popupWidth, Math.Max(10, value), "PopupWidth"); } }
		[DefaultValue(7)]
		public int DropDownRows { get { return dropDownRows; } set { Set(ref dropDownRows, Math.Max(1, value), "DropDownRows"); } }
		[DefaultValue(0)]
		public int AutoSearchColumnIndex { get { return autoSearchColumnIndex; } set { Set(ref autoSearchColumnIndex, value, "AutoSearchColumnIndex"); } }
		[DefaultValue(true)]
		public bool AutoComplete { get { return autoComplete; } set { Set(ref autoComplete, value, "AutoComplete"); } }
		[DefaultValue(false)]
		public bool CaseSensitiveSearch { get { return caseSensitiveSearch; } set { Set(ref caseSensitiveSearch, value, "CaseSensitiveSearch"); } }
		[DefaultValue(false)]
		public bool ImmediatePopup { get { return immediatePopup; } set { Set(ref immediatePopup, value, "ImmediatePopup"); } }
		[DefaultValue(true)]
		public bool ShowLines { get { return showLines; } set { Set(ref showLines, value, "ShowLines"); } }
		[DefaultValue(true)]
		public bool ShowHeader { get { return showHeader; } set { Set(ref showHeader, value, "ShowHeader"); } }
		[DefaultValue(true)]
		public bool ShowFooter { get { return showFooter; } set { Set(ref showFooter, value, "ShowFooter"); } }
		[DefaultValue(false)]
		public bool HotTrackRows { get { return hotTrackRows; } set { Set(ref hotTrackRows, value, "HotTrackRows"); } }
		[DefaultValue(true)]
		public bool Sizeable { get { return sizeable; } set { Set(ref sizeable, value, "Sizeable"); } }
		[DefaultValue(false)]
		public bool ThrowExceptionOnInvalidLookUpEditValueType {
			get { return throwExceptionOnInvalidLookUpEditValueType; }
			set { Set(ref throwExceptionOnInvalidLookUpEditValueType, value, "ThrowExceptionOnInvalidLookUpEditValueType"); }
		}
		/// <summary>
		/// Text shown while the value is null.
		/// </summary>
		[DefaultValue("")]
		public string NullString {
			get { return nullString; }
			set {
				if(value == null) value = "";
				if(nullString == value) return;
				nullString = value;
				MessageCenter.RaiseChanged(this, "NullString");
			}
		}
		#endregion

		#region rows
		internal bool GetNotInListValueExists { get { return GetNotInListValue != null; } }
		internal object InternalGetNotInListValue(string fieldName, int recordIndex) {
			GetNotInListValueEventArgs e = new GetNotInListValueEventArgs(fieldName, recordIndex);
			if(GetNotInListValue != null) GetNotInListValue(this, e);
			return e.Value;
		}
		/// <summary>
		/// Offers a display value that is in no row to the ProcessNewValue handlers; true when one
		/// of them took it.
		/// </summary>
		internal bool InternalProcessNewValue(object displayValue) {
			ProcessNewValueEventArgs e = new ProcessNewValueEventArgs(displayValue);
			if(ProcessNewValue != null) ProcessNewValue(this, e);
			return e.Handled;
		}
		/// <summary>
		/// Text of a display-field value, formatted as its column says.
		/// </summary>
		public string GetDisplayValueText(object val) {
			LookUpColumnInfo ci = lookUpData.ListFields[lookUpData.DisplayField];
			if(ci != null) return LookUpDataAdapter.GetStringByObject(val, ci);
			return val == null || val is DBNull ? "" : val.ToString();
		}
		int IndexByDisplayValue(object displayValue) {
			if(displayValue == null || displayValue is DBNull) return -1;
			string text = displayValue.ToString();
			for(int i = 0; i < RecordCount; i++) {
				object val = LookUpDataAdapter.GetValueByIndex(this, lookUpData.DisplayField, i);
				if(displayValue.Equals(val) || GetDisplayValueText(val) == text) return i;
			}
			return -1;
		}
		int IndexByKeyValue(object keyValue) {
			if(keyValue == null || keyValue is DBNull || DataSource == null) return -1;
			return LookUpDataAdapter.LocateValue(this, lookUpData.KeyField, keyValue);
		}
		public object GetDataSourceRowByDisplayValue(object displayValue) {
			int index = IndexByDisplayValue(displayValue);
			return index < 0 ? null : DataSource[index];
		}
		public object GetDataSourceRowByKeyValue(object keyValue) {
			int index = IndexByKeyValue(keyValue);
			return index < 0 ? null : DataSource[index];
		}
		public object GetKeyValueByDisplayValue(object displayValue) {
			int index = IndexByDisplayValue(displayValue);
			return index < 0 ? LookUpDataAdapter.Null(DataSource) : LookUpDataAdapter.GetValueByIndex(this, lookUpData.KeyField, index);
		}
		public object GetDisplayValueByKeyValue(object keyValue) {
			int index = IndexByKeyValue(keyValue);
			return index < 0 ? LookUpDataAdapter.Null(DataSource) : LookUpDataAdapter.GetValueByIndex(this, lookUpData.DisplayField, index);
		}
		/// <summary>
		/// A key is shown as the display text of its row; null shows NullString and a key in no
		/// row shows nothing. Without a data source the key itself is shown.
		/// </summary>
		protected override string GetDisplayTextCore(object val, IFormatProvider format, IFormatProvider customFormat, string formatString) {
			if(val == null || val is DBNull) return nullString;
			if(DataSource == null || lookUpData.KeyField.Length == 0) return base.GetDisplayTextCore(val, format, customFormat, formatString);
			int index = IndexByKeyValue(val);
			if(index < 0) return "";
			return GetDisplayValueText(LookUpDataAdapter.GetValueByIndex(this, lookUpData.DisplayField, index));
		}
		/// <summary>
		/// Width that shows the caption and every value of the column, with a few pixels to spare.
		/// </summary>
		public int MeasureColumn(Graphics g, LookUpColumnInfo column, int columnIndex) {
			int width = (int)Math.Ceiling(Style.CalcTextSize(g, column.Caption, 0).Width) + 20;
			for(int i = 0; i < RecordCount; i++) {
				string s = LookUpDataAdapter.GetStringByObject(LookUpDataAdapter.GetValueByIndex(this, column.FieldName, i), column);
				width = Math.Max(width, (int)Math.Ceiling(Style.CalcTextSize(g, s, 0).Width) + 6);
			}
			return width;
		}
		/// <summary>
		/// One column for every field of the data source.
		/// </summary>
		public void PopulateColumns() {
			FieldsList fields = lookUpData.ListFields;
			fields.MessageCenter.BeginUpdate();
			try {
				fields.Clear();
				PropertyDescriptorCollection props = LookUpDataAdapter.GetPropertyCollection(DataSource);
				if(props == null) return;
				foreach(PropertyDescriptor pd in props) {
					if(typeof(IList).IsAssignableFrom(pd.PropertyType) && pd.PropertyType != typeof(string)) continue;
					fields.Add(new LookUpColumnInfo(pd.Name, 100, pd.DisplayName));
				}
			}
			finally {
				fields.MessageCenter.EndUpdate();
			}
		}
		#endregion

		protected override bool AssignCore(PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentLookUpEdit p = sample as PersistentLookUpEdit;
			if(p != null) {
				popupWidth = p.popupWidth;
				dropDownRows = p.dropDownRows;
				autoSearchColumnIndex = p.autoSearchColumnIndex;
				autoComplete = p.autoComplete;
				caseSensitiveSearch = p.caseSensitiveSearch;
				immediatePopup = p.immediatePopup;
				showLines = p.showLines;
				showHeader = p.showHeader;
				showFooter = p.showFooter;
				hotTrackRows = p.hotTrackRows;
				sizeable = p.sizeable;
				throwExceptionOnInvalidLookUpEditValueType = p.throwExceptionOnInvalidLookUpEditValueType;
				nullString = p.nullString;
				_wasUserModified = p._wasUserModified;
				lookUpData.Assign(p.lookUpData, true);
				GetNotInListValue = p.GetNotInListValue;
				ProcessNewValue = p.ProcessNewValue;
				MessageCenter.RaiseChanged(this, "PersistentLookUpEditAssign");
			}
			return true;
		}
		protected override BaseEditViewInfo CreateViewInfoCore() { return new LookUpEditViewInfo(this); }
		protected override BaseEdit CreateEditorCore() { return new LookUpEdit(this); }
		protected override RepositoryItem CreateRepositoryItemCore() { return new RepositoryItemLookUpEdit(this); }
	}
}

namespace DorleMex.XtraEditors.ViewInfo {
	using DorleMex.XtraEditors.Persistent;
	/// <summary>
	/// View info of a lookup editor: also knows the text typed for the search and whether the
	/// popup is being sized.
	/// </summary>
	public class LookUpEditViewInfo : PopupViewInfo {
		public bool PopupSizing;
		public string lookUpBoxText = "";
		public LookUpEditViewInfo(PersistentBaseEdit persistent) : base(persistent) { }
		public override void Assign(BaseEditViewInfo viewInfo) {
			base.Assign(viewInfo);
			LookUpEditViewInfo vi = viewInfo as LookUpEditViewInfo;
			if(vi != null) {
				PopupSizing = vi.PopupSizing;
				lookUpBoxText = vi.lookUpBoxText;
			}
		}
		public override bool Compare(BaseEditViewInfo viewInfo) {
			bool res = base.Compare(viewInfo);
			LookUpEditViewInfo vi = viewInfo as LookUpEditViewInfo;
			if(vi != null && vi.lookUpBoxText != lookUpBoxText) {
				if(UpdateRegion != null) UpdateRegion.Union(EditRect);
				res = false;
			}
			return res;
		}
	}
}

namespace DorleMex.XtraEditors {
	/// <summary>
	/// A lookup editor was given a value of another type than its key field.
	/// </summary>
	public class InvalidLookUpEditValueTypeException : Exception {
		public InvalidLookUpEditValueTypeException(Type valueType, Type keyType)
			: base("The value type " + valueType.Name + " does not match the key field type " + keyType.Name + ".") { }
	}
}
