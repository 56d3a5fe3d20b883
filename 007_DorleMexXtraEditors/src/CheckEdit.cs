/*
 * A check box or radio-style editor whose check state is held as its edit value: the CheckState
 * property reads and writes EditValue through the settings object's value mapping. Mouse presses
 * and the Space key first mark the control as pushed, and SetupViewInfo copies that flag into the
 * view info for painting. Releasing the button or key then advances the state. Editors in one
 * parent that share a RadioGroupIndex other than -1 form a group. Checking one of them unchecks
 * the others, and the arrow keys move focus and check the newly focused member.
 */
namespace DorleMex.XtraEditors {
	using System;
	using System.Windows.Forms;
	using System.ComponentModel;
	using System.ComponentModel.Design.Serialization;
	using DorleMex.Utils;
	using DorleMex.Utils.Paint;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Drawing;
	using DorleMex.XtraEditors.Persistent;

	[ToolboxItem(true)]
	public class CheckEdit : BaseEdit {
		/// <summary>
		/// True between the press and release of the left button or Space; the painter reads it
		/// through the view info.
		/// </summary>
		private bool checkPushed;
		public CheckEdit() : this(null) { }
		/// <summary>
		/// Set on a sibling while SetRadioChecked unchecks it. The sibling's CheckState setter then
		/// skips RadioChecked, which would otherwise force it back to Checked and uncheck the rest
		/// of the group again.
		/// </summary>
		internal bool checkUpdate = false;
		public CheckEdit(PersistentCheckEdit p) : base(p) { }
		[ Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public override string Text { get { return base.Text;} }
		
		protected override void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			int ind;
			while((ind = e.Messages.IndexOf("CheckPushed")) != -1) e.Messages.RemoveAt(ind);
			while((ind = e.Messages.IndexOf("CheckState")) != -1) e.Messages.RemoveAt(ind);
			if(e.IsExists("Caption") || e.IsExists("Style") || e.IsExists("EndUpdate"))
				Properties.CaptionWidthCalc();
			if(e.IsExists("CheckStyle") || 
				(e.IsExists("PictureGrayed") || e.IsExists("PictureUnchecked") || e.IsExists("PictureChecked")) && 
				Properties.CheckStyle == CheckStyles.UserDefined)
				e.Messages.Add(new ChangeMessage(sender, "AutoHeight"));
			base.PropertiesChanged(sender, e);
		}

		/// <summary>
		/// Ignored when read-only. CheckPushed is raised only on an actual change, so repeated
		/// key-down events while Space is held raise nothing more.
		/// </summary>
		internal void Pushing(bool v) {
			if(Properties.ReadOnly) return;
			if(checkPushed != v) {
				checkPushed = v;
				if(Properties != null) Properties.MessageCenter.RaiseChanged(this, "CheckPushed");
			}
		}

