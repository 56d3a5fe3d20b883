/*
 * Turns a TextBox into a masked editor when MaskData.MaskType is not None, and leaves it a plain
 * text box otherwise. In mask mode a MaskCharsManager holds one MaskedChar per shown position.
 * Keys and characters are caught in IsInputKey and IsInputChar and applied to those chars, and
 * Text is then rebuilt from the manager. OnTextChanged parses the text back into the manager and
 * feeds SetEditValue, which raises a cancellable EditValueChanging and then EditValueChanged. The
 * enableValueChanging flag keeps internal text rewrites from raising either event. LiteralChar
 * holds a fixed character, MatchedChar checks input with a regex, and ManagedChar also reports
 * each change to a CharsManager, which grows or shrinks a run of chars between a minimum and a
 * maximum count.
 */
using System;
using System.Text.RegularExpressions;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections;
using System.Data;
using System.Runtime.InteropServices;

namespace DorleMex.XtraEditors.Controls {
	#region MaskBox
	/// <summary>
	/// With MaskType None the box edits like a normal TextBox, and EditValue follows Text.
	/// </summary>
	[System.ComponentModel.DefaultProperty("EditValue")]
	[System.ComponentModel.ToolboxItem(false)]
	public class MaskBox : TextBox {
		/// <summary>
		/// HandleInputKey sets this during IsInputKey, and ProcessDialogKey reads it afterwards for
		/// the same key, so those two calls must stay in that order.
		/// </summary>
		bool keyHandled = false;
		/// <summary>
		/// HandleInputChar sets this during IsInputChar, and ProcessDialogChar reads it afterwards
		/// for the same character.
		/// </summary>
		bool charHandled = false;
		/// <summary>
		/// In mask mode this holds MaskManager.SaveLiteralText from the last accepted change, which
		/// can differ from the displayed Text.
		/// </summary>
		string editValue = "";
		/// <summary>
		/// While this is false, SetEditValue does nothing, so text written by the control itself
		/// raises no value events.
		/// </summary>
		bool enableValueChanging = true;
		bool showValidatingForm = true;
		/// <summary>
		/// Guards OnTextChanged against itself: that handler rewrites Text, and the nested call
		/// only refreshes textLength.
		/// </summary>
		bool textChanged = false;
		/// <summary>
		/// Cached in OnTextChanged; the SelectionStart setter and the caret moves use it as the
		/// upper bound.
		/// </summary>
		int textLength = 0;
		/// <summary>
		/// Captured on KeyDown so that ResetText can put the caret back after a change is
		/// cancelled.
		/// </summary>
		int oldSelectionStart = 0;
		int oldSelectionLength = 0;
		MaskCharsManager maskManager;
		[DllImport("USER32.DLL")]
		static extern bool MessageBeep(int type);
		/// <summary>
		/// Where USER32 is missing (Mono on Linux) the managed system beep is used.
		/// </summary>
		static void Beep() {
			// Plays the default system beep through USER32.
			try {
				MessageBeep(-1);
			}
			catch(DllNotFoundException) {
				System.Media.SystemSounds.Beep.Play();
			}
			catch(EntryPointNotFoundException) {
				System.Media.SystemSounds.Beep.Play();
			}
		}
		/// <summary>
		/// Holds the text from the last validation that passed. Escape restores it, and
		/// ResetTextView clears it, after which Escape does nothing until the next successful
		/// validation.
		/// </summary>
		string prevText;
		[DefaultValue(true), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool ShowValidatingForm {
			get { return showValidatingForm; }
			set { showValidatingForm = value; }
		}
	#region Props
		[DefaultValue(0)]
		public override int MaxLength {
			get { return base.MaxLength; }
			// While a mask is active, assignments are ignored, and ValidateProperties keeps
			// MaxLength at 0 so that only the mask limits the length.
			set {
				if(IsEmptyMask) {
					base.MaxLength = value;
					// Writes the current value again so the new limit takes effect without raising
					// value events.
					SetTextWithoutValue(EditValue);
				}
			}
		}
		[DefaultValue(CharacterCasing.Normal)]
		public new CharacterCasing CharacterCasing {
			get { return base.CharacterCasing; }
			set {
				if(IsEmptyMask) {
					base.CharacterCasing = value;
					SetTextWithoutValue(EditValue);
				}
			}
		}
		public new int SelectionStart {
			get { return base.SelectionStart; }
			set {
				// Out-of-range positions are ignored. For text "12-34" (textLength 5), position 5
				// puts the caret after the last character, and 6 is dropped.
				if(value < 0 || value > textLength) return;
				if(value != SelectionStart) {
					base.SelectionStart = value;
					// In mask mode the caret selects one character, so typing overwrites it.
					if(!IsEmptyMask) SetSelectionLength();
				}
			}
		}
		[Category("Mask"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Browsable(true)]
		public MaskData MaskData {
			get { return MaskManager.MaskData; }
			set {
				// The handler moves from the old MaskData to the new one, so only the current data
				// can trigger a refresh.
				MaskManager.MaskData.AfterChange -= new ChangeEventHandler(maskData_AfterChange);
				MaskManager.MaskData = value;
				MaskManager.MaskData.AfterChange += new ChangeEventHandler(maskData_AfterChange);
				ResetTextView();
				ValidateProperties();
			}
		}
		[Category("Mask")]
		public string EditValue {
			get { return editValue; }
			set {
				// A programmatic set stores the value directly and writes the text with value
				// events suppressed, so neither EditValueChanging nor EditValueChanged is raised.
				editValue = value;
				if(IsEmptyMask) {
					SetTextWithoutValue(value);
					return;
				}
				// Rebuilds the chars from the value. The manager's Text includes the literals, and
				// empty positions show the blank.
				MaskManager.Reset();
				MaskManager.SetItems(value);
				SetTextWithoutValue(MaskManager.Text);
			}
		}
	#endregion Props
	#region Private Prop
		MaskedChar SelectedMaskChar { get { return MaskManager[SelectionStart]; } }
		/// <summary>
		/// Any exception while reading the mask type counts as no mask, so the box falls back to
		/// plain-text behaviour.
		/// </summary>
		bool IsEmptyMask {
			get {
				try {
					return (MaskData.MaskType == MaskType.None);
				}
				catch {
					return true;
				}
			}
		}
		/// <summary>
		/// Created on first use, and the AfterChange subscription is attached at that moment.
		/// </summary>
		MaskCharsManager MaskManager {
			get {
				if(maskManager == null) {
					maskManager = new MaskCharsManager();
					maskManager.MaskData.AfterChange += new ChangeEventHandler(maskData_AfterChange);
				}
				return maskManager;
			}
		}
	#endregion Private Prop
	#region EditValueChanged
		static readonly object EditValueChangedEvent = new object();
		public event EventHandler EditValueChanged {
			add { Events.AddHandler(EditValueChangedEvent, value); }
			remove { Events.RemoveHandler(EditValueChangedEvent, value); }
		}
		void DoEditValueChanged() {
			EventHandler handler = (EventHandler)Events[EditValueChangedEvent];
			if(handler != null) handler(this, new EventArgs());
		}
	#endregion EditValueChanged
	#region EditValueChanging
		static readonly object EditValueChangingEvent = new object();
		public event ChangingEventHandler EditValueChanging {
			add { Events.AddHandler(EditValueChangingEvent, value); }
			remove { Events.RemoveHandler(EditValueChangingEvent, value); }
		}
		/// <summary>
		/// Returns true when a subscriber set Cancel, which means the new value is rejected.
		/// </summary>
		bool DoEditValueChanging(string newText) {
			ChangingEventArgs e = new ChangingEventArgs(newText);
			ChangingEventHandler handler = (ChangingEventHandler)Events[EditValueChangingEvent];
			if(handler != null) handler(this, e);
			return e.Cancel;
		}
	#endregion EditValueChanging
		public MaskBox() {
			InitializeComponent();
		}
		void InitializeComponent() {
			SelectionStart = 0;
			base.SelectionLength = 0;
			AutoSize = false;
			TabIndex = 0;
			BorderStyle = BorderStyle.None;
		}
		public void Reset() {
			SelectionStart = 0;
			base.SelectionLength = 0;
		}
		/// <summary>
		/// Only keys that the parent TextEdit claims go through the mask logic; with any other
		/// parent, no key does.
		/// </summary>
		bool IsNeededKey(Keys keyData) {
			TextEdit obj = Parent as TextEdit;
			if (obj != null && obj.IsNeededKey(new KeyEventArgs(keyData)))
				return true;
			return false;
		}
		/// <summary>
		/// Left empty so that scaling requests do not resize or move the box.
		/// </summary>
		protected override void ScaleCore(float dx, float dy) { }
		public void RaiseMouseDown(MouseEventArgs e) {
			OnMouseDown(e);
		}
		public void RaiseValidating(CancelEventArgs e) {
			MyValidating(e);
		}
		public void RaiseValidated(EventArgs e) {
			OnValidated(e);
		}
		public void RaiseInputChar(char charCode) {
			if(IsEmptyMask) {
				// Setting Text puts the caret at 0, so the position after the character is taken
				// first.
				int pos = SelectionStart + 1;
				// Example: Text "abc", selection start 1, length 1, char 'X' gives "a" + "X" + "c"
				// = "aXc", and the caret moves to 2.
				Text = Text.Substring(0, SelectionStart) + charCode + Text.Substring(SelectionStart + SelectionLength,
					textLength - (SelectionStart + SelectionLength));
				SelectionStart = pos;
				return;
			}
			HandleInputChar(charCode);
		}
		public void Assign(MaskData data) {
			// Works on a clone, so later edits to the caller's MaskData do not reach this box.
			MaskData = (MaskData)((ICloneable)data).Clone();
		}
		void ResetText(string text) {
			Text = text;
			// Clamps the caret to the new text. An old start of 7 on text now 5 long gives start 5
			// and a length of min(old, 0) = 0.
			SelectionStart = Math.Min(oldSelectionStart, textLength);
			SelectionLength = Math.Min(oldSelectionLength, textLength - SelectionStart);
		}
		protected override void OnKeyDown(KeyEventArgs e) {
			oldSelectionStart = SelectionStart;
			oldSelectionLength = SelectionLength;
			base.OnKeyDown(e);
		}
		void SetEditValue(string value) {
			if(enableValueChanging) {
				if(editValue != value) {
					// A rejected value puts editValue back on screen. The resulting text change
					// then finds an equal value and raises nothing.
					if(!DoEditValueChanging(value)) {
						editValue = value;
						DoEditValueChanged();
					} else ResetText(editValue);
				}
			}
		}
		void maskData_AfterChange(object sender, ChangeEventArgs e) {
			// Changes to the edit mask, the blank or the type rebuild the display. An edit-mask
			// change also moves the caret to the first editable position. Reassigning EditValue
			// then reparses the stored value under the new settings.
			if(e.NameEquals("EditMask", "Blank", "MaskType")) ResetTextView();
			if(e.NameEquals("EditMask")) ResetSelection();
			if(e.NameEquals("MaskType")) ValidateProperties();
			EditValue = editValue;
		}
		void ValidateProperties() {
			if(!IsEmptyMask) {
				// The CharacterCasing and MaxLength setters refuse changes while a mask is active,
				// so the defaults are forced here.
				base.CharacterCasing = CharacterCasing.Normal;
				base.MaxLength = 0;
			}
		}
		string GetClipboardText() {
			IDataObject iData = Clipboard.GetDataObject();
			if(iData.GetDataPresent(DataFormats.Text)) {
				return (string)iData.GetData(DataFormats.Text);
			}
			// Returns an empty string when the clipboard holds no text.
			return "";
		} 
		void GetFromClipboard() {
			if(ReadOnly) return;
			string data = GetClipboardText();
			// The pasted text is applied from the caret onwards, and RefreshText then runs the
			// normal value-change path.
			MaskManager.SetItems(data, SelectionStart);
			RefreshText();
		}
		void ClearSelection() {
			ClearChars(SelectionStart, SelectionLength);
		}
		/// <summary>
		/// Keeps the first selected char for the typed character to overwrite, and blanks the rest.
		/// </summary>
		void ClearExceptSelectedChar() {
			if(SelectionLength > 1) {
				ClearChars(SelectionStart + 1, SelectionLength - 1);
			}
		}
		void ClearChars(int index, int count) {
			MaskManager.SetItemsValue("", index, count);
		}
		void MoveToClipboard() {
			// The selection is copied even when the box is read-only; only the clearing is
			// skipped.
			if(SelectedText.Length > 0) {
				Clipboard.SetDataObject(SelectedText, true);
				if(ReadOnly) return;
				ClearSelection();
				RefreshText();
			}
		}
		void RefreshText() {
			if(!IsEmptyMask) SetText(MaskManager.Text);
		}
		void RefreshTextWithoutValue() {
			if(!IsEmptyMask) SetTextWithoutValue(MaskManager.Text);
		}
		void ResetTextView() {
			// The current text is captured before the rebuild and written back afterwards, so
			// OnTextChanged reparses it under the new mask settings.
			string txt = Text;
			RefreshTextWithoutValue();
			SetTextWithoutValue(txt);
			prevText = null;
		}
		void SetTextWithoutValue(string s) {
			// Handles nested calls, so an outer suppression is not switched back on too early.
			if(!enableValueChanging) {
				SetText(s);
				return;
			}
			enableValueChanging = false;
			SetText(s);
			enableValueChanging = true;
		}
		void SetText(string s) {
			int i = SelectionStart;
			Text = s;
			// Setting Text moves the caret, so the old position is restored; the SelectionStart
			// setter ignores it if it is beyond the new length.
			SelectionStart = i;
		}
		bool SetMaskedValue(MaskedChar maskChar, string s) {
			// A literal always accepts a value, so for a literal this only refreshes the text.
			if(maskChar != null && maskChar.SetValue(s)) {
				RefreshText();
				return true;
			}
			return false;
		}
		void SetSelectionLength() {
			if(SelectionStart < textLength) SelectionLength = 1;
		}
		void SetSelectionStart() {
			// After typing into the last position the caret stays on the last char: text length 5,
			// caret 5 becomes 4.
			if(SelectionStart >= textLength)
				SelectionStart = Math.Max(0, textLength - 1);
		}
		/// <summary>
		/// Steps left, skipping literals recursively. For "12-34" with the caret at 3, position 2
		/// is the literal '-', so the caret ends at 1. At position 0 the selection collapses
		/// instead.
		/// </summary>
		void InnerToLeft() {
			if(SelectionStart <= 0) {
				SelectionLength = 0;
				return;
			}
			SelectionStart--;
			if(SelectedMaskChar is LiteralChar) {
				InnerToLeft();
			}
		}
		public void MoveToLeft() {
			InnerToLeft();
		}
		public void MoveToRight() {
			// The caret may rest after the last char, and it does not go further.
			if(SelectionStart >= textLength) return;
			SelectionStart++;
			if(SelectedMaskChar is LiteralChar) {
				MoveToRight();
			}
		}
		void ResetSelection() {
			SelectionStart = 0;
			if(SelectedMaskChar is LiteralChar) {
				MoveToRight();
			}
		}
		protected bool HandleControlKey(Keys keyData) {
			bool res = false;
			// Ctrl is removed before the switch, so Ctrl+Shift+X matches no case here.
			if((keyData & Keys.Control) == Keys.Control) {
				keyData = keyData & ~Keys.Control;
			} else return res;
			switch(keyData) {
				case Keys.X:
					MoveToClipboard();
					res = true;
					break;
				case Keys.V:
					GetFromClipboard();
					res = true;
					break;
				default:
					break;
			}
			return res;
		}
		protected bool HandleShiftKey(Keys keyData) {
			bool res = false;
			if((keyData & Keys.Shift) == Keys.Shift) {
				keyData = keyData & ~Keys.Shift;
			} else return res;
			switch(keyData) {
				case Keys.Delete: 
					MoveToClipboard();
					res = true;
					break;
				case Keys.Insert:
					GetFromClipboard();
					res = true;
					break;
				default:
					break;
			}
			return res;
		}
		/// <summary>
		/// Checks keys in this order: plain keys, then Shift combinations, then Ctrl combinations.
		/// Back clears the selection and moves left, while Delete clears without moving. Arrow keys
		/// work even when the box is read-only.
		/// </summary>
		protected bool HandleInputKey(Keys keyData) {
			keyHandled = false;
			if(IsEmptyMask) return keyHandled;
			if(!IsNeededKey(keyData)) return keyHandled;
			switch(keyData) {
				case Keys.Back:
				case Keys.Delete:
					if(!ReadOnly) {
						ClearSelection();
						RefreshText();
						if(keyData == Keys.Back) MoveToLeft();
					}
					keyHandled = true;
					break;
				case Keys.Left:
				case Keys.Up:
					MoveToLeft();
					keyHandled = true;
					break;
				case Keys.Right:
				case Keys.Down:
					MoveToRight();
					keyHandled = true;
					break;
				case Keys.Escape:
					// Restores the last validated text without raising value events.
					if(prevText != null) SetTextWithoutValue(prevText);
					keyHandled = true;
					break;
				default:
					break;
			}
			if(!keyHandled)
				keyHandled = HandleShiftKey(keyData);
			if(!keyHandled)
				keyHandled = HandleControlKey(keyData);
			return keyHandled;
		}
		/// <summary>
		/// Clears the selected chars after the first and skips a literal under the caret. If the
		/// current managed char is empty and the next char is a literal equal to the typed one, the
		/// caret just jumps past that literal. Otherwise the character is stored only if its char
		/// accepts it, and the caret advances.
		/// </summary>
		protected bool HandleInputChar(char charCode) {
			charHandled = false;
			if(IsEmptyMask || ReadOnly) return charHandled;
			string s = Convert.ToString(charCode);
			// Characters that the pattern rejects are not handled here and pass on to the base
			// TextBox.
			if(Regex.IsMatch(s, @"[^\0-\20]")) {
				charHandled = true;
				ClearExceptSelectedChar();
				if(SelectedMaskChar is LiteralChar) {
					MoveToRight();
				}
				if(SelectedMaskChar is ManagedChar && SelectedMaskChar.IsEmpty) {
					MaskedChar manChar = MaskManager[SelectedMaskChar.Index + 1];
					if(manChar is LiteralChar && manChar.EditValue == s) {
						MoveToRight();
						return charHandled;
					}
				}
				if(SetMaskedValue(SelectedMaskChar, s)) {
					MoveToRight();
					SetSelectionStart();
				}
				else {
					// An invalid character is dropped, with a beep only when BeepOnError is set.
					if(MaskData.BeepOnError)
						Beep();
				}
			}
			return charHandled;
		}
		protected override bool IsInputChar(char charCode) {
			// Returning false for a handled character stops the TextBox from inserting it a second
			// time.
			if(HandleInputChar(charCode)) return false;
			return base.IsInputChar(charCode);
		}
		protected override bool IsInputKey(Keys keyData) {
			if(HandleInputKey(keyData)) return false;
			return base.IsInputKey(keyData);
		}
		protected override bool ProcessDialogKey(Keys keyData) {
			// A key handled in IsInputKey still raises KeyDown for subscribers, and reporting it
			// as processed keeps the form from acting on it.
			if(keyHandled) {
				base.OnKeyDown(new KeyEventArgs(keyData));
				return true;
			}
			return base.ProcessDialogKey(keyData);
		}
		protected override bool ProcessDialogChar(char charCode) {
			if(charHandled) {
				OnKeyPress(new KeyPressEventArgs(charCode));
				return true;
			}
			return base.ProcessDialogChar(charCode);
		}
		protected override void OnTextChanged(EventArgs e) {
			textLength = Text.Length;
			if(!textChanged) {
				textChanged = true;
				base.OnTextChanged(e);
				if(IsEmptyMask) {
					SetEditValue(Text);
				}
				else {
					// The typed text is parsed into the manager, the display is rewritten from it,
					// and the value becomes SaveLiteralText.
					MaskManager.SetItems(Text, true);
					SetTextWithoutValue(MaskManager.Text);
					SetEditValue(MaskManager.SaveLiteralText);
				}
				textChanged = false;
			}
		}
		protected override void OnGotFocus(EventArgs e) {
			base.OnGotFocus(e);
			if(IsEmptyMask) return;
			// On focus the display is refreshed, and the caret is placed on an editable char.
			SetTextWithoutValue(MaskManager.Text);
			SetSelectionLength();
			if(SelectedMaskChar is LiteralChar) {
				MoveToRight();
			}
		}
		protected override void OnLostFocus(EventArgs e) {
			// Suppresses LostFocus while a child control still holds the focus.
			if(!ContainsFocus) base.OnLostFocus(e);
		}
		protected override void OnMouseDown(MouseEventArgs e) {
			base.OnMouseDown(e);
			if(!IsEmptyMask && e.Button == MouseButtons.Left) {
				SetSelectionLength();
				if(SelectedMaskChar is LiteralChar) {
					MoveToRight();
				}
			}
		}
		protected override void OnValidated(EventArgs e) {
			if(!IsEmptyMask) {
				// With textChanged set, the text written here skips parsing and value events, and
				// only textLength is updated.
				textChanged = true;
				Text = MaskManager.GetSmartText(true);
				textChanged = false;
			}
			base.OnValidated(e);
		}
		protected void MyValidating(CancelEventArgs e) {
			if(IsEmptyMask || MaskData.IgnoreMaskBlank) {
				base.OnValidating(e);
				return;
			}
			// A non-negative index marks the first position that fails the mask. If validation is
			// cancelled, the caret moves there; if the text passes, it is saved for Escape.
			int i = MaskManager.GetMatchedIndex();
			if(i >= 0) {
				if(ShowValidatingForm) {
					OnValidateErrorOccured(e);
				}
				else e.Cancel = true;
				if(e.Cancel) {
					SelectionStart = i;
					return;
				}
			}
			else {
				prevText = Text;
			}
		}
		protected virtual void OnValidateErrorOccured(System.ComponentModel.CancelEventArgs e) {
			Form f = FindForm();
			string title = (f != null ? f.Text : "");
			DialogResult r = MessageBox.Show(f, "Invalid input value. Use escape key to abandon changes.", title,
				MessageBoxButtons.RetryCancel, MessageBoxIcon.Hand);
			// Retry cancels validation so the focus stays. Cancel lets validation go on with the
			// invalid text.
			if(r == DialogResult.Retry) e.Cancel = true;
		}
		protected override void OnParentChanged(EventArgs e) {
			base.OnParentChanged(e);
			if(IsEmptyMask) return;
			SetSelectionLength();
		}
	}
	#endregion MaskBox
	#region MaskedChar
	/// <summary>
	/// One position of a mask. Index searches the owner's list for this instance.
	/// </summary>
	abstract class MaskedChar : ICloneable {
		protected string value = "";
		protected string mask = "";
		protected MaskCharsManager owner;
		public string Mask { get { return mask; } }
		public abstract string EditValue { get; }
		public MaskCharsManager Owner { get { return owner; } }
		public bool IsValueMatch { get { return IsMatch(value); } }
		public bool IsEmpty { get { return value.Length == 0; } }
		/// <summary>
		/// For a MatchedChar an empty value shows the blank, so an empty position counts as blank.
		/// </summary>
		public bool IsBlank { get { return EditValue.Equals(owner.MaskData.Blank); } }
		public int Index { get { return owner.IndexOf(this); } }
		public MaskedChar(string mask, MaskCharsManager owner) {
			this.owner = owner;
			this.mask = mask;
		}
		public abstract bool IsMatch(string s);
		public abstract bool SetValue(string s);
		public abstract object Clone();
		public bool SetValue(char ch) {
			return SetValue(Convert.ToString(ch));
		}
		/// <summary>
		/// Inserts only when the char is not already in the list, and returns its index either way.
		/// </summary>
		public int InsertInList(int index) {
			if(!owner.Contains(this)) {
				owner.Insert(index, this);
			}
			return owner.IndexOf(this);
		}
	}
	#endregion MaskedChars
	#region LiteralChar
	class LiteralChar : MaskedChar {
		public override string EditValue {
			get { return value; }
		}
		public LiteralChar(string mask, MaskCharsManager owner) : base(mask, owner) {
			// For a mask such as "\-" or "-", an optional leading backslash is dropped, and the
			// next character becomes the fixed value; setting a value never changes it.
			Match m = System.Text.RegularExpressions.Regex.Match(mask, @"\\?(?<char>.)");
			if(m.Success) value = m.Groups["char"].Value;
		}
		public override bool SetValue(string s) {
			return true;
		}
		public override bool IsMatch(string s) {
			return true;
		}
		public override object Clone() {
			return new LiteralChar(mask, owner);
		}
	}
	#endregion LiteralChar
	#region MatchedChar
	/// <summary>
	/// The mask is a regex pattern, and an empty value shows the owner's blank.
	/// </summary>
	class MatchedChar : MaskedChar {
		protected MaskDirectives directives = MaskDirectives.None;
		public MaskDirectives Directives { get { return directives; } }
		public override string EditValue {
			get {
				if(value.Length > 0) return value;
				return owner.MaskData.Blank;
			} 
		}
		public MatchedChar(string mask, MaskDirectives directives, MaskCharsManager owner) : base(mask, owner) {
			this.directives = directives;
		}
		public MatchedChar(MatchedChar matchChar) : base(matchChar.Mask, matchChar.Owner) {
			this.directives = matchChar.Directives;
		}
		public string DirectiveValue(string s) {
			// If both flags are set, LowerCase wins.
			if ((directives & MaskDirectives.LowerCase) > 0) {
				return s.ToLower();
			} else if ((directives & MaskDirectives.UpperCase) > 0) {
				return s.ToUpper();
			}
			return s;
		}
		public override bool SetValue(string s) {
			// The directive is applied before matching, so 'a' under UpperCase is tested as "A".
			// An empty string is always accepted, which clears the char.
			string val = DirectiveValue(s);
			if((IsMatch(val)) || (val.Length == 0)) {
				value = val;
				return true;
			}
			return false;
		}
		public override bool IsMatch(string s) {
			// The match is not anchored, so a match anywhere in the string counts.
			return System.Text.RegularExpressions.Regex.IsMatch(s, mask);
		}
		public override object Clone() {
			return new MatchedChar(this);
		}
	}
	#endregion MatchChar
	#region ManagedChar
	class ManagedChar : MatchedChar {
		CharsManager manager;
		public CharsManager Manager { get { return manager; } }
		protected ItemState state = ItemState.Unchanged;
		public ItemState State { get { return state; } set { state = value; } }
		public ManagedChar(MatchedChar matchChar, CharsManager manager) : base(matchChar) {
			this.manager = manager;
		}
		public ManagedChar(string mask, MaskDirectives directives, MaskCharsManager owner, CharsManager manager) : base(mask, directives, owner) {
			this.manager = manager;
		}
		/// <summary>
		/// Every successful set is reported so the run can grow or shrink, and a failed set still
		/// triggers a state check.
		/// </summary>
		public override bool SetValue(string s) {
			if(base.SetValue(s)) {
				if(manager != null) manager.OnChangeValue(this);
				return true;
			}
			if(manager != null)
				manager.CheckState();
			return false;
		}
		public override object Clone() {
			return new ManagedChar(this, manager);
		}
		public override bool IsMatch(string s) {
			return (System.Text.RegularExpressions.Regex.IsMatch(s, mask) || s.Length == 0);
		}
	}
	#endregion ManagedChar
	#region MaskCharCollection
	/// <summary>
	/// The indexer returns null out of range, and its setter ignores such indexes. LastItem is null
	/// when the list is empty, and Add refuses null and returns -1.
	/// </summary>
	class MaskCharCollection : System.Collections.ArrayList {
		private bool IndexIsCorrected(int index) {
			return (index >= 0 && index < Count);
		}
		public new MaskedChar this[int index] {
			get {
				if(!IndexIsCorrected(index)) return null;
				return (MaskedChar)base[index];
			}
			set {
				if(IndexIsCorrected(index)) {
					base[index] = value;
				}
			}
		}
		public override int Add(object value) {
			if(value == null) return -1;
			return base.Add(value);
		}
		public MaskedChar LastItem { get { return this[Count - 1]; } }
	}
	#endregion MaskCharCollection
	#region CharsManager
	/// <summary>
	/// A run of chars whose count moves between minCount and maxCount. With the default constructor
	/// both counts are 0, so the run never grows.
	/// </summary>
	class CharsManager : MaskCharCollection {
		int minCount = 0;
		int maxCount = 0;
		public string SmartText {
			get {
				string res = "";
				foreach(MaskedChar maskChar in this) {
					// Blank positions are left out of the result.
					if(!maskChar.IsBlank) res += maskChar.EditValue;
				}
				return res;
			}
		}
		private bool CanRemove(ManagedChar manChar) {
			// Never goes below minCount, and always keeps at least one char.
			return (Count > minCount) && (Count > 1);
		}
		private bool NeedAdd {
			// Adds when the count is under the minimum, or when there is room and the last char is
			// filled or missing. Example: min 1, max 3, chars "5" and "7": the last char is not
			// blank and 2 < 3, so a char is added.
			get { return (Count < minCount) || 
				(CanAdd && ((LastItem == null) || (!LastItem.IsBlank))); }
		}
		private bool CanAdd { get { return Count < maxCount; } }
		public CharsManager() {
		}
		public CharsManager(int minCount, int maxCount) {
			this.minCount = minCount;
			this.maxCount = maxCount;
		}
		#region Check Methods
		public void OnChangeValue(ManagedChar manChar) {
			if(manChar.IsEmpty && CanRemove(manChar)) {
				RemoveChar(manChar);
			}
			CheckState();
		}
		public void CheckState() {
			if(NeedAdd) {
				AddChar();
			}
		}
		private void RemoveChar(ManagedChar manChar) {
			Remove(manChar);
			manChar.State = ItemState.Deleted;
		}
		private void AddChar() {
			if(Count > 0) {
				ManagedChar refChar;
				// The last item must be a ManagedChar, or the cast throws.
				refChar = (ManagedChar)this[Count - 1];
				ManagedChar newChar;
				newChar = (ManagedChar)refChar.Clone();
				if(newChar.InsertInList(refChar.Index + 1) >= 0) {
					Add(newChar);
					newChar.State = ItemState.Added;
				}
			}
		}
		#endregion Check Methods
	}
	#endregion CharsManager
}
