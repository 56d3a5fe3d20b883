/*
 * A numeric editor whose value is read as a decimal through DEditValue and changed in Increment
 * steps by the Up/Down keys or by pressing a half of the spin button. Holding a half fires one
 * step at once, then repeats from a timer that speeds up over time. Moving off the half pauses the
 * repeat, and releasing or losing focus stops it. Typed text is checked on each keystroke against
 * a regex that is rebuilt when IsFloatValue changes. Range changes in Properties clamp the current
 * value.
 */
namespace DorleMex.XtraEditors {
	using System;
    using System.Globalization;
	using System.ComponentModel;
	using DorleMex.Utils;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Persistent;
	using System.Windows.Forms;
    using System.Text.RegularExpressions;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.Repository;

	[ToolboxItem(true)]
	public class SpinEdit : ButtonEdit {
        private const string minus = "-";
		Regex checkNumber;
        long ticks;
        
        public SpinEdit() : this(null) { }
        public SpinEdit(PersistentSpinEdit p) : base(p) {}

        int oldActiveSpinButton = -1;
		/// <summary>
		/// Decimal separator of the current culture, taken once when the control is created.
		/// </summary>
		string separator = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator;
		Timer timer = new Timer();
		int timerButton = -1;
		int speedTicks = 10;
		int firstSpeed = 500;
		private bool pauseTimer = false;
        System.ComponentModel.DecimalConverter dc = new System.ComponentModel.DecimalConverter();
        
