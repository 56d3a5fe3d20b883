/*
 * Keeps the combo-box selection tied to the edit value: SelectedIndex is looked up from EditValue
 * in the item list, and setting it writes the chosen item's value back. Key presses flow from
 * OnKeyPress into ProcessComboBoxKey, which builds a search string, finds a matching item with
 * FindItem, and updates the text, the text selection, the popup and the highlighted popup row.
 * findString is shared state that is cleared on focus changes, on popup close and when the index
 * is set. SetupViewInfo passes it to the view info, so PainterComboBox can draw the matched prefix
 * normally and the remainder highlighted. Arrow keys and double-clicks move through the items
 * through StepItem. PickImage adapts all of this to image items and requests a resize when its
 * image lists change.
 */
using System;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Data;
using DorleMex.Utils;
using DorleMex.Utils.Drawing;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Painters;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Drawing;
using DorleMex.XtraEditors.Repository;
namespace DorleMex.XtraEditors {
	#region ComboBox
	[ToolboxItem(true)]
	public class ComboBox : PopupBase {
		public ComboBox() : this(null) {
		}
		/// <summary>
		/// The typed search text. Without a text box this is the only record of the characters
		/// typed.
		/// </summary>
		protected string findString = "";
		/// <summary>
		/// Snapshot of SelectedIndex taken in OnValueChanging and compared in OnValueChanged.
		/// </summary>
		protected int selInd = -2;
		public ComboBox(Persistent.PersistentComboBox persistent) : base(persistent) {
		}
		protected override void SetupDefaultProperties() {
			base.SetupDefaultProperties();
			// The editor turns Ctrl-scroll off, overriding the settings default, so plain Up and
			// Down keys step through the items.
			Properties.UseCtrlScroll = false;
		}
		protected override void OnPopupCloseUp(object sender, CloseUpEventArgs e) {
			// On an accepted close, the selected item's value is committed before the base
			// handling runs.
			if (Popup != null && e.AcceptValue && SelectedItem != null) EditValueCore = SelectedItem.Value;
			base.OnPopupCloseUp(sender, e);
		}
		/// <summary>
		/// When the base call returns true, the popup selection is refreshed and, with
		/// auto-complete on, the text is fully selected. Otherwise the text selection and the
		/// search string are cleared and the view is redrawn.
		/// </summary>
		protected override bool SwitchPopupActivityCore(bool mode) {
			bool res = base.SwitchPopupActivityCore(mode);
			if (Popup != null && Popup.control != null) {
				if (res) {
					Popup.control.RefreshSelection();
					if (textBoxEditor != null && Properties.AutoComplete) textBoxEditor.SelectAll();
				}
				else {
					if (textBoxEditor != null) textBoxEditor.Select(0, 0);
					findString = "";
					RefreshViewInfo();
				}
			}
			return res;
		}
		/// <summary>
		/// Up and Down are claimed while the popup is visible, or when Ctrl-scroll is off, or when
		/// Ctrl is held.
		/// </summary>
		public override bool IsNeededKey(KeyEventArgs e) {
			if (base.IsNeededKey(e)) return true;
			if (e.KeyCode == Keys.Down || e.KeyCode == Keys.Up) {
				if (Popup != null && Popup.IsVisible) return true;
				if (!Properties.UseCtrlScroll || e.Control) return true;
			}
			return false;
		}
		#region Events
		[Browsable(true), Category("Appearance"), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public new Persistent.PersistentComboBox Properties { get { return base.Properties as Persistent.PersistentComboBox; } set { base.Properties = value;} }
		public event EventHandler SelectedIndexChanged { add { if (Properties != null) Properties.SelectedIndexChanged += value; } remove { if (Properties != null) Properties.SelectedIndexChanged -= value; } }
		protected void RaiseSelectedIndexChanged() {
			if (Properties != null) Properties.RaiseSelectedIndexChanged(this, EventArgs.Empty);
		}
		protected void RaiseSelectedItemChanged() {
			if (Properties != null) Properties.RaiseSelectedItemChanged(this, EventArgs.Empty);
		}
		public event EventHandler SelectedItemChanged { add { if (Properties != null) Properties.SelectedItemChanged += value; } remove { if (Properties != null) Properties.SelectedItemChanged -= value; } }
		protected override void OnValueChanging(ChangingEventArgs e) {
			base.OnValueChanging(e);
			selInd = SelectedIndex;
		}
		protected override void OnValueChanged() {
			base.OnValueChanged();
			// Both events fire together, and only when the index actually differs from the
			// snapshot.
			if (selInd != SelectedIndex) {
				RaiseSelectedIndexChanged();
				RaiseSelectedItemChanged();
			}
		}
		#endregion
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int SelectedIndex {
			get {
				// Found by matching EditValue against the item values; SelectedItem treats any
				// negative result as meaning no selection.
				return Properties.Items.IndexByValue(EditValue);
			}
			set {
				// If the indexer yields null, EditValue is cleared. The search string is reset and
				// the text is reselected in either case.
				if (SelectedIndex == value) return;
				ComboBoxItem val = Properties.Items[value];
				findString = "";
				if (val != null) EditValueCore = val.Value;
				else EditValueCore = null;
				if (textBoxEditor != null) textBoxEditor.SelectAll();
			}
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ComboBoxItem SelectedItem {
			get {
				if (SelectedIndex < 0) return null;
				return Properties.Items[SelectedIndex];
			}
			set { 
				int ind = Properties.Items.IndexOf(value);
				SelectedIndex = ind;
			}
		}
		protected override void CreateProperties() {
			Properties = new Persistent.PersistentComboBox();
		}
		new internal PopupComboBox Popup { get { return base.Popup as PopupComboBox; } set { base.Popup = value; } }
		protected override void CreatePopup() {
			Popup = new PopupComboBox(this);
		}
		/// <summary>
		/// Returns 0 for an empty list. With cycle on, the index wraps: for 3 items at index 2, a
		/// delta of 1 gives 3 % 3 = 0. Without cycle, the result is clamped to the range 0 to 2. A
		/// current index of -1 plus a delta of 1 gives 0.
		/// </summary>
		protected virtual int StepItem(int delta, bool cycle) {
			if (Properties.Items.Count <= 0) return 0;
			int counter = SelectedIndex;
			counter += + delta;
			if (cycle) counter %= Properties.Items.Count;
			else {
				if (counter >= Properties.Items.Count) counter = Properties.Items.Count - 1;
				if (counter < 0) counter = 0;
			}
			return counter;
		}
		protected override void OnKeyDown(KeyEventArgs e) {
			base.OnKeyDown(e);
			// Keys that are already handled, keys with Alt, and any key while the popup is visible
			// are left to other code.
			if (e.Handled || e.Alt) return;
			if (Popup != null && Popup.IsVisible) return;
			int incr = 0;
			switch (e.KeyCode) {
				case Keys.Down: if (!Properties.UseCtrlScroll || e.Control) incr = 1;break;
				case Keys.Up: if (!Properties.UseCtrlScroll || e.Control) incr = -1; break;
				// Right sets zero, so it falls through to the early return and changes nothing.
				case Keys.Right: incr = 0; break;
			}
			if (incr == 0) return;
			// Steps one item without wrapping, so the first and last items stop the movement.
			int counter = StepItem(incr, false);
			SelectedIndex = counter;
			e.Handled = true;
		}
		protected override void Clicks(MouseEventArgs e) {
			// A double-click on an editable, single-click editor with cycling on and the popup
			// hidden advances one item, wrapping at the end, instead of running the base click
			// handling.
			if ((Properties.ShowDropDown == ShowDropDown.SingleClick) && e.Clicks == 2 &&
				!Properties.ReadOnly && Properties.CycleOnDblClick) {
				if (Popup == null || !Popup.IsVisible) { 
					int counter = StepItem(1, true);
					SelectedIndex = counter;
					return;
				}
			}
			base.Clicks (e);
		}
		/// <summary>
		/// Returns the first item in list order that matches. Both strings are lower-cased unless
		/// the search is case-sensitive. A partial search compares str with the item's leading
		/// characters, so "ap" matches "Apple", while an item text shorter than str matches only if
		/// the two are equal. An empty str returns null.
		/// </summary>
		protected ComboBoxItem FindItem(string str, bool partialSearch, bool caseSensitive) {
			if (str.Length == 0) return null;
			if (!caseSensitive) str = str.ToLower();
			foreach (ComboBoxItem item in Properties.Items) {
				string txt = item.ToString();
				if (txt == null) continue;
				if (!caseSensitive) txt = txt.ToLower();
				if (partialSearch) {
					if (str == txt.Substring(0, Math.Min(txt.Length, str.Length))) return item;
				}
				else 
					if (str == txt) return item;
			}
			return null;
		}
		protected override void OnLostFocus(EventArgs e) {
			findString = "";
			base.OnLostFocus (e);
		}
		protected override void OnGotFocus(EventArgs e) {
			findString = "";
			base.OnGotFocus (e);
		}
		/// <summary>
		/// Handles printable characters and backspace (8) and returns false for everything else and
		/// when read-only. With a text box, newText is the text as it would be after the key. For
		/// example, Text "Apple" with "ple" selected (start 2, length 3) and 'r' typed gives "Apr"
		/// and selStart 3. Backspace over that same selection removes the selection plus the
		/// character before it, Remove(1, 4), which gives "A" and selStart 1.
		/// </summary>
		protected virtual bool ProcessComboBoxKey(char charCode) {
			if (Properties.ReadOnly) return false;
			char code = charCode;
			string newText = null;
			ComboBoxItem item = null;
			int selStart = -1;
			if (!Char.IsControl(code) || code == 8) { 
				if (textBoxEditor == null) {
					if (code == 8) findString = findString.Substring(0, Math.Max(0, findString.Length - 1));
					else if (!Char.IsControl(charCode)) findString += charCode.ToString(); 
				}
				else {
					newText = Text;
					if (code == 8) {
						if (SelectionLength > 0) {
							if (SelectionLength >= newText.Length) { 
								newText = "";
								selStart = 0;
							}
							else {
								newText = newText.Remove(Math.Max(0, SelectionStart - 1), SelectionLength + 1);
								selStart = SelectionStart - 1;
							}
						}
						else if (newText.Length > 0 && SelectionStart > 0) {
							newText = newText.Remove(SelectionStart - 1, 1);
							selStart = SelectionStart - 1;
						}
					}
					else {
						newText = newText.Substring(0, SelectionStart) + charCode.ToString() + newText.Substring(SelectionStart + SelectionLength, newText.Length - (SelectionStart + SelectionLength));
						selStart = SelectionStart + 1;
					}
					findString = newText;
				}
				// On a match the full item text is shown, and the auto-completed tail is selected
				// from selStart. For example, with "Ap" typed and "Apple" found, characters 2 to
				// 5, "ple", are selected.
				item = FindItem(findString, Properties.AutoComplete, Properties.CaseSensitive);
				if (item != null) {
					Text = item.ToString();
					if (textBoxEditor != null) {
						SelectionStart = Math.Max(0, selStart);
						SelectionLength = Text.Length - Math.Max(0, selStart);
					}
				}
				else {
					// With no match, an editable box keeps the typed text with the caret at
					// selStart. A disabled editor drops the last character instead, so the search
					// stays on the last prefix that matched.
					if (Properties.TextEditStyle != TextEditStyles.DisableTextEditor) { 
						Text = findString;
						if (textBoxEditor != null) {
							SelectionStart = Math.Max(0, selStart);
							SelectionLength = 0;
						}
					}
					else {
						if (findString.Length > 1) findString = findString.Substring(0, findString.Length - 1);
						else findString = "";
					}
				}
				if (Properties.ImmediatePopup) { 
					if (Popup == null || !Popup.IsVisible) SwitchPopupActivity(true);
				}
				// The search is repeated after the popup may have opened. With a text box, the
				// popup row is set even when nothing matches, from IndexOf(null).
				if (Popup != null) {
					item = FindItem(findString, Properties.AutoComplete, Properties.CaseSensitive);
					if (item != null || textBoxEditor != null) Popup.control.SelectedIndex = Properties.Items.IndexOf(item);
				}
				this.RefreshViewInfo(true);
				// Returning true makes OnKeyPress mark the key as handled.
				return true;
			}
			return false;
		}
		protected override void SetupViewInfo() {
			base.SetupViewInfo ();
			// The search string is used for painting only without a text box. With one, it is
			// blanked, so the painter draws normally.
			if (textBoxEditor == null) (viewInfo as ComboBoxViewInfo).FindString = findString;
			else (viewInfo as ComboBoxViewInfo).FindString = "";
		}
		protected override void OnKeyPress(KeyPressEventArgs e) {
			base.OnKeyPress(e);
			if (!e.Handled) e.Handled = ProcessComboBoxKey(e.KeyChar);
		}
	}
	#endregion
	#region PickImage
	[ToolboxItem(true)]
	public class PickImage : ComboBox {
		public PickImage() : this(null) { }
		public PickImage(Persistent.PersistentPickImage p) : base(p) { }
		/// <summary>
		/// Left and Right are removed from the claimed keys after base setup, leaving them to
		/// default handling.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent ();
			if (this.neededKeys != null) {
				this.neededKeys.Remove(Keys.Left);
				this.neededKeys.Remove(Keys.Right);
			}
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual object Value {
			get { return ConvertDisplayTextToEditValue(Text);}
			set {
				int ind = Properties.Items.IndexByValue(value);
				if (ind != -1) Text =  Properties.Items[ind].Description as string;
			}
		}
		[Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), RefreshProperties(RefreshProperties.All),
		TypeConverter("DorleMex.XtraEditors.TypeConverters.PickImageItemsDescriptionsTypeConverter, DorleMex.XtraEditors.Design")]
		public override string Text {
			get {
				return base.Text;
			}
			set {
				base.Text = value;
			}
		}
		/// <summary>
		/// Exact, case-sensitive comparison with each item's ToString; the first match wins and the
		/// result is null if none matches.
		/// </summary>
		protected override object ConvertDisplayTextToEditValue(string str) {
			for (int i = 0; i < Properties.Items.Count; i++) if (Properties.Items[i].ToString() == str) return Properties.Items[i].Value;
			return null;
		}
		protected override void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			// When updates end or an image list changes while SmallImages is set, an "OnResize"
			// message is appended before the base processing runs.
			if(e.IsExists("EndUpdates") || e.IsExists("SmallImages") || e.IsExists("LargeImages")) {
				if(Properties.SmallImages != null) e.Messages.Add(new ChangeMessage(sender, "OnResize"));
			}
			base.PropertiesChanged (sender, e);
		}
		new internal PopupPickImage Popup { get { return base.Popup as PopupPickImage; } set { base.Popup = value; } }
		protected override void CreatePopup() {
			Popup = new PopupPickImage(this);
		}
		protected override void CreateProperties() {
			Properties = new Persistent.PersistentPickImage();
		}
		#region Events
		[Browsable(true), Category("Appearance"), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public new Persistent.PersistentPickImage Properties { get { return base.Properties as Persistent.PersistentPickImage; } set { base.Properties = value;} }
		#endregion
	}
	#endregion
}

namespace DorleMex.XtraEditors.Painters {
	using DorleMex.Utils.Paint;
	using DorleMex.XtraEditors;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Drawing;
	using DorleMex.Utils;
	using System.Drawing;
	using System.Windows.Forms;
	#region PainterComboBox
	public class PainterComboBox : PainterPopup {
		/// <summary>
		/// Falls back to normal painting when there is no search string or it equals the whole
		/// display text. Otherwise the first findString.Length characters are drawn in the normal
		/// brushes and the rest in the system highlight colors, so with "Ap" typed and "Apple"
		/// shown, "ple" is highlighted. The text bounds are shifted 2 pixels to the right.
		/// </summary>
		public override void PaintEditorForeground(Graphics g, TextEditViewInfo vi) {
				ComboBoxViewInfo viCombo = vi as ComboBoxViewInfo;
				if (viCombo == null) return;
				string findString = viCombo.FindString;
				if (findString == null || findString.Length == 0 || findString == viCombo.DisplayText) {
						base.PaintEditorForeground(g, vi);
						return;
				}
				MultiColorDrawStringParams params1 = new MultiColorDrawStringParams();
				params1.Font = viCombo.Style.Font;
				params1.Text = viCombo.DisplayText;
				params1.Bounds = viCombo.EditRect;
				params1.Bounds.Offset(2, 0);
				params1.BackBrush = viCombo.Style.BackBrush;
				params1.Format = viCombo.Style.StrFormat;
				params1.Ranges = new CharacterRangeWithFormat[] {
																													new CharacterRangeWithFormat(0, findString.Length, viCombo.Style.ForeBrush, viCombo.Style.BackBrush),
																													new CharacterRangeWithFormat(findString.Length, viCombo.DisplayText.Length - findString.Length, SystemBrushes.HighlightText, SystemBrushes.Highlight),
																												};
				XPaint.Graphics.MultiColorDrawString(g, params1);
		}
		
	}
	#endregion
}
