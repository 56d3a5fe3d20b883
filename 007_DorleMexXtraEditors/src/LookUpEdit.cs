/*
 * A popup lookup editor whose edit value is a key from a data source, while its box shows and
 * searches the display field. Typed text goes through LookUpBoxText, which runs
 * DoIncrementalSearch: a prefix match with AutoComplete, an exact match otherwise. On a hit the
 * search writes the matching row's key into EditValueCore. Properties change notifications rebuild
 * the column copies and property indexes in tableInfo through RefreshDataSourceInfo and
 * InternalFillColumns, then locate the selected row again with SetValueIndex. While the popup is
 * open, Properties.ReadOnly is forced on, and the saved value is restored when the popup closes.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.ComponentModel;
using System.Data;

using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Drawing;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Repository;
using DorleMex.Data;
using DorleMex.Utils;
using DorleMex.Skins;
using DorleMex.Utils.Text;
using DorleMex.XtraEditors.Native;
using DorleMex.XtraEditors.Mask;
using DorleMex.Accessibility;
using System.Collections;
#endregion

namespace DorleMex.XtraEditors {
	[ToolboxItem(true), DesignerAttribute("DorleMex.XtraEditors.Design.LookUpDummy, DorleMex.XtraEditors.Design", typeof(IDesigner))]
	public class LookUpEdit : PopupBase {
		/// <summary>
		/// Holds the visible column copies, the map from property name to position (Indexes), the
		/// located row (ValueIndex), the display column and the search state.
		/// </summary>
		internal TableInfo tableInfo;
		/// <summary>
		/// Counter that is above zero while DoIncrementalSearch assigns EditValueCore.
		/// PropertiesChanged checks it, so a KeyValue notification raised by the search itself does
		/// not clear the typed text.
		/// </summary>
		int lockEmptyLookUpBoxText;
		/// <summary>
		/// True when the last search or locate matched a row.
		/// </summary>
		internal bool valueFound;
		public LookUpEdit() : this(null) { }
		/// <summary>
		/// The ReadOnly value from before the popup opened; SwitchPopupActivityCore puts it back
		/// when the popup closes.
		/// </summary>
		bool savedReadOnly = false;
		public LookUpEdit(PersistentLookUpEdit p) : base(p) {
		}
		protected override void InitializeComponent() {
			base.InitializeComponent();
			this.tableInfo = new TableInfo();
			this.savePopupSize = true;
			this.valueFound = true;
			this.lookUpBoxText = string.Empty;
			this.lockEmptyLookUpBoxText = 0;
			if(Properties != null) {
				Properties.LookUpData.ListFields.MessageCenter.Changed += new PropertiesChangedEventHandler(ListFieldsChanged);
				savedReadOnly = Properties.ReadOnly;
			}
		}
		protected override void Dispose(bool disposing) {
			base.Dispose(disposing);
			if(disposing && Properties != null) {
				// A new delegate with the same target and method compares equal, so this removes
				// the handler that InitializeComponent added.
				Properties.LookUpData.ListFields.MessageCenter.Changed -= new PropertiesChangedEventHandler(ListFieldsChanged);
			}
		}
		/// <summary>
		/// The navigation keys and Delete are claimed by the editor only while the popup is
		/// visible. Otherwise they are left to the base editor and the form.
		/// </summary>
		public override bool IsNeededKey(KeyEventArgs e) {
			if(base.IsNeededKey(e)) return true;
			switch (e.KeyCode) {
				case Keys.Down :
				case Keys.Up :
				case Keys.Right :
				case Keys.Left :
				case Keys.Prior :
				case Keys.Next :
				case Keys.Delete :
					if(this.Popup != null && this.Popup.IsVisible) return true;
					break;
			}
			return false;
		}
		protected override void AddNeededKeys() {
			base.AddNeededKeys();
			if(this.neededKeys != null) {	//Important for Next and Prior pressing
				this.neededKeys[Keys.Up] = Keys.Up;
				this.neededKeys[Keys.Down] = Keys.Down;				
				this.neededKeys[Keys.Next] = Keys.Next;
				this.neededKeys[Keys.Prior] = Keys.Prior;
				this.neededKeys[Keys.Delete] = Keys.Delete;
			}
		}
		protected override void RemoveNeededKeys() {
			base.RemoveNeededKeys();
			if(this.neededKeys != null) {
				this.neededKeys.Remove(Keys.Up);
				this.neededKeys.Remove(Keys.Down);				
				this.neededKeys.Remove(Keys.Next);
				this.neededKeys.Remove(Keys.Prior);
				this.neededKeys.Remove(Keys.Delete);
			}
		}
		//redefine prop
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), Bindable(true)]
		public override object EditValueCore {
			get {return editValue; }
			set { 
				// Assigning a value equal to the current one still raises the events when the
				// stored value is null or DBNull, or is out of step with LookUpData.KeyValue. For
				// example, with editValue 5 and KeyValue 7, assigning 5 fires ValueChanging and
				// ValueChanged.
				if(editValue == null || editValue == DBNull.Value || !editValue.Equals(value) || !editValue.Equals(Properties.LookUpData.KeyValue)) {
					ChangingEventArgs e = new ChangingEventArgs(value, false);
					RaiseValueChanging(e);
					if(!e.Cancel) {
						// The value stored is e.NewValue, so a ValueChanging handler can replace
						// the incoming value.
						editValue = e.NewValue;
						RaiseValueChanged();
					}
				}
			}
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override string Text {
			get { return GetDisplayText(); }
			// Assigning Text goes through LookUpBoxText, so it runs a search instead of storing
			// the text directly.
			set {
				if(value == null) value = string.Empty;
				this.LookUpBoxText = value;
			}
		}
		/// <summary>
		/// Both events forward to Properties. A subscription made while Properties is null is
		/// dropped.
		/// </summary>
		public event GetNotInListValueEventHandler GetNotInListValue {
			add {
				if(Properties != null) Properties.GetNotInListValue += value;
			}
			remove {
				if(Properties != null) Properties.GetNotInListValue -= value;
			}
		}
		public event ProcessNewValueEventHandler ProcessNewValue {
			add {
				if(Properties != null) Properties.ProcessNewValue += value;
			}
			remove {
				if(Properties != null) Properties.ProcessNewValue -= value;
			}
		}
		internal LookUpPopup Popup {
			get { return base.Popup as LookUpPopup; }
			set { base.Popup = value; }
		}
		string lookUpBoxText;
		protected virtual string LookUpBoxText {
			get {return lookUpBoxText;}
			set {
				if(value == null) value = string.Empty;
				if(LookUpBoxText != value) {
					// Saved because DoIncrementalSearch always sets valueFound to false first.
					bool oldValueFound = this.valueFound;
					this.DoIncrementalSearch(value);

					// Without a text box, unmatched text is rejected: the previous found state
					// comes back and the old text stays. Empty text is the exception; it is
					// accepted and the control is repainted. For example, typing "ab" with no row
					// starting with "ab" leaves the box as it was.
					if(textBoxEditor == null && !valueFound) {
						this.valueFound = oldValueFound;
						if(value == string.Empty){
							this.lookUpBoxText = value;
							RefreshViewInfo(true);
							Invalidate();
						}
						return;
					}
					lookUpBoxText = value;
					if(textBoxEditor == null && valueFound) {
						RefreshViewInfo(true); Invalidate(); Update();
					}
					// With ImmediatePopup, every accepted change opens the list unless it is
					// already visible.
					if (Properties.ImmediatePopup) {
						if (Popup == null || !Popup.IsVisible)
							SwitchPopupActivity(true);
					}
				}
			}
		}
		protected override void CreatePopup() {
			this.Popup = new LookUpPopup(this);
		}

		protected override bool ProducePopup() {
			// Columns are rebuilt first so their widths match the current PopupWidth when the
			// popup is built.
			InternalFillColumns(Properties.LookUpData.ListFields);
			return base.ProducePopup();
		}

		[Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), TypeConverter(typeof(ExpandableObjectConverter)), Category("Appearance")]
		public PersistentLookUpEdit Properties {
			get { return base.Properties as PersistentLookUpEdit; }
			set { base.Properties = value; }
		}
		protected override void CreateProperties() {
			PropertiesCore = new PersistentLookUpEdit();
		}
		protected override void EndInitCore() {
			base.EndInitCore();
			// Loads the data source info once, after initialization ends.
			OnDataSourceChanged();
		}
		protected override void SetupViewInfo() {
			base.SetupViewInfo();
			LookUpEditViewInfo vi = this.viewInfo as LookUpEditViewInfo;
			vi.PopupSizing = (Popup != null && Popup.IsClientSizing);
			vi.lookUpBoxText = this.LookUpBoxText;
		}
		protected override void OnValidating(CancelEventArgs e) {
			// Typed text that is not in the list is committed before base validation. In
			// DisableTextEditor mode the search text is then cleared.
			CheckInputNewValue();
			if(Properties.TextEditStyle == TextEditStyles.DisableTextEditor) LookUpBoxText = string.Empty;
			base.OnValidating(e);
			if (!e.Cancel)
				this.EditorValueChanged(this, EventArgs.Empty);
		}
		/// <summary>
		/// Returns true when there is no text box, or when the typed text matches no row, whether
		/// or not a new value was accepted. Returns false when the text matches an existing row.
		/// Conversion to the display field's type is best effort; if it fails, the raw text is
		/// used.
		/// </summary>
		protected virtual bool CheckInputNewValue() {
			if(textBoxEditor == null)return true;
			object val = textBoxEditor.EditValue;
			Type fieldType = LookUpDataAdapter.GetFieldType(Properties.DataSource, Properties.LookUpData.DisplayField);
			try {
				val = Convert.ChangeType(textBoxEditor.EditValue, fieldType);
			}
			catch {
			}
			
			if(Properties.GetDataSourceRowByDisplayValue(val) == null) {
				bool done = Properties.InternalProcessNewValue(val);
				if(done) {
					object key = Properties.GetKeyValueByDisplayValue(val);
					// Compared by reference with the adapter's null value. A found key becomes
					// KeyValue, and the data info is refreshed.
					if(key != LookUpDataAdapter.Null(Properties.DataSource)) {
						Properties.LookUpData.KeyValue = key;
						OnDataSourceChanged();
					}
				}
				return true;
			}
			return false;
		}
		protected virtual void RefreshDataSourceInfo() {
			IList data = this.Properties.DataSource;
			if(data != null) FillData(data);
			SetValueIndex();
		}
		/// <summary>
		/// Does nothing more when there are no visible columns or no rows. Otherwise an empty
		/// KeyField or DisplayField defaults to the first visible column's field.
		/// </summary>
		void FillData(IList data) {
			tableInfo.Clear();
			InternalFillColumns(Properties.LookUpData.ListFields);
			if(tableInfo.Columns.Count == 0) return;
			if(data.Count <= 0) return;
			if(Properties.LookUpData.KeyField == "") 
				Properties.LookUpData.KeyField = tableInfo.Columns[0].FieldName;
			if(Properties.LookUpData.DisplayField == "")
				Properties.LookUpData.DisplayField = tableInfo.Columns[0].FieldName;
		}

		/// <summary>
		/// Copies the visible columns and scales their widths to fill PopupWidth. With PopupWidth
		/// 200 and widths 50 and 30, the ratio is 2.5, giving 125 and 75. With PopupWidth 100 and
		/// three widths of 30, each column becomes 33 (sum 99), and the first column takes the
		/// remaining 1 to reach 34.
		/// </summary>
		void InternalFillColumns(FieldsList fl) {
			tableInfo.Columns.Clear();
			if(fl.Count == 0) return;
			// The indexes are rebuilt first, so that orderIndex below maps each column to its
			// current property position.
			BuildListIndexes();
			int width = 0;
			foreach(LookUpColumnInfo fc in fl) {
				if(!fc.Visible) continue;
				LookUpColumnInfo newCol = new LookUpColumnInfo();
				newCol.Caption = fc.Caption;
				newCol.FieldName = fc.FieldName;
				newCol.Width = fc.Width;
				newCol.LeftSide = fc.LeftSide;
				newCol.FormatType = fc.FormatType;
				newCol.FormatString = fc.FormatString;
				newCol.Alignment = fc.Alignment;
				newCol.orderIndex = GetColumnIndex(newCol.FieldName);
				tableInfo.Columns.Add(newCol);
				width += fc.Width;
			}
			if(tableInfo.Columns.Count == 0) return;
			float ratio = (float)Properties.PopupWidth/width;
			width = 0;
			foreach(LookUpColumnInfo fc in tableInfo.Columns) {
				fc.Width = Convert.ToInt32(fc.Width * ratio);
				width += fc.Width;
			}
			if(width < Properties.PopupWidth) {
				tableInfo.Columns[0].Width += Properties.PopupWidth - width;
			}
		}
		/// <summary>
		/// Linear search of Indexes by exact name; returns -1 when there is no match.
		/// </summary>
		internal int GetColumnIndex(string name) {
			int res = -1;
			foreach(ColumnIndex ci in tableInfo.Indexes) {
				if(ci.name == name) {
					res = ci.index;
					break;
				}
			}
			return res;
		}

		void SetValueIndex() {
			// The display column falls back to 0 when DisplayField is not a known property.
			this.tableInfo.DisplayColumnIndex = Math.Max(0, GetColumnIndex(Properties.LookUpData.DisplayField));
			IList list = this.Properties.DataSource;
			// ValueIndex stays -1 for an empty list, a null or DBNull key, or an unknown KeyField.
			// valueFound changes only when LocateValue actually runs.
			this.tableInfo.ValueIndex = -1;
			if(list == null || list.Count == 0) return;
			if(Properties.LookUpData.KeyValue == null || Properties.LookUpData.KeyValue == DBNull.Value) return;
			int ki = GetColumnIndex(Properties.LookUpData.KeyField);
			if(ki < 0) return;
			tableInfo.ValueIndex = LookUpDataAdapter.LocateValue(Properties, Properties.LookUpData.KeyField, Properties.LookUpData.KeyValue);
			valueFound = (tableInfo.ValueIndex != -1);
		}
		internal void OnDataSourceChanged() {
			if(Properties.LookUpData.DataSource != null) RefreshDataSourceInfo();
		}
		protected override void ResizePopup() {
			if(Properties != null) {
				// Only in design mode: PopupWidth grows to the control's width and is never
				// reduced here.
				if(ClientSize.Width > Properties.PopupWidth && this.DesignMode) {
					Properties.PopupWidth = ClientSize.Width;
				}
			}
		}
		protected override void EditorValueChanging(object sender, ChangingEventArgs e) {
		}

		protected override void OnKeyDown(KeyEventArgs e) {
			// Ctrl+Delete sets the value to the data source's null value. Enter commits a typed
			// value that is not in the list.
			if(e.KeyCode == Keys.Delete && e.Control) {
				this.EditValueCore = LookUpDataAdapter.Null(Properties.DataSource);
				e.Handled = true;
			} 
			if(e.KeyCode == Keys.Enter) {
				CheckInputNewValue();
			}
			base.OnKeyDown(e);
		}
		protected override void OnKeyPress(KeyPressEventArgs e) {
			if(textBoxEditor == null) EmulateTextBoxEditorKeyPress(e);
			else {
				// A character typed while the list is open closes it, so that the character
				// reaches the text box (read-only while the list is open) and not the list.
				if(IsPopupOpen && !Char.IsControl(e.KeyChar)) SwitchPopupActivity(false);
				// Backspace with a selection and the caret past the start moves the selection
				// start one character left and marks the key handled. With "abc" shown and "c"
				// selected (start 2, length 1), the selection becomes "bc" (start 1, length 2).
				if(e.KeyChar == ((int)Keys.Back) && SelectionStart > 0 && SelectionLength != 0) {
					SelectionStart -= 1;
					SelectionLength += 1;
					e.Handled = true;
				}
			}
			base.OnKeyPress(e);
		}
		protected override void OnMouseWheel(MouseEventArgs e) {
			base.OnMouseWheel(e);
			if(Popup != null && Popup.IsVisible) Popup.PopupMouseWheel(e);
		}
		/// <summary>
		/// Without a text box, the search string is kept in LookUpBoxText and built key by key:
		/// "ab" followed by 'c' searches "abc", and Backspace drops the last character. Other
		/// control keys are ignored. Nothing happens when the editor is read-only, the popup is
		/// visible or AutoComplete is off.
		/// </summary>
		protected virtual void EmulateTextBoxEditorKeyPress(KeyPressEventArgs e) {
			e.Handled = false;
			if(Properties.ReadOnly)return;
			if(Popup != null && Popup.IsVisible)return;
			if(!Properties.AutoComplete)return;
			string searchFor = LookUpBoxText;
			if(!Char.IsControl(e.KeyChar) || e.KeyChar == (int)Keys.Back) {
				if(e.KeyChar == (int)Keys.Back) {
					if(searchFor.Length > 0) 
						searchFor = searchFor.Substring(0, searchFor.Length - 1);
				}
				else if( ! Char.IsControl(e.KeyChar) )
					searchFor += e.KeyChar.ToString();
				LookUpBoxText = searchFor;
				e.Handled = true;
			}
			// The popup highlight follows valueFound and ValueIndex even when the key was ignored.
			if(Popup != null) Popup.SetDrawBar(valueFound, tableInfo.ValueIndex);
		}
		protected override bool DeActivateEdit() {
			// The text is read before base deactivation and assigned again afterwards, which runs
			// the search once more on the final text.
			string editVal = this.LookUpBoxText;
			if(textBoxEditor != null) editVal = textBoxEditor.EditValue;
			bool res = base.DeActivateEdit();
			this.LookUpBoxText = editVal;
			SyncEditValueToViewInfo();
			return res;
		}
		protected virtual void OnListChanged() {
			RefreshDataSourceInfo();
			this.viewInfo.EditValue = this.EditValueCore;
			if(Popup != null) Popup.UpdateView();
		}

		/// <summary>
		/// Maps each property name of the data source to its position. When no property collection
		/// is available, only KeyField is mapped, at position 0.
		/// </summary>
		void BuildListIndexes() {
			this.tableInfo.Indexes.Clear();
			IList tb = Properties.DataSource;
			if(tb == null)return;
			PropertyDescriptorCollection propColl = LookUpDataAdapter.GetPropertyCollection(tb);
			if(propColl == null) {
				this.tableInfo.Indexes.Add(new ColumnIndex(Properties.LookUpData.KeyField, 0));
				return;
			}
			for(int i = 0; i < propColl.Count; i ++) {
				PropertyDescriptor prop = propColl[i];
				ColumnIndex newCI = new ColumnIndex(prop.Name, i);
				this.tableInfo.Indexes.Add(newCI);
			}
		}

		protected override void OnValueChanging(ChangingEventArgs e) {
			base.OnValueChanging(e);
			if(e.NewValue != null && e.NewValue != DBNull.Value && Properties.LookUpData.KeyField != string.Empty) {
				Type keyType = LookUpDataAdapter.GetFieldType(Properties.DataSource, Properties.LookUpData.KeyField);
				Type valueType = e.NewValue.GetType();
				// A value whose type cannot be assigned to the key field's type is rejected,
				// either by throwing or by cancelling. For example, a string "5" for an int key is
				// rejected.
				if(!keyType.IsAssignableFrom(valueType)) {
					if(Properties.ThrowExceptionOnInvalidLookUpEditValueType)  throw new InvalidLookUpEditValueTypeException(valueType, keyType);
					e.Cancel = true;
				}
			}
		}
		protected override void OnValueChanged() {
			// This checks whether the display field exists as a property, not whether a matching
			// row exists.
			valueFound = LookUpDataAdapter.PropertyIsInList(Properties.DataSource, Properties.LookUpData.DisplayField);
			// && binds tighter than ||. KeyValue is written when there is no popup outside design
			// mode, or when the popup is visible.
			if(Popup == null && !DesignMode || Popup != null && Popup.IsVisible)
				Properties.LookUpData.KeyValue = this.EditValue;
			base.OnValueChanged();
		}
		protected override void EditorValueChanged(object sender, EventArgs e) {
			if(textBoxEditor != null) LookUpBoxText = textBoxEditor.EditValue;
			if(Popup != null) {
				Popup.SetDrawBar(valueFound, tableInfo.ValueIndex);
			}
		}
		protected override void SyncronizeEditValueWithTextBox() {
			// Only synchronizes after a match, so unmatched typed text stays in the box.
			if(valueFound)
				base.SyncronizeEditValueWithTextBox();
		}
		protected override bool SwitchPopupActivityCore(bool mode) {
			// A true result stores ReadOnly and forces it on. A false result restores the stored
			// value.
			bool res = base.SwitchPopupActivityCore(mode);
			if (res) {
				savedReadOnly = Properties.ReadOnly;
				Properties.ReadOnly = true;
			}
			else
				Properties.ReadOnly = savedReadOnly;
			return res;
		}
		protected override string GetSimpleDisplayText() {
			return GetDisplayText();
		}
		/// <summary>
		/// Finds the first row whose display text starts with the search text (AutoComplete) or
		/// equals it (otherwise). Both sides are lowercased unless CaseSensitiveSearch is set. With
		/// a text box, AutoComplete completes the text and selects the remainder: searching "ma"
		/// against "Mary" shows "Mary" with selection start 2 and length 2.
		/// </summary>
		protected virtual void DoIncrementalSearch(string searchFor) {
			this.valueFound = false;
			if(this.Properties.DataSource == null) return;
			if(searchFor == string.Empty) return;
			int count = this.Properties.DataSource.Count;
			if(!Properties.CaseSensitiveSearch)
				searchFor = searchFor.ToLower();
			for(int i = 0; i < count; i ++) {
				object val = LookUpDataAdapter.GetValueByIndex(Properties, Properties.LookUpData.DisplayField, i);
				string s = Properties.GetDisplayValueText(val);
				string compareText = Properties.CaseSensitiveSearch ? s : s.ToLower();

				if(Properties.AutoComplete) {
					if(compareText.StartsWith(searchFor)) {
						// The counter is raised around the EditValueCore assignment and lowered in
						// finally, so the KeyValue notification it can trigger leaves
						// lookUpBoxText intact.
						lockEmptyLookUpBoxText ++;
						try {
							valueFound = true;
							tableInfo.ValueIndex = i;
							this.EditValueCore = LookUpDataAdapter.GetValueByIndex(Properties, Properties.LookUpData.KeyField, i);
							if(textBoxEditor != null) {
								textBoxEditor.EditValue = s;
								SelectionStart = searchFor.Length;
								SelectionLength = Math.Max(0, s.Length - searchFor.Length);
							}
						}
						finally {
							lockEmptyLookUpBoxText --;
						}
						break;
					}
				}
				else {
					if(compareText.Equals(searchFor)) {
						valueFound = true;
						tableInfo.ValueIndex = i;
						lockEmptyLookUpBoxText ++;
						try {
							this.EditValueCore = LookUpDataAdapter.GetValueByIndex(Properties, Properties.LookUpData.KeyField, i);
						}
						finally {
							lockEmptyLookUpBoxText --;
						}
						break;
					}
				}
			}
		}
		/// <summary>
		/// One notification can name several changes; they are handled in this order, and base
		/// handling runs last.
		/// </summary>
		protected override void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			if(e.IsExists("DataSource")) {
				OnDataSourceChanged();
				this.tableInfo.SearchInfo.Reset();
				this.viewInfo.EditValue = Properties.LookUpData.KeyValue;
			}
			if(e.IsExists("ListChanged")) OnListChanged();
			if(e.IsExists("DisplayField") || e.IsExists("KeyField") || e.IsExists("KeyValue")) {
				EditValueCore = Properties.LookUpData.KeyValue;
				this.viewInfo.EditValue = Properties.LookUpData.KeyValue;
				if(e.IsExists("KeyValue")) {
					this.tableInfo.SearchInfo.searchValue = string.Empty;
					// The typed text is cleared only when the key change did not come from
					// DoIncrementalSearch.
					if(lockEmptyLookUpBoxText == 0) lookUpBoxText = string.Empty;
				}
				SetValueIndex();
				if(Popup != null) {
					// The popup's old index is synced so that its highlight starts at the located
					// row.
					Popup.oldValueIndex = tableInfo.ValueIndex;
					Popup.SetDrawBar(this.valueFound, tableInfo.ValueIndex);
					Popup.Refresh();
				}
			}
			if(e.IsExists("AutoSearchColumnIndex")) {
				this.tableInfo.SearchInfo.columnIndex = Properties.AutoSearchColumnIndex;
				this.tableInfo.SearchInfo.searchValue = string.Empty;
			}
			if(e.IsExists("AutoComplete")) SelectionLength = 0;
			// PopupWidth and BestFit re-scale the columns; BestFit also notifies the designer.
			if(e.IsExists("PopupWidth")) InternalFillColumns(Properties.LookUpData.ListFields);
			if(e.IsExists("BestFit")) {
				InternalFillColumns(Properties.LookUpData.ListFields);
				FireChanged();
			}
			if(e.IsExists("NullString")) {
				// A NullString change only repaints when the current value is null or DBNull.
				if(base.EditValue == null || base.EditValue == DBNull.Value) {
					viewInfo.EditValue = base.EditValue;
				}
			}
			if(e.IsExists("PersistentLookUpEditAssign")) {
				OnDataSourceChanged();
			}
			base.PropertiesChanged (sender, e);
		}
		void ListFieldsChanged(object sender, PropertiesChangedEventArgs e) {
			try {
				// Batches ListFields notifications while refreshing. The finally block closes the
				// batch even if the refresh throws.
				Properties.LookUpData.ListFields.MessageCenter.BeginUpdate();
				RefreshDataSourceInfo();
			}
			finally {
				Properties.LookUpData.ListFields.MessageCenter.CancelUpdate();
			}
		}
		void FireChanged() {
			// Only in design mode does it report the component as changed to the designer's
			// IComponentChangeService.
			if(!this.DesignMode) return;
			IComponentChangeService ccs = this.GetService(typeof(IComponentChangeService)) as IComponentChangeService;
			if(ccs != null) ccs.OnComponentChanged(this, null, null, null);
		}
		/// <summary>
		/// Pairs a data source property name with its position in the property collection.
		/// </summary>
		internal class ColumnIndex {
			internal string name;
			internal int index;
			internal ColumnIndex() {name = ""; index = -1;}
			internal ColumnIndex(string n, int i) {
				name = n; index = i;
			}
		}
	}
}
