/*
 * Holds the spin editor's settings: step size, value range, whether fractions are allowed,
 * Ctrl-only arrow stepping, and which button acts as the spin button and in which style. Setters
 * raise named change messages through MessageCenter, and SpinEdit reacts to them. Choosing a spin
 * button restores the previous one from savedButton, saves the new one there and reshapes it. The
 * factory methods pair these settings with the spin painter, view info, editor and repository
 * item.
 */
namespace DorleMex.XtraEditors.Persistent {
	using System;
	using System.ComponentModel;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Painters;
	using DorleMex.XtraEditors.Repository;

	[ToolboxItem(false), DesignTimeVisible(false)]
	public class PersistentSpinEdit : PersistentButtonEdit {
		/// <summary>
		/// Position in Buttons of the button drawn as the spin pair; -1 means none.
		/// </summary>
		int spinButtonIndex;
		SpinStyles spinStyle;
		decimal increment, minValue, maxValue;
		bool isFloatValue, useCtrlIncrement;
		/// <summary>
		/// Copy of the chosen button as it was before SetupSpinButton reshaped it, used to restore
		/// it when another button is chosen.
		/// </summary>
		EditorButton savedButton = new EditorButton();
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override MaskData MaskData { get { return base.MaskData;} }
		/// <summary>
		/// Min and max both at zero mean no range limit in SpinEdit. The index is forced to -1
		/// first so that ChangeSpinIndex(0) sees a change, then saves and reshapes the first
		/// button.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			useMaskBox = false;
			ClassNameCore = "SpinEdit";
			spinStyle = SpinStyles.Horizontal;
			increment = 1;
			minValue = 0;
			maxValue = 0;
			isFloatValue = true;
			useCtrlIncrement = true;
			highLightSingleButton = false;
			spinButtonIndex = -1;
			ChangeSpinIndex(0);
		}
		public override EditorButton AddDefaultButton() {
			EditorButton b = base.AddDefaultButton ();
			spinButtonIndex = -1;
			ChangeSpinIndex(0);
			return b;
		}
		protected override string GetDisplayTextCore(object val, System.IFormatProvider format, System.IFormatProvider customFormat, string formatString) {
			if(val == null || (val as string) == "") val = 0;
			return base.GetDisplayTextCore (val, format, customFormat, formatString);
		}

		private void SetupSpinButton(EditorButton b) {
			b.BeginUpdates();
			b.GlyphAlignment = System.Windows.Forms.HorizontalAlignment.Center;
			b.Caption = "";
			b.Kind = ButtonPredefines.Up;
			switch(SpinStyle) {
				case SpinStyles.Horizontal:
					b.DoubleSize = false;
					break;
				case SpinStyles.Vertical:
					b.DoubleSize = true;
					break;
			}
			b.EndUpdates();
		}
		/// <summary>
		/// The setup is reapplied even when the index is unchanged, and SpinStyle relies on this.
		/// Single-button highlighting is on for any index but 0, including -1. Always returns true.
		/// </summary>
		private bool ChangeSpinIndex(int newIndex) {
			if(spinButtonIndex != newIndex) {
				if(spinButtonIndex >= 0) 
					Buttons[spinButtonIndex].Assign(savedButton);
				spinButtonIndex = newIndex;
				if(spinButtonIndex >= 0)
					savedButton.Assign(Buttons[spinButtonIndex]);
			}
			if(spinButtonIndex >= 0)
				SetupSpinButton(Buttons[spinButtonIndex]);
			highLightSingleButton = spinButtonIndex != 0;
			return true;
		}
		protected override void ButtonsChanged(object sender, DorleMex.XtraEditors.Controls.PropertiesChangedEventArgs e) {
			for(int i = 0; i < e.Messages.Count; i++) {
				EditorButton button = e.Messages[i].Sender as EditorButton;
				int inxBtn = Buttons.IndexOf(button);
				// Only an inserted button landing on the current spin index counts. The index is
				// then unchanged, so ChangeSpinIndex skips the save and restore and just reshapes
				// the new occupant of that slot.
				if(button != null && e.Messages[i].Name == "Insert" && 
					inxBtn == SpinButtonIndex && inxBtn > -1 && ChangeSpinIndex(inxBtn)) {
					MessageCenter.RaiseChanged(this, "SpinButtonIndex");
				}
			}
			base.ButtonsChanged(sender, e);
		}
		protected override PainterBaseEdit CreatePainterCore() { return new PainterSpinEdit(); }
		protected override BaseEditViewInfo CreateViewInfoCore() { return new SpinEditViewInfo(this);}
		protected override DorleMex.XtraEditors.BaseEdit CreateEditorCore() { return new DorleMex.XtraEditors.SpinEdit(this);}
		protected override RepositoryItem CreateRepositoryItemCore() { return new RepositoryItemSpinEdit(this); }