        /// <summary>
        /// Resetting to 0 also puts the repeat interval back to the slow starting value.
        /// </summary>
        long Ticks {
            set {
                ticks = value;
                if(ticks == 0) timer.Interval = firstSpeed;
            }
        }
		protected override void SetupDefaultProperties() {
			base.SetupDefaultProperties();
			Properties.UseCtrlIncrement = false;
		}
		[DefaultValue("0"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(true), Browsable(false)] 
		public override object EditValueCore {
			get {
				return base.EditValueCore;
			}
			set {
				base.EditValueCore = value;
			}
		}
		protected void buttonPressedHandler(object sender, ButtonPressedEventArgs e) {
			// Only presses on the spin button start repeating. One step is taken immediately, so a
			// short click still counts.
			if (e.Button == Properties.SpinButtonIndex) {
				timerButton = (viewInfo as SpinEditViewInfo).ActiveSpinButton;
				TimerEventProcessor(this, EventArgs.Empty);
				timer.Start();
			}
		}
		protected void buttonReleasedHandler(object sender, ButtonClickEventArgs e) {
			TimerStop();
		}
		protected void ReCreateRegex() {
			// Matches an optional sign, then either a lone 0 or a nonzero digit followed by more
			// digits. Every part is optional, so partial input such as '-' still matches. With '.'
			// as separator and fractions on, '-12.5' matches while '007' fails.
			string strSpin = @"^(?'Sign'[\+\-]?)?(?'LeftSide'(?'LeadZero'0{1,1})|(?'OtherLeftPart'[1-9]{1,1}\d*){1,1})?";
			if(Properties.IsFloatValue) 
				strSpin += @"(?'RightSide'(?'Delimiter'\" + separator + "){1,1}(?'OtherRightPart'\\d*))?"; 
			strSpin = strSpin + @"$";
			checkNumber = new Regex(strSpin, RegexOptions.Compiled | RegexOptions.Singleline);
		}
		protected override void InitializeComponent() {
			base.InitializeComponent();
			ReCreateRegex();
			timer.Tick += new EventHandler(TimerEventProcessor);
			editValue = 0;
			timer.Interval = firstSpeed;
            Properties.buttonPressed += new DorleMex.XtraEditors.Controls.ButtonPressedEventHandler(buttonPressedHandler);
			Properties.buttonReleased += new DorleMex.XtraEditors.Controls.ButtonClickEventHandler(buttonReleasedHandler);
		}
		protected override void CreateProperties() {
			PropertiesCore = new PersistentSpinEdit();
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Category("Appearance"), Browsable(true), TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		public new PersistentSpinEdit Properties { get { return base.Properties as PersistentSpinEdit; } set { base.Properties = value; } }
		protected override void PropertiesChanged(object sender, DorleMex.XtraEditors.Controls.PropertiesChangedEventArgs e) {
			if(e.IsExists("MinValue"))
				DEditValue = Math.Max(DEditValue, Properties.MinValue);
			if(e.IsExists("MaxValue"))
				DEditValue = Math.Min(DEditValue, Properties.MaxValue);
			if(e.IsExists("IsFloatValue")) {
				ReCreateRegex();
				if(! Properties.IsFloatValue) {
					// Math.Round on a decimal rounds halves to even, so 2.5 becomes 2.
					DEditValue = Math.Round(DEditValue);
				}
			}
			base.PropertiesChanged(sender, e);
		}
		protected override object ConvertDisplayTextToEditValue(string str) {
			decimal val;
			try {
				val = Convert.ToDecimal(str.ToString());
			} catch {
				// Text that does not parse keeps the current value.
				val = DEditValue;
			}
			return val;
		}
		protected override void OnKeyDown(System.Windows.Forms.KeyEventArgs e) {
			base.OnKeyDown(e);
			int delta = CtrlIncrement(e);
			if(delta >= 0) {
				// Delta 0 means Down, so it steps by minus Increment.
				EditValueCore = ChangeValue(delta == 0 ? -Properties.Increment : Properties.Increment, DEditValue);
				e.Handled = true;
			}
		}
		protected override void EditorValueChanged(object sender, System.EventArgs e) {
			if(textBoxEditor != null) {
                blockEditorTextChangedEvent = true;
				EditValueCore = ConvertDisplayTextToEditValue(textBoxEditor.EditValue); 
                blockEditorTextChangedEvent = false;
			}
		}
		protected override void EditorValueChanging(object sender, DorleMex.XtraEditors.Controls.ChangingEventArgs e) {
			base.EditorValueChanging (sender, e);
            // Clearing the text is refused, and the value is set to 0 instead. When the value is
            // already 0, only the value-changed notification is sent.
            if((e.NewValue as string) == "") {
                if(DEditValue == 0) OnValueChanged();
                else DEditValue = 0;
                e.Cancel = true;
                return;
            }
            if(!checkNumber.IsMatch(e.NewValue as string)) {
                e.Cancel = true;
            }
		}

		/// <summary>
		/// Both bounds at 0 mean no limit. With bounds 0 and 10, 12 becomes 10 and -3 becomes 0.
		/// </summary>
		private decimal CheckValue(decimal val) {
			if(Properties.MaxValue == 0 && Properties.MinValue == 0) return val;
			return Math.Min(Properties.MaxValue, Math.Max(Properties.MinValue, val));
		}
		private decimal ChangeValue(decimal inc, decimal v) {
			if(Properties.ReadOnly) return v;
			return CheckValue(v + inc);
		}
		protected override void OnLostFocus(EventArgs e) {
			base.OnLostFocus (e);
			if(!ContainsFocus) TimerStop();
		}

		/// <summary>
		/// Returns 1 for Up, 0 for Down and -1 otherwise. When UseCtrlIncrement is on, Ctrl must be
		/// held.
		/// </summary>
		protected int CtrlIncrement(System.Windows.Forms.KeyEventArgs e) {
			int delta = -1;
			if(e.Control || !Properties.UseCtrlIncrement) {
				if(e.KeyCode == Keys.Down) delta = 0;
				if(e.KeyCode == Keys.Up) delta = 1;
			}
			return delta;
		}
		public override bool IsNeededKey(KeyEventArgs e) {
			if(base.IsNeededKey(e)) return true;
			// Claims the stepping arrow keys so that they reach OnKeyDown.
			return CtrlIncrement(e) >= 0;
		}
		protected override void OnValidating(CancelEventArgs e) {
			base.OnValidating (e);
			DEditValue = CheckValue(DEditValue);
		}
		protected override void OnMouseMove(MouseEventArgs e) {
            if(e.Button == MouseButtons.Left) {
				SpinEditViewInfo view = viewInfo as SpinEditViewInfo;
				if(view != null && view.Buttons != null) {
					int index = Properties.SpinButtonIndex + view.ActiveSpinButton;
					if(index >= 0 && index < view.Buttons.Length) {
						EditorButton btn = view.Buttons[index];
						// Repeating pauses while the pointer is off the held half and resumes when
						// it returns. Switching halves restarts at the slow speed.
						if(timer.Enabled) pauseTimer = !btn.Bounds.Contains(e.X, e.Y);
						else pauseTimer = false;
						RefreshViewInfo();
						if(view.ActiveSpinButton != oldActiveSpinButton) {
							Ticks = 0;
							oldActiveSpinButton = view.ActiveSpinButton;
						}
					}
				}
			}
			base.OnMouseMove (e);
		}
		private void TimerStop() {
			timer.Stop();
			Ticks = 0;
			timerButton = -1;
			pauseTimer = false;
		}
		protected virtual void TimerEventProcessor(object sender, EventArgs e) {
			if(pauseTimer) return;
			// With the 500 ms start, the second timer tick cuts the interval to 125 ms. After that
			// it is halved every 11 ticks: 62, 31, 15, 7, 3, 1. Halving 1 gives 0, which Timer
			// rejects, so the catch keeps the interval at 1.
			if(timer.Interval == firstSpeed && ticks == 1) timer.Interval = timer.Interval / 4;
			ticks++;
			if(ticks > speedTicks) {
				ticks = 0;
				try {
					timer.Interval = timer.Interval / 2;
				} catch { }
			}
			// An ActiveSpinButton of 0 steps down; any other value, including -1, steps up.
			if((viewInfo as SpinEditViewInfo).ActiveSpinButton == 0) EditValueCore = ChangeValue(-Properties.Increment, DEditValue);
			else EditValueCore = ChangeValue(Properties.Increment, DEditValue);
		}
		protected decimal DEditValue {
			get { 
				try {
					// Parses the value's text. Anything that fails to parse, including a null
					// value, reads as 0.
					return (decimal)dc.ConvertFromString(EditValue.ToString());
				}
				catch {
					return 0;
				}
			}
			set { 
				EditValueCore = value; 
			} 
		}
	}
}
