/*
 * A text editor control that shows a value and, when its style is Standard and it is enabled,
 * hosts a child MaskBox where the user actually types. ActivateEdit creates the box, pushes
 * settings to it through UpdateTextBox, routes its keyboard, mouse, focus and value events back
 * through this control, and turns off the control's own tab stop; DeActivateEdit undoes all of
 * that and disposes the box. Values move both ways: EditorValueChanged converts box text into
 * EditValueCore, and SyncronizeEditValueWithTextBox writes the current display text into the box.
 * The blockEditorTextChangedEvent flag keeps either direction from re-triggering the other, and
 * most public members forward to the box or return defaults when it is absent.
 */
namespace DorleMex.XtraEditors {
	using System;
	using System.Windows.Forms;
	using DorleMex.XtraEditors.Repository;
	using System.Drawing;
	using System.ComponentModel;
	using DorleMex.Utils;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Drawing;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.Persistent;

	[ToolboxItem(true)]
	public class TextEdit : BaseEdit {
		public TextEdit() : this(null) {
		}
		public TextEdit(PersistentTextEdit p) : base(p) {
		}
		/// <summary>
		/// Creates a PersistentTextEdit as the properties object, which the Properties accessor
		/// casts back to that type.
		/// </summary>
		protected override void CreateProperties() {
			PropertiesCore = new PersistentTextEdit();
		}
		/// <summary>
		/// Stored in its own field because the base tab stop is switched off while the box is
		/// active; UpdateTextBoxProperties and OnTabStopChanged copy this value onto the box.
		/// </summary>
		[DefaultValue(true)]
		public virtual bool TabStop {
			get { return tabStop; }
			set {
				if(tabStop == value) return;
				tabStop = value;
			}
		}
		/// <summary>
		/// Only the DisableTextEditor style makes the control not need focus.
		/// </summary>
		[Browsable(false), 
		 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override bool IsNeedFocus { get { return Properties.TextEditStyle == TextEditStyles.DisableTextEditor ? false : true; } }
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
		 Browsable(false)]
		public override ContextMenu ContextMenu {
			get { return base.ContextMenu; }
			set {
				base.ContextMenu = value;
				UpdateTextBox();
			}
		}
		/// <summary>
		/// Without a box, reads give 0 and writes are dropped; the same holds for SelectionLength,
		/// and SelectedText reads as null.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
		 Browsable(false)]
		public int SelectionStart {
			get { return textBoxEditor != null ? textBoxEditor.SelectionStart : 0; }
			set { if(textBoxEditor != null) textBoxEditor.SelectionStart = value; }
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), 
		 Browsable(false)]
		public int SelectionLength {
			get { return textBoxEditor != null ? textBoxEditor.SelectionLength : 0; }
			set { if(textBoxEditor != null) textBoxEditor.SelectionLength = value; }
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string SelectedText {
			get { return textBoxEditor != null ? textBoxEditor.SelectedText : null; }
			set { if(textBoxEditor != null) textBoxEditor.SelectedText = value; }
		}
		/// <summary>
		/// Subclasses return true to send Left and Right straight to the base check.
		/// </summary>
		protected virtual bool SkipArrowsCheck() { return false; }
		/// <summary>
		/// Left with the caret at 0 and no selection, or Right at the end with no selection,
		/// returns false so the key is not claimed. For example, with "abc" and the caret at 3,
		/// Right gives false. Both arrows give false when no box exists, and all other keys go to
		/// the base check.
		/// </summary>
		public override bool IsNeededKey(KeyEventArgs e) {
			if(!SkipArrowsCheck()) {
				if(e.KeyData == Keys.Left) {
					if(textBoxEditor == null || 
							(textBoxEditor.SelectionStart == 0 && textBoxEditor.SelectionLength == 0)) 
							return false;
				}

				if(e.KeyData == Keys.Right) {
					if(textBoxEditor == null || 
						(textBoxEditor.SelectionStart == textBoxEditor.Text.Length && textBoxEditor.SelectionLength == 0)) return false;
				}
			}

			return base.IsNeededKey (e);
		}
		/// <summary>
		/// Clipboard and undo calls do nothing while no box exists.
		/// </summary>
		public void Copy() {
			if(textBoxEditor != null) textBoxEditor.Copy();
		}
		public void Paste() {
			if(textBoxEditor != null) textBoxEditor.Paste();
		}
		public void Cut() {
			if(textBoxEditor != null) textBoxEditor.Cut();
		}
		public void Undo() {
			if(textBoxEditor != null) textBoxEditor.Undo();
		}

		public void ScrollToCaret() { 
			if(textBoxEditor != null) textBoxEditor.ScrollToCaret();
		}

		/// <summary>
		/// Pushes the current display text into the box before resetting the box; nothing happens
		/// without a box.
		/// </summary>
		public override void Reset() {
			if(textBoxEditor != null) {
				SyncronizeEditValueWithTextBox();
				textBoxEditor.Reset();
			}
		}

		public override void SelectAll() {
			if(textBoxEditor != null) textBoxEditor.SelectAll();
		}

		[
		Category("Appearance"), TypeConverter(typeof(ExpandableObjectConverter)), Browsable(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public new PersistentTextEdit Properties {
			get {
				return base.Properties as PersistentTextEdit;
			}
			set {
				base.Properties = value;
			}
		}

		/// <summary>
		/// A change named EndUpdate, Enabled or TextEditStyle creates the box only for an enabled
		/// Standard style and tears it down otherwise. After the base handler runs, UpdateTextBox
		/// copies the new values to the box.
		/// </summary>
		protected override void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			if(e.IsExists("EndUpdate") || e.IsExists("Enabled") || e.IsExists("TextEditStyle")) {
				if(Properties.TextEditStyle == TextEditStyles.Standard && Properties.Enabled) 
					ActivateEdit();
				else 
					DeActivateEdit();
			}
			base.PropertiesChanged (sender, e);
			UpdateTextBox();
		}
		/// <summary>
		/// Maps letters, digits, numpad keys, punctuation, editing keys and the arrows to
		/// themselves in neededKeys, after the base initialization, so the editor claims them;
		/// nothing is registered if neededKeys is null. It then clears EditorMouseDown subscribers
		/// and the box reference before ActivateEdit, which builds a box only when the style and
		/// state allow it.
		/// </summary>
		protected override void InitializeComponent() {
			Keys[] keys = new Keys[]{
					Keys.A,
					Keys.Add,
					Keys.B,
					Keys.Back,
					Keys.C,
					Keys.Clear,
					Keys.D,
					Keys.D0,
					Keys.D1,
					Keys.D2,
					Keys.D3,
					Keys.D4,
					Keys.D5,
					Keys.D6,
					Keys.D7,
					Keys.D8,
					Keys.D9,
					Keys.Decimal,
					Keys.Delete,
					Keys.Divide,
					Keys.E,
					Keys.End,
					Keys.F,
					Keys.F20,
					Keys.G,
					Keys.H,
					Keys.Home,
					Keys.I,
					Keys.Insert,
					Keys.J,
					Keys.K,
					Keys.L,
					Keys.Left,
					Keys.M,
					Keys.Multiply,
					Keys.N,
					Keys.NumPad0,
					Keys.NumPad1,
					Keys.NumPad2,
					Keys.NumPad3,
					Keys.NumPad4,
					Keys.NumPad5,
					Keys.NumPad6,
					Keys.NumPad7,
					Keys.NumPad8,
					Keys.NumPad9,
					Keys.O,
					Keys.OemCloseBrackets,
					Keys.Oemcomma,
					Keys.OemMinus,
					Keys.OemOpenBrackets,
					Keys.OemPeriod,
					Keys.OemPipe,
					Keys.Oemplus,
					Keys.OemQuestion,
					Keys.OemQuotes,
					Keys.OemSemicolon,
					Keys.Oemtilde,
					Keys.P,
					Keys.Q,
					Keys.R,
					Keys.Right,
					Keys.S,
					Keys.Space,
					Keys.Subtract,
					Keys.T,
					Keys.U,
					Keys.V,
					Keys.W,
					Keys.X,
					Keys.Y,
					Keys.Z};
			base.InitializeComponent ();
			this.oldTabStop = TabStop;
			if(neededKeys != null)
				for(int i = 0; i < keys.Length; i ++) {
					neededKeys[keys[i]] = keys[i];
				}

			EditorMouseDown = null;
			textBoxEditor = null;
			ActivateEdit();
		}
		/// <summary>
		/// Null whenever text editing is inactive, so every member checks it first.
		/// </summary>
		protected MaskBox textBoxEditor;
		/// <summary>
		/// Escape cancels the pending edit of the bound record before the key is passed on.
		/// </summary>
		protected virtual void EditorKeyDown(object sender, KeyEventArgs e) {
			if(e.KeyCode == Keys.Escape && BindingManager != null) BindingManager.CancelCurrentEdit();
			OnKeyDown(e);
		}
		protected virtual void EditorKeyUp(object sender, KeyEventArgs e) {
			OnKeyUp(e);
		}
		/// <summary>
		/// Escape (27), carriage return, line feed and tab are marked handled and never reach the
		/// box or OnKeyPress.
		/// </summary>
		protected virtual void EditorKeyPress(object sender, KeyPressEventArgs e) {
			if(e.KeyChar == (char)27 || e.KeyChar == '\r' || e.KeyChar == '\n' || e.KeyChar == '\t') {
				e.Handled = true;
				return;
			}
			OnKeyPress(e);
		}
		protected virtual void EditorGotFocus(object sender, EventArgs e) {
			OnGotFocus(e);
		}
		protected virtual void EditorLostFocus(object sender, EventArgs e) {
			OnLostFocus(e);
		}
		/// <summary>
		/// Only raises MouseLeave when the cursor is outside this control's client area, not when
		/// it merely moves from the box onto the border around it.
		/// </summary>
		protected virtual void EditorMouseLeave(object sender, EventArgs e) {  
			if(!this.ClientRectangle.Contains(this.PointToClient(Control.MousePosition))) 
				this.OnMouseLeave(e);
		}
		protected virtual void EditorClick(object sender, EventArgs e) { 
			this.OnClick(e);
		}
		protected virtual void EditorDoubleClick(object sender, EventArgs e) {
			this.OnDoubleClick(e);
		}
		protected virtual void EditorMouseEnter(object sender, EventArgs e) { 
			this.OnMouseEnter(e);
		}
		protected virtual void EditorValueChanging(object sender, ChangingEventArgs e) {
			RaiseValueChanging(e);
		}

		protected bool blockEditorTextChangedEvent = false;
		/// <summary>
		/// When the box text differs from the current display text, it is converted and stored
		/// under the flag. Any SyncronizeEditValueWithTextBox call triggered meanwhile then returns
		/// early instead of rewriting the box mid-edit.
		/// </summary>
		protected virtual void EditorValueChanged(object sender, EventArgs e) {
			if(!blockEditorTextChangedEvent) {
				if(textBoxEditor != null && textBoxEditor.EditValue != GetCurrentDisplayText()) {
					blockEditorTextChangedEvent = true;
					EditValueCore = ConvertDisplayTextToEditValue(textBoxEditor.EditValue);
					blockEditorTextChangedEvent = false;
				}
			}
		}
		protected virtual void EditorTextChanged(object sender, EventArgs e) {
			OnTextChanged(e);
		}
		/// <summary>
		/// Every value change is mirrored into the box after base handling.
		/// </summary>
		protected override void OnValueChanged() {
			base.OnValueChanged ();
			SyncronizeEditValueWithTextBox();
		}
		/// <summary>
		/// Resyncing after validation refreshes the box text from GetCurrentDisplayText, which
		/// depends on whether the box has focus.
		/// </summary>
		protected override void OnValidated(EventArgs e) {
			base.OnValidated(e);
			if(textBoxEditor != null)
				textBoxEditor.RaiseValidated(e);
			SyncronizeEditValueWithTextBox();
		}
		/// <summary>
		/// Box-relative coordinates are shifted by the box location. For example, a click at (5,3)
		/// in a box at (2,4) is reported as (7,7).
		/// </summary>
		protected virtual void EditorMouseUp(object sender, MouseEventArgs e) {
			OnMouseUp(new MouseEventArgs(e.Button, e.Clicks,
				e.X + textBoxEditor.Location.X, e.Y + textBoxEditor.Location.Y, e.Delta));
		}
		protected event MouseEventHandler EditorMouseDown;
		/// <summary>
		/// With defectiveMouse set, box presses are ignored here; otherwise noMouseCapture is true
		/// only for the duration of the forwarded OnMouseDown.
		/// </summary>
		protected virtual void EditorMouseDownEv(object sender, MouseEventArgs e) {
			if(defectiveMouse) return;
			if(EditorMouseDown != null) EditorMouseDown(sender, e);
			noMouseCapture = true;
			OnMouseDown(new MouseEventArgs(e.Button, e.Clicks,
				e.X + textBoxEditor.Left, e.Y + textBoxEditor.Top, e.Delta));
			noMouseCapture = false;
		}
		protected virtual void EditorMouseMove(object sender, MouseEventArgs e) {
			OnMouseMove(new MouseEventArgs(e.Button, e.Clicks,
				e.X + textBoxEditor.Location.X, e.Y + textBoxEditor.Location.Y, e.Delta));
		}

		/// <summary>
		/// Unless validation was cancelled by the base or the box, the box text is committed to the
		/// value.
		/// </summary>
		protected override void OnValidating(System.ComponentModel.CancelEventArgs e) {
			base.OnValidating(e);
			if(textBoxEditor != null)
				textBoxEditor.RaiseValidating(e);
			if(!e.Cancel) EditorValueChanged(this, EventArgs.Empty);
		}
		protected override void OnResize(EventArgs e) {
			base.OnResize (e);
			UpdateTextBox();
		}
		/// <summary>
		/// With defectiveMouse, presses inside the box bounds go to the box through RaiseMouseDown
		/// and skip base handling.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e) {
			if(defectiveMouse && textBoxEditor != null) {
				if(textBoxEditor.Bounds.Contains(e.X, e.Y)) {
					textBoxEditor.RaiseMouseDown(e);
					return;
				}
			}
			base.OnMouseDown (e);
		}
		/// <summary>
		/// After base handling, and only for an unhandled key on an editable control with a box,
		/// backspace (0x8) deletes the selection or else the character before the caret. For
		/// example, "abcd" with the caret at 2 becomes "acd". Character 0x16 pastes, other
		/// non-control characters go to the box as input, and remaining control characters are
		/// ignored.
		/// </summary>
		public override void SendKey(KeyPressEventArgs e) {
			base.SendKey(e);
			if(textBoxEditor == null || Properties.ReadOnly || e.Handled) return;
			switch(e.KeyChar) {
				case (char)0x8:
					if(SelectionLength > 0) 
						textBoxEditor.Text = textBoxEditor.Text.Remove(SelectionStart, SelectionLength);
					else if(SelectionStart > 0) 
						textBoxEditor.Text = textBoxEditor.Text.Remove(SelectionStart - 1, 1);
					break;
				case (char)0x16:
					Paste();
					break;
				default:
					if(!Char.IsControl(e.KeyChar)) 
						textBoxEditor.RaiseInputChar(e.KeyChar);
					break;
			}
		}

		protected override void OnGotFocus(EventArgs e) {
			base.OnGotFocus (e);
			ActivateEdit();
		}
		/// <summary>
		/// Resyncing on focus loss switches the box from the raw value text to the formatted
		/// display text.
		/// </summary>
		protected override void OnLostFocus(EventArgs e) {
			base.OnLostFocus (e);
			SyncronizeEditValueWithTextBox();
		}
		/// <summary>
		/// No focus rectangle is drawn while the focused control has an active box.
		/// </summary>
		protected override void SetupViewInfo() {
			base.SetupViewInfo();
			if(viewInfo != null) {
				(viewInfo as TextEditViewInfo).IsTextBoxActive = textBoxEditor != null;
				if((viewInfo as TextEditViewInfo).IsTextBoxActive && viewInfo.Focused) viewInfo.DrawFocusRect = false;
			}
		}
		/// <summary>
		/// Centres a font-high box vertically inside EditRect, inset 1 pixel on each side. For
		/// example, with a rect height of 20 and a font height of 13, indLen is 3, so the box sits
		/// 3 pixels down and is 14 high. A font taller than the rect gives indLen 0 and full
		/// height.
		/// </summary>
		protected virtual void CalcTextboxSize() {
			if(textBoxEditor == null) return;
			int fontHeight = Properties.Style.Font.Height;
			TextEditViewInfo vi = viewInfo as TextEditViewInfo;
			int indLen = (vi.EditRect.Height - Math.Min(fontHeight, vi.EditRect.Height)) / 2;
			Rectangle rect = new Rectangle(vi.EditRect.X + 1, vi.EditRect.Y + indLen, 
				vi.EditRect.Width - 2, vi.EditRect.Height - indLen * 2);
			if(rect != textBoxEditor.Bounds) {
				textBoxEditor.Bounds = rect;
			}
		}
		void UpdateTextBox() { UpdateTextBox(false); }
		/// <summary>
		/// With always true, every property is rewritten even when it is unchanged. Layout is
		/// suspended and the flag is set so that text changes caused by these writes do not feed
		/// back into the value. Mask data is copied only when it differs.
		/// </summary>
		protected virtual void UpdateTextBox(bool always) {
			if(textBoxEditor == null || Properties == null) return;
			blockEditorTextChangedEvent = true;
			textBoxEditor.SuspendLayout();
			CalcTextboxSize();
			UpdateTextBoxProperties(always);
			textBoxEditor.ResumeLayout();
			blockEditorTextChangedEvent = false;
			if(Properties.UseMaskBox) textBoxEditor.ShowValidatingForm = this.InplaceType == DorleMex.XtraEditors.Controls.InplaceType.Standalone;
			if(Properties.UseMaskBox && !textBoxEditor.MaskData.Compare(Properties.MaskData))
				textBoxEditor.MaskData.Assign(Properties.MaskData);
		}
		/// <summary>
		/// Far maps to Right and Center to Center; Near and any other value map to Left. The box
		/// tab index is always forced to 0.
		/// </summary>
		protected virtual void UpdateTextBoxProperties(bool always) {
			HorizontalAlignment ha = HorizontalAlignment.Left;
			switch(Properties.Style.HAlignment) {
				case DorleMex.Utils.HorzAlignment.Far:
					ha = HorizontalAlignment.Right;
					break;
				case DorleMex.Utils.HorzAlignment.Center:
					ha = HorizontalAlignment.Center;
					break;
				case DorleMex.Utils.HorzAlignment.Near:
					ha = HorizontalAlignment.Left;
					break;
				default:
					ha = HorizontalAlignment.Left;
					break;
			}
			if(textBoxEditor.TabStop != TabStop || always) textBoxEditor.TabStop = TabStop;
			if(textBoxEditor.ReadOnly != Properties.ReadOnly || always) textBoxEditor.ReadOnly = Properties.ReadOnly;
			if(textBoxEditor.TextAlign != ha || always) textBoxEditor.TextAlign = ha;
			if(textBoxEditor.ForeColor != Properties.Style.ForeColor || always) textBoxEditor.ForeColor = Properties.Style.ForeColor;
			if(textBoxEditor.BackColor != Properties.Style.BackColor || always) textBoxEditor.BackColor = Properties.Style.BackColor;
			if(textBoxEditor.Font != Properties.Style.Font || always) textBoxEditor.Font = Properties.Style.Font;
			if(textBoxEditor.HideSelection != Properties.HideSelection || always) textBoxEditor.HideSelection = Properties.HideSelection;
			if(textBoxEditor.TabIndex != 0 || always) textBoxEditor.TabIndex = 0;
			if(textBoxEditor.CharacterCasing != Properties.CharacterCasing || always) textBoxEditor.CharacterCasing = Properties.CharacterCasing;
			if(textBoxEditor.MaxLength != Properties.MaxLength || always) textBoxEditor.MaxLength = Properties.MaxLength;
			if(textBoxEditor.PasswordChar != Properties.PasswordChar || always) textBoxEditor.PasswordChar = Properties.PasswordChar;
			if(textBoxEditor.ContextMenu != Properties.ContextMenu || always) textBoxEditor.ContextMenu = Properties.ContextMenu;
		}
		/// <summary>
		/// Holds the base tab stop saved at activation, which DeActivateEdit restores.
		/// </summary>
		bool oldTabStop = true;
		bool tabStop = true;
		/// <summary>
		/// Writes the display text into the box only when it differs or EditValue is null, and
		/// restores the selection start and length around the write. Nothing happens while the flag
		/// is set.
		/// </summary>
		protected virtual void SyncronizeEditValueWithTextBox() {
			if(!blockEditorTextChangedEvent && textBoxEditor != null)
				if(textBoxEditor.EditValue != GetCurrentDisplayText() || EditValue == null) {
					blockEditorTextChangedEvent = true;
					int sstart = textBoxEditor.SelectionStart;
					int slen = textBoxEditor.SelectionLength;
					textBoxEditor.EditValue = GetCurrentDisplayText();
					textBoxEditor.SelectionStart = sstart;
					textBoxEditor.SelectionLength = slen;
					blockEditorTextChangedEvent = false;
				}
		}
		protected virtual void EditorTextValidated(object sender, EventArgs e) {
		}
		/// <summary>
		/// Returns false without creating anything in design mode, for a non-Standard style or
		/// while disabled. The box is built once: settings and text are applied before the handlers
		/// are attached, so this setup raises no forwarded events. Later calls only move focus into
		/// the box if this control holds focus, then resync.
		/// </summary>
		protected virtual bool ActivateEdit() {
			if(DesignMode || Properties.TextEditStyle != TextEditStyles.Standard || !Properties.Enabled) return false;
			if(textBoxEditor == null) {
				textBoxEditor = new MaskBox();
				if(textBoxEditor != null) {
					UpdateTextBox(true);
					SelectAll();
					SyncronizeEditValueWithTextBox();
					textBoxEditor.KeyDown += new KeyEventHandler(EditorKeyDown);
					textBoxEditor.KeyUp += new KeyEventHandler(EditorKeyUp);
					textBoxEditor.KeyPress += new KeyPressEventHandler(EditorKeyPress);
					textBoxEditor.GotFocus += new EventHandler(EditorGotFocus);
					textBoxEditor.LostFocus += new EventHandler(EditorLostFocus);
					textBoxEditor.MouseEnter += new EventHandler(EditorMouseEnter);
					textBoxEditor.MouseLeave += new EventHandler(EditorMouseLeave);
					textBoxEditor.MouseDown += new MouseEventHandler(EditorMouseDownEv);
					textBoxEditor.MouseUp += new MouseEventHandler(EditorMouseUp);
					textBoxEditor.MouseMove += new MouseEventHandler(EditorMouseMove);
					textBoxEditor.DoubleClick += new EventHandler(EditorDoubleClick);
					textBoxEditor.Click += new EventHandler(EditorClick);
					textBoxEditor.Validated += new EventHandler(EditorTextValidated);
					textBoxEditor.EditValueChanged += new EventHandler(EditorValueChanged);
					textBoxEditor.EditValueChanging += new ChangingEventHandler(EditorValueChanging);
					textBoxEditor.TextChanged += new EventHandler(EditorTextChanged);
					Controls.Add(textBoxEditor);
					this.oldTabStop = base.TabStop;
					base.TabStop = false;
				}
			}
			if(!textBoxEditor.ContainsFocus && this.ContainsFocus) 
				textBoxEditor.Focus();
			SyncronizeEditValueWithTextBox();
			return textBoxEditor != null;
		}
		/// <summary>
		/// Null and DBNull both give an empty string.
		/// </summary>
		protected virtual string GetSimpleDisplayText() {
			return (EditValue != null && !(EditValue is DBNull)) ? 
				EditValue.ToString() : "";
		}
		/// <summary>
		/// While the box has focus the raw value text is used for editing; otherwise the formatted
		/// GetDisplayText is used.
		/// </summary>
		protected string GetCurrentDisplayText() {
			if(textBoxEditor != null && textBoxEditor.ContainsFocus) return GetSimpleDisplayText();
			return GetDisplayText();
		}
		/// <summary>
		/// Commits pending box text when the box's Text differs from its EditValue, then detaches
		/// every handler, removes and disposes the box and restores the tab stop. Removing a
		/// handler with a new delegate works because C# matches delegates by target and method. The
		/// result is always false.
		/// </summary>
		protected virtual bool DeActivateEdit() {
			if(textBoxEditor != null) {
				if(Text != textBoxEditor.EditValue) 
					EditorValueChanged(this, EventArgs.Empty);

				textBoxEditor.TextChanged -= new EventHandler(EditorTextChanged);
				textBoxEditor.EditValueChanging -= new ChangingEventHandler(EditorValueChanging);
				textBoxEditor.EditValueChanged -= new EventHandler(EditorValueChanged);
				textBoxEditor.DoubleClick -= new EventHandler(EditorDoubleClick);
				textBoxEditor.Click -= new EventHandler(EditorClick);
				textBoxEditor.MouseEnter -= new EventHandler(EditorMouseEnter);
				textBoxEditor.MouseUp -= new MouseEventHandler(EditorMouseUp);
				textBoxEditor.MouseLeave -= new EventHandler(EditorMouseLeave);
				textBoxEditor.MouseMove -= new MouseEventHandler(EditorMouseMove);
				textBoxEditor.MouseDown -= new MouseEventHandler(EditorMouseDownEv);
				textBoxEditor.LostFocus -= new EventHandler(EditorLostFocus);
				textBoxEditor.GotFocus -= new EventHandler(EditorGotFocus);
				textBoxEditor.KeyDown -= new KeyEventHandler(EditorKeyDown);
				textBoxEditor.KeyUp -= new KeyEventHandler(EditorKeyUp);
				textBoxEditor.KeyPress -= new KeyPressEventHandler(EditorKeyPress);
				textBoxEditor.Validated -= new EventHandler(EditorTextValidated);
				Controls.Remove(textBoxEditor);
				base.TabStop = this.oldTabStop;
				textBoxEditor.Dispose();
				textBoxEditor = null;
			}
			return textBoxEditor != null;
		}

		/// <summary>
		/// Keeps the box tab stop equal to this control's own TabStop value.
		/// </summary>
		protected override void OnTabStopChanged(EventArgs e) {
			base.OnTabStopChanged (e);
			if(textBoxEditor != null) textBoxEditor.TabStop = TabStop;
		}
		/// <summary>
		/// Reads the box text while the box exists; the setter only updates the base text.
		/// </summary>
		public override string Text {
			get {
				return textBoxEditor != null ? textBoxEditor.Text : base.Text;
			}
			set {
				base.Text = value;
			}
		}
	}
}