		internal bool ShouldSerializeIncrement() { return Increment != (decimal)1; }
		public decimal Increment {
			get { return increment; }
			set {
				if(increment == value) return;
				increment = value;
			}
		}
		internal bool ShouldSerializeMinValue() { return MinValue != (decimal)0; }
		[RefreshProperties(RefreshProperties.All)]
		public decimal MinValue {
			get { return minValue; } 
			set {
				if(minValue == value) return;
				minValue = value;
				// Going through the property keeps min from exceeding max. For example, min 15
				// with max 10 raises max to 15, and a MaxValue message is sent before the MinValue
				// one.
				if(maxValue < minValue) MaxValue = minValue;
				MessageCenter.RaiseChanged(this, "MinValue");
			}
		}
		internal bool ShouldSerializeMaxValue() { return MaxValue != (decimal)0; }
		[RefreshProperties(RefreshProperties.All)]
		public decimal MaxValue {
			get { return maxValue; }
			set {
				if(maxValue == value) return;
				maxValue = value;
				if(minValue > maxValue) MinValue = maxValue;
				MessageCenter.RaiseChanged(this, "MaxValue");
			}
		}
		[DefaultValue(0)]
		public int SpinButtonIndex {
			get { return spinButtonIndex; }
			set { 
				// Only -1 through Buttons.Count - 1 is accepted; other values are silently
				// ignored.
				if(spinButtonIndex == value || value < -1 || value >= Buttons.Count) 
					return;
				if(ChangeSpinIndex(value))
					MessageCenter.RaiseChanged(this, "SpinButtonIndex");
			}
		}
		[DefaultValue(SpinStyles.Horizontal)]
		public SpinStyles SpinStyle {
			get { return spinStyle; }
			set {
				if(spinStyle == value) return;
				spinStyle = value;
				// Uses the same index on purpose, so the button setup is reapplied and DoubleSize
				// follows the new style.
				ChangeSpinIndex(SpinButtonIndex);
				MessageCenter.RaiseChanged(this, "SpinStyle");
			}
		}
		[DefaultValue(true)]
		public bool IsFloatValue {
			get { return isFloatValue; }
			set {
				if(isFloatValue == value) return;
				isFloatValue = value;
				MessageCenter.RaiseChanged(this, "IsFloatValue");
			}
		}
		[DefaultValue(true)]
		public bool UseCtrlIncrement {
			get { return useCtrlIncrement; }
			set {
				if(useCtrlIncrement == value) return;
				useCtrlIncrement = value;
				MessageCenter.RaiseChanged(this, "UseCtrlIncrement");
			}
		}
		protected override bool AssignCore(PersistentBaseEdit sample) {
			// Fields are copied directly, so no change messages are raised and no button is
			// reshaped here.
			if(!base.AssignCore (sample)) return false;
			PersistentSpinEdit spin;
			spin = sample as PersistentSpinEdit;
			if(spin != null) {
				increment = spin.increment;
				minValue = spin.minValue;
				maxValue = spin.maxValue;
				spinButtonIndex = spin.spinButtonIndex;
				spinStyle = spin.spinStyle;
				isFloatValue = spin.isFloatValue;
				useCtrlIncrement = spin.useCtrlIncrement;
			}
			return true;
		}
	}
}
