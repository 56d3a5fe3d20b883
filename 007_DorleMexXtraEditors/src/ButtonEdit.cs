using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.ComponentModel.Design;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Drawing;
using DorleMex.XtraEditors.Design;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Repository;
using DorleMex.XtraEditors.Persistent;
using DorleMex.Utils.Drawing;
using DorleMex.Utils.Paint;
using DorleMex.Utils;
using DorleMex.XtraEditors.Popup;
using DorleMex.Utils.Win;

namespace DorleMex.XtraEditors {
	/// <summary>
	/// A Textbox editor with integrated buttons.
	/// </summary>
	[ToolboxItem(true)]
	[Designer("DorleMex.XtraEditors.Design.ButtonEditDesigner, DorleMex.XtraEditors.Design", typeof(System.ComponentModel.Design.IDesigner))]
	public class ButtonEdit : TextEdit {
		/// <summary>
		/// Initializes a new instance of the <see cref="ButtonEdit"/> class.
		/// </summary>
		public ButtonEdit() : this(null) { }
		/// <summary>
		/// Index of the button under the left mouse press, kept until the left button comes up; -1
		/// means no button is held by the mouse.
		/// </summary>
		int lastPressedButton = -1;
		/// <summary>
		/// Initializes a new instance of the <see cref="ButtonEdit"/> class.
		/// </summary>
		/// <param name="p">The PersistentButtonEdit instance that will be used as properties storage.</param>
		public ButtonEdit(PersistentButtonEdit p) : base(p) { }

