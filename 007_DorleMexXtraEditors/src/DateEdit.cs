/*
 * Edits a date as text with a calendar popup. Typed text is parsed by
 * ConvertDisplayTextToEditValue with the properties' format string and provider, or with the
 * culture's defaults, and parse failures fall back according to DateOnError. Changes raise
 * needsConvertEditText, which lost focus, Enter and validation consume by converting the text into
 * EditValueCore. While the popup is active, the text editor is disabled and the arrow and Enter
 * keys are claimed for it. GetPopupDateValue hands the popup either the parsed text or the stored
 * date.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.Utils;
using DorleMex.Utils.Drawing;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Drawing;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Popup;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Repository;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors {
	[ToolboxItem(true)]
	public class DateEdit : PopupBase {
		/// <summary>
		/// Text measurements shared with the popup; they are remeasured when the Style property
		/// changes.
		/// </summary>
		internal DateTextSizes textSizes;
		/// <summary>
		/// Set on every value change so that losing focus converts the typed text; cleared by
		/// UpdateEditValue.
		/// </summary>
		bool needsConvertEditText;
		public DateEdit() : this(null) { }
		public DateEdit(PersistentDateEdit p) : base(p) {
		}
		protected override void InitializeComponent() {
			base.InitializeComponent();
			textSizes = new DateTextSizes();
			needsConvertEditText = false;
		}
		/// <summary>
		/// Only changes raised by this editor go to the base handler; others just mark the editor
		/// modified.
		/// </summary>
		protected override void EditorValueChanged(object sender, EventArgs e) {
			if(sender == this) {
				base.EditorValueChanged(sender, e);
			} else {
				IsModified = true;
			}
			needsConvertEditText = true;
		}
		/// <summary>
		/// A new format string is pushed into the view info together with the current value, then
		/// the text box is resynchronised.
		/// </summary>
		protected override void PropertiesChanged(object sender, DorleMex.XtraEditors.Controls.PropertiesChangedEventArgs e) {
			if(e.IsExists("Style")) {
				System.Drawing.Graphics g = CreateGraphics();
				textSizes.Recalc(g, Properties.Style);
				g.Dispose();
			}
			if(e.IsExists("FormatString")) {
				viewInfo.FormatString = Properties.FormatString;
				viewInfo.EditValue = EditValue;
				SyncronizeEditValueWithTextBox();
			}
			base.PropertiesChanged(sender, e);
		}
		/// <summary>
		/// Converts the text before base validation runs, then rewrites the text from the resulting
		/// value.
		/// </summary>
		protected override void OnValidating(CancelEventArgs e) {
			UpdateEditValue();
			base.OnValidating(e);
			SyncronizeEditValueWithTextBox();			
		}

		/// <summary>
		/// TextEditStyle is unlocked only for this switch: the text box is disabled while the popup
		/// is active and restored to standard afterwards.
		/// </summary>
		protected override bool SwitchPopupActivityCore(bool mode) {
			bool result = base.SwitchPopupActivityCore(mode);
			Properties.LockTextEditStyle = false;
			if(result) {
				Properties.TextEditStyle = TextEditStyles.DisableTextEditor;
			} else {
				Properties.TextEditStyle = TextEditStyles.Standard;
			}
			Properties.LockTextEditStyle = true;
			return result;
		}
		/// <summary>
		/// Arrow keys and Enter are claimed only while the popup is visible.
		/// </summary>
		public override bool IsNeededKey(KeyEventArgs e) {
			if(base.IsNeededKey(e)) return true;
			if(e.KeyCode == Keys.Down || e.KeyCode == Keys.Up || e.KeyCode == Keys.Right || e.KeyCode == Keys.Left || e.KeyCode == Keys.Enter) {
				if((Popup != null) && Popup.IsVisible) return true;
			}
			return false;			
		}
		protected override void RemoveNeededKeys() {
			base.RemoveNeededKeys();
			if(neededKeys != null) {
				neededKeys.Remove(Keys.Home);
				neededKeys.Remove(Keys.End);
				neededKeys.Remove(Keys.PageDown);
				neededKeys.Remove(Keys.PageUp);
				neededKeys.Remove(Keys.Enter);
			}
		}
		protected override void AddNeededKeys() {
			base.AddNeededKeys();
			if(neededKeys != null) {
				neededKeys[Keys.Home] = Keys.Home;
				neededKeys[Keys.End] = Keys.End;
				neededKeys[Keys.PageDown] = Keys.PageDown;
				neededKeys[Keys.PageUp] = Keys.PageUp;
				neededKeys[Keys.Enter] = Keys.Enter;
			}
		}

		[BindableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public override object EditValueCore { 
			get { return base.EditValueCore; }
			set { base.EditValueCore = value; }
		}
		/// <summary>
		/// Empty or null text gives null. For unparsable text, Undo keeps the previous value if it
		/// is a DateTime; every other case gives today's date.
		/// </summary>
		protected override object ConvertDisplayTextToEditValue(string str) {
			if(str != null && str != "") {
				IFormatProvider fp;
				DateTime dt;
				try {
					fp = Properties.Format;
					if(fp == null) fp = Properties.DefaultFormat;
					string format = Properties.FormatString;
					// A non-empty FormatString requires an exact match; otherwise the
					// culture-aware general parser is used.
					if(format != null && format != "") dt = DateTime.ParseExact(str, format, fp);
					else dt = DateTime.Parse(str, fp);
				} catch {
					switch(Properties.DateOnError) {
						case DateOnError.Today: return DateTime.Today;
						case DateOnError.Undo:
							if(editValue != null && editValue != DBNull.Value && editValue is DateTime) return editValue;
							return DateTime.Today;
						default: return DateTime.Today;
					}
				}
				return dt;
			}
			return null;
		}

		protected override void OnLostFocus(EventArgs e) {
			if(needsConvertEditText) UpdateEditValue();
			base.OnLostFocus(e);
		}

		protected virtual void UpdateEditValue() {
			if(textBoxEditor != null) {
				this.EditValueCore = ConvertDisplayTextToEditValue(this.textBoxEditor.EditValue);
				needsConvertEditText = false;
			}
		}
		protected override string GetSimpleDisplayText() {
			if(EditValue == null || EditValue is DBNull || !(EditValue is DateTime)) return "";
			return ((DateTime)EditValue).ToString("d");
		}

		internal DatePopup Popup { 
			get { return base.Popup as DatePopup;}
			set { base.Popup = value;}
		}
		/// <summary>
		/// Unsaved typed text wins when it parses to a date; empty text leaves today's date.
		/// </summary>
		internal DateTime GetPopupDateValue() {
			DateTime retval = DateTime.Today;
			if(IsModified && textBoxEditor != null) {
				object i = ConvertDisplayTextToEditValue(textBoxEditor.EditValue);
				if(i is DateTime) retval = (DateTime)i;
			} else retval = this.DateTime;
			return retval;
		}
		protected override void CreateProperties() {
			PropertiesCore = new PersistentDateEdit();
		}
		protected override void OnKeyDown(KeyEventArgs e) {
			// Enter commits the typed text and is marked handled before the base handler runs.
			if(e.KeyData == Keys.Enter && textBoxEditor != null) {
				EditValueCore = ConvertDisplayTextToEditValue(textBoxEditor.EditValue);
				e.Handled = true;
			}
			base.OnKeyDown(e);
		}
		public DateTime DateTime {
			get { 
				if(EditValue == null || EditValue == DBNull.Value || !(EditValue is DateTime)) {
					// A non-empty text never yields null, and every fallback is a DateTime, so
					// this cast always has a value: a parsed date, the previous date, or today.
					return (DateTime)ConvertDisplayTextToEditValue("Xtra");
				}
				return (DateTime)EditValue;
			}
			set { 
				// A new value is stored as given.
				if(!(EditValue is DateTime) || value != (DateTime)EditValue)
					EditValueCore = value;
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public override string Text { get { return GetDisplayText(); } }

		[Category("Appearance"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), TypeConverter(typeof(ExpandableObjectConverter))]
		public new PersistentDateEdit Properties { 
			get { return base.Properties as PersistentDateEdit; }
			set { base.Properties = value; }
		}
		protected override void CreatePopup() {
			Popup = new DatePopup(this);
		}
	}
}