		[ Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public bool CheckPushed { get {return checkPushed; } }

		protected override void SetupViewInfo() {
			base.SetupViewInfo();
			((CheckEditViewInfo)viewInfo).CheckPushed = CheckPushed;
		}

		private bool IsGroup(Control c) {
			return c is CheckEdit && ((CheckEdit)c).Properties.RadioGroupIndex == Properties.RadioGroupIndex;
		}
		/// <summary>
		/// Runs on every key-down. Up and Left move focus backward among the parent's tab-stop
		/// controls, and Down and Right move it forward, wrapping at the ends. If focus moved, a
		/// same-group CheckEdit that now holds focus is checked, but only when this editor's group
		/// index is not -1.
		/// </summary>
		private void SetFocus(Keys key) {
			if(Parent == null) return;
			bool changed = false;
			if(key == Keys.Up || key == Keys.Left)
				changed = Parent.SelectNextControl(this, false, true, true, true);
			if(key == Keys.Down || key == Keys.Right)
				changed = Parent.SelectNextControl(this, true, true, true, true);
			if(changed) {
				foreach(Control c in Parent.Controls) {
					if(IsGroup(c) && c.Focused && Properties.RadioGroupIndex != -1) {
						((CheckEdit)c).CheckState = CheckState.Checked;
					}
				}
			}
		}
		private void SetRadioChecked() {
			if(Parent == null) return;
			foreach(Control c in Parent.Controls) {
				if(IsGroup(c) && !c.Equals(this)) {
					CheckEdit chk = c as CheckEdit;
					chk.checkUpdate = true;
					chk.CheckState = CheckState.Unchecked;
					chk.checkUpdate = false;
				}
			}
		}
		/// <summary>
		/// With no group (-1) the requested state passes through unchanged. Otherwise any request
		/// becomes Checked, so setting Unchecked on a grouped editor leaves it checked, and every
		/// other group member is unchecked.
		/// </summary>
		private CheckState RadioChecked(CheckState state) {
			if(Properties.RadioGroupIndex == -1) return state;
			if(state != CheckState.Checked) state = CheckState.Checked;
			SetRadioChecked();
			return state;
		}
		[ DefaultValue(CheckState.Indeterminate) ]
		public CheckState CheckState {
			// The state follows EditValue, so changing ValueChecked or ValueUnchecked can change
			// it without any write here.
			get {return Properties.GetCheckState(EditValue);}
			set {
				CheckState val = value;
				if(!checkUpdate)
					val = RadioChecked(value);
				// EditValueCore is written and CheckState raised only when the resulting state
				// differs. The group siblings are still unchecked even when this editor was
				// already checked.
				if(CheckState != val) {
					EditValueCore = Properties.SetCheckState(val);
					Properties.MessageCenter.RaiseChanged(this, "CheckState");
				}
			}
		}

		protected override void SetupDefaultProperties() {
			base.SetupDefaultProperties();
			Properties.CheckAlign = CheckAlignStyles.RightText;
		}

		protected override void InitializeComponent() {
			base.InitializeComponent();
			checkPushed = false;
			neededKeys[Keys.Space] = Keys.Space;
		}

		protected override void CreateProperties() {
			PropertiesCore = new PersistentCheckEdit();
		}

		/// <summary>
		/// The cycle is Checked to Unchecked, Unchecked to Indeterminate when AllowGrayed is set
		/// and to Checked otherwise, and Indeterminate to Checked. In a radio group the setter
		/// turns the Unchecked step back into Checked.
		/// </summary>
		protected virtual void ChangeCheckState() {
			if(Properties.ReadOnly) return;
			if(CheckState == CheckState.Checked) CheckState = CheckState.Unchecked;
			else {
				if(Properties.AllowGrayed && CheckState == CheckState.Unchecked) CheckState = CheckState.Indeterminate;
				else CheckState = CheckState.Checked;
			}
		}

		protected override void OnMouseUp(MouseEventArgs e) {
			// Acts when the editor is hosted in place, focused, or defectiveMouse is set. The
			// state changes only if the release point lies inside the view bounds, so releasing
			// elsewhere just clears the pushed look.
			if(InplaceType != InplaceType.Standalone || IsFocused || defectiveMouse) {
				if(e.Button == MouseButtons.Left) {
					Pushing(false);
					if(viewInfo.Bounds.Contains(e.X, e.Y)) ChangeCheckState();
				}
			}
			base.OnMouseUp(e);
		}

		protected override void OnMouseDown(MouseEventArgs e) {
			base.OnMouseDown(e);
			if(InplaceType != InplaceType.Standalone || IsFocused  || defectiveMouse) {
				// A double click does not push.
				if(e.Clicks < 2 && e.Button == MouseButtons.Left) Pushing(true);
			}
		}

		protected override void OnKeyDown(KeyEventArgs e) {
			SetFocus(e.KeyCode);
			// Escape cancels the pending edit of the bound data source.
			if(e.KeyCode == Keys.Escape && BindingManager != null) {
				BindingManager.CancelCurrentEdit();
				e.Handled = true;
			}
			if(IsNecessaryKey(e.KeyData)) {
				Pushing(true);
				e.Handled = true;
			}
			base.OnKeyDown(e);
		}

		protected override void OnKeyUp(KeyEventArgs e) {
			if(IsNecessaryKey(e.KeyData)) {
				ChangeCheckState();
				Pushing(false);
				e.Handled = true;
			}
			base.OnKeyUp(e);
		}
		
		/// <summary>
		/// KeyData includes modifier flags, so Shift+Space or Ctrl+Space does not match.
		/// </summary>
		protected virtual bool IsNecessaryKey(Keys keyData) {
			if(keyData == Keys.Space) return true;
			return false;
		}

		/// <summary>
		/// Hides the base Properties with a typed view. The as cast yields null if the base holds a
		/// different settings type.
		/// </summary>
		[Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance"),
		TypeConverter(typeof(ExpandableObjectConverter))]
		public new PersistentCheckEdit Properties { get { return base.Properties as PersistentCheckEdit;} set { base.Properties = value;} }
	}
}