		/// <summary>
		/// Occurs when the user presses an editor button and releases it.
		/// </summary>
		public event ButtonPressedEventHandler ButtonPressed {
			// The event is stored on Properties, so a handler added while Properties is null is
			// silently dropped.
			add {
				if (Properties != null)
					Properties.ButtonPressed += value;
			}
			remove {
				if (Properties != null)
					Properties.ButtonPressed -= value;
			}
		}
		/// <summary>
		/// Occurs when the user releases the button pressed.
		/// </summary>
		public event ButtonClickEventHandler ButtonReleased {
			add {
				if (Properties != null)
					Properties.ButtonReleased += value;
			}
			remove {
				if (Properties != null)
					Properties.ButtonReleased -= value;
			}
		}
		/// <summary>
		/// Occurs when the user clicks an editor button.
		/// </summary>
		public event ButtonClickEventHandler ButtonClick {
			add {
				if (Properties != null)
					Properties.ButtonClick += value;
			}
			remove {
				if (Properties != null)
					Properties.ButtonClick -= value;
			}
		}
		/// <summary>
		/// Specifies whether the specified key is a regular input key or a special key that requires a keydown event.
		/// </summary>
		/// <param name="e">A KeyEventArgs that contains the key to test.</param>
		/// <returns>true if the specified key is a regular input key; otherwise, false.</returns>
		public override bool IsNeededKey(KeyEventArgs e) {
			// A key counts as needed if the base editor wants it or if it matches any button's
			// shortcut, so shortcut keys reach OnKeyDown instead of being handled as dialog keys.
			if(base.IsNeededKey(e))
				return true;
			ButtonEditViewInfo vi = viewInfo as ButtonEditViewInfo;
			if(vi != null && vi.Buttons != null) {
				for(int i = 0; i < vi.Buttons.Length; i++) {
					if(vi.Buttons[i] != null && vi.Buttons[i].Shortcut == e.KeyData)
						return true;
				};
			};
			return false;
		}
		/// <exclude/>
		protected override void OnKeyDown(KeyEventArgs e) {
			base.OnKeyDown(e);
			// A shortcut press marks the button as manually pressed and raises ButtonPressed once;
			// a repeated key-down while it is already Pressed does nothing.
			ButtonEditViewInfo vi = viewInfo as ButtonEditViewInfo;
			if(vi != null && vi.Buttons != null) {
				for(int i = 0; i < vi.Buttons.Length; i++) {
					if(vi.Buttons[i] != null && vi.Buttons[i].Shortcut == e.KeyData &&
						vi.Buttons[i].State != ButtonStates.Pressed) {
						// ManualPressedButton holds the array position, while the events carry
						// RealId, the button's index in the Properties collection.
						vi.ManualPressedButton = i;
						RaiseButtonPressed(vi.Buttons[i].RealId, vi.Buttons[i].Bounds.Left, vi.Buttons[i].Bounds.Top);
						RefreshViewInfo(true);
						// Only the first button whose shortcut matches is pressed, so duplicate
						// shortcuts trigger the earlier button.
						return;
					}
				};
			}
		}
		/// <exclude/>
		protected override void OnLostFocus(EventArgs e) {
			// Losing focus drops both the mouse and the keyboard press, so no Released or Click
			// event follows for them.
			ButtonEditViewInfo vi = viewInfo as ButtonEditViewInfo;
			if(vi != null) {
				if (lastPressedButton != -1 && vi.Buttons[lastPressedButton] != null)
					lastPressedButton = -1;
				if(vi.ManualPressedButton != -1 && vi.Buttons[vi.ManualPressedButton] != null)
					vi.ManualPressedButton = -1;
			}
			base.OnLostFocus(e);
		}
		/// <exclude/>
		protected override void OnKeyUp(KeyEventArgs e) {
			// Release needs the button to still be in the Pressed state; ButtonReleased is raised
			// before ButtonClick and the press is cleared before either.
			base.OnKeyUp(e);
			ButtonEditViewInfo vi = viewInfo as ButtonEditViewInfo;
			if(vi != null && vi.Buttons != null) {
				for(int i = 0; i < vi.Buttons.Length; i++) {
					if(vi.Buttons[i] != null && vi.Buttons[i].Shortcut == e.KeyData &&
						vi.Buttons[i].State == ButtonStates.Pressed) {
						vi.ManualPressedButton = -1;
						RaiseButtonReleased(vi.Buttons[i].RealId, vi.Buttons[i].Bounds.Left, vi.Buttons[i].Bounds.Top);
						RaiseButtonClick(vi.Buttons[i].RealId, vi.Buttons[i].Bounds.Left, vi.Buttons[i].Bounds.Top);
						RefreshViewInfo(true);
						return;
					}
				};
			}
		}
		/// <exclude/>
		protected override void BeginInitCore() {
			base.BeginInitCore();
			// Buttons are cleared only on the outermost BeginInit, so nested initialization does
			// not wipe buttons loaded by an outer one.
			if(beginInitCount == 1)
				Properties.Buttons.Clear();
		}
		/// <exclude/>
		protected override void CreateProperties() {
			PropertiesCore = new PersistentButtonEdit();
		}
		/// <summary>
		/// Gets the editor's properties.
		/// </summary>
		[Category("Appearance"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		public new PersistentButtonEdit Properties {
			get { return base.Properties as PersistentButtonEdit; }
			set { base.Properties = value; }
		}
		/// <exclude/>
		protected override void SetupDefaultProperties() {
			base.SetupDefaultProperties();
			Properties.ButtonsBorderStyle = BorderStyles.Default;
		}
		/// <exclude/>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			(viewInfo as ButtonEditViewInfo).ShowButtons = true;
		}
		/// <summary>
		/// Raises the <see cref="ButtonEdit.ButtonPressed">ButtonPressed</see> event for this ButtonEdit.
		/// </summary>
		/// <param name="buttonIndex">An integer value that specifies the index of the button pressed in the button collection.</param>
		/// <param name="x">An integer value that is an x-coordinate of the pressed button.</param>
		/// <param name="y">An integer value that is a y-coordinate of the pressed button.</param>
		protected virtual void RaiseButtonPressed(int buttonIndex, int x, int y) {
			if(Properties != null)
				Properties.RaiseButtonPressed(this, buttonIndex, x, y);
		}
		/// <summary>
		/// Raises the <see cref="ButtonEdit.ButtonReleased">ButtonReleased</see> event for this ButtonEdit.
		/// </summary>
		/// <param name="buttonIndex">An integer value that specifies the index of the button pressed in the button collection.</param>
		/// <param name="x">An integer value that is an x-coordinate of the pressed button.</param>
		/// <param name="y">An integer value that is a y-coordinate of the pressed button.</param>
		protected virtual void RaiseButtonReleased(int buttonIndex, int x, int y) {
			if(Properties != null)
				Properties.RaiseButtonReleased(this, buttonIndex, x, y);
		}
		/// <summary>
		/// Raises the <see cref="ButtonEdit.ButtonClick">ButtonClick</see> event for this ButtonEdit.
		/// </summary>
		/// <param name="buttonIndex">An integer value that specifies the index of the button pressed in the button collection.</param>
		/// <param name="x">An integer value that is an x-coordinate of the pressed button.</param>
		/// <param name="y">An integer value that is a y-coordinate of the pressed button.</param>
		protected virtual void RaiseButtonClick(int buttonIndex, int x, int y) {
			if(Properties != null)
				Properties.RaiseButtonClick(this, buttonIndex, x, y);
		}
		/// <exclude/>
		protected override void OnMouseUp(MouseEventArgs e) {
			base.OnMouseUp(e);
			if(e.Button == MouseButtons.Left) {
				// The range check keeps a stale index from reaching the events after the buttons
				// collection has shrunk.
				if(lastPressedButton >= 0 && lastPressedButton < Properties.Buttons.Count) {
					RaiseButtonReleased(lastPressedButton, e.X, e.Y);
					// Click is raised only if the mouse is released over the same button it was
					// pressed on; ButtonReleased is raised either way.
					if((viewInfo as ButtonEditViewInfo).Buttons[lastPressedButton].Bounds.Contains(e.X, e.Y))
						RaiseButtonClick(lastPressedButton, e.X, e.Y);
					// Resetting mouseClicks keeps a button press from counting toward a
					// double-click on the text area.
					mouseClicks = 0;
				}
				lastPressedButton = -1;
			}
		}
		/// <exclude/>
		protected override void OnMouseDown(MouseEventArgs e) {
			base.OnMouseDown(e);
			if(e.Button == MouseButtons.Left) {
				ButtonEditViewInfo ei = viewInfo as ButtonEditViewInfo;
				if(ei == null)
					return;
				// ButtonPressed is raised only for an enabled button, but lastPressedButton is
				// stored regardless, so a disabled button still gets Released and Click on mouse
				// up.
				if(ei.PressedButtonIndex >= 0 && ei.PressedButtonIndex < Properties.Buttons.Count &&
					Properties.Buttons[ei.PressedButtonIndex].Enabled) {
					RaiseButtonPressed(ei.PressedButtonIndex, e.X, e.Y);
					mouseClicks = 0;
				}
				lastPressedButton = ei.PressedButtonIndex;
			}
		}
	}
}
