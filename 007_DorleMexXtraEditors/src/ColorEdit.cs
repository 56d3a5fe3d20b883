/*
 * ColorEdit is a popup editor whose value is a colour, stored either as a Color or, when the
 * properties' isIntValue flag is set, as an ARGB integer. PropertiesChanged converts the stored
 * value when that flag flips and has an open popup reread its custom colours. Color and
 * EditValueCore translate between the two forms on every read and write. While the popup is
 * active, Tab and the arrow keys are kept in neededKeys and removed when it closes. The popup is a
 * ColorPopup from CreatePopup, and the settings are a PersistentColorEdit from CreateProperties.
 */
namespace DorleMex.XtraEditors {
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using DorleMex.Utils;
	using DorleMex.XtraEditors.Drawing;
	using System.Windows.Forms;
	using System.Drawing.Drawing2D;
	using DorleMex.XtraEditors.Repository;
	using DorleMex.Utils.Text;
	using DorleMex.Utils.Win.Hook;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.Persistent;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Popup;
	using DorleMex.Data;
	[ToolboxItem(true)]
	public class ColorEdit : PopupBase {
		public ColorEdit() : this(null) { }
		public ColorEdit(PersistentColorEdit p) : base(p) { }
		protected override void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			// When the flag flips, the stored value is converted to the new form. For example,
			// Color.Red becomes the integer -65536 (ARGB FF FF 00 00).
			if(e.IsExists("IsIntValue")) {
				if(Properties.isIntValue) {
					try {
						// A stored value that is not a Color, such as null or DBNull, makes the
						// unboxing throw, so the value is kept unchanged.
						editValue = ((Color)editValue).ToArgb();
					}
					catch {}
				}
				else {
					try {
						// A value that is not an integer is left as it is instead of failing the
						// property change.
						editValue = Color.FromArgb((int)editValue);
					}
					catch {}
				}
			}
			// With no popup yet, nothing is refreshed here.
			if(e.IsExists("CustomColors") && Popup != null) Popup.RefreshCustomColors();
			base.PropertiesChanged (sender, e);
		}
		protected override bool SkipArrowsCheck() {
			// An open popup makes the check skipped; otherwise the base class decides.
			if(Popup != null && Popup.IsVisible) return true;
			return base.SkipArrowsCheck ();
		}
		public virtual Color Color {
			get {
				if(Properties.isIntValue) {
					try {
						// In integer mode a null value reads as Color.Empty and an int reads as
						// its ARGB colour. Any other value makes the cast throw and falls through
						// to the Color test below.
						return EditValue == null ? Color.Empty : Color.FromArgb((int)EditValue);
					}
					catch {
					}
				}
				if(EditValue != null && EditValue is Color) return (Color)EditValue;
				return Color.Empty; 
			}
			set {
				if(Properties.isIntValue) {
					// The new colour is compared with the stored integer turned back into a
					// colour, so setting the same colour writes nothing.
					if(!value.Equals(Color.FromArgb((int)this.EditValue))) EditValueCore = value;
				} else {
					if(!value.Equals(EditValue)) EditValueCore = value;
				}
			}
		}
		public override object EditValueCore { 
			get {
				if(Properties.isIntValue) {
					try {
						// In integer mode null and DBNull read as the ARGB of Color.Transparent,
						// which is 16777215 (alpha 0, white). A value that is not an int makes the
						// cast throw, and the raw value is returned.
						return editValue == null || editValue == DBNull.Value ? Color.Transparent.ToArgb() : (int)editValue;
					}
					catch {
					}
				}
				return editValue;
			}
			set { 
				if(Properties.isIntValue) {
					// A Color argument never equals a stored boxed int, so it is always converted
					// to its ARGB integer and written. This keeps the field in integer form.
					if(this.EditValue == null || this.EditValue == DBNull.Value || !this.EditValue.Equals(value)) {
						if(value is Color) {
							base.EditValueCore = ((Color)value).ToArgb();
						} else base.EditValueCore = value;
					}
				} else {
					if(this.EditValue == null || !this.EditValue.Equals(value)) base.EditValueCore = value;
				}
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public override string Text {
			// Text is read-only here and comes from the display text of the value.
			get { return GetDisplayText(); }
		}
		protected override void InitializeComponent() {
			base.InitializeComponent();
			EditValueCore = Color.Black;
		}
		protected override bool SwitchPopupActivityCore(bool mode) {
			bool showPopup = base.SwitchPopupActivityCore (mode);
			if(mode) {
				neededKeys[Keys.Tab] = Keys.Tab;
				neededKeys[Keys.Up] = Keys.Up;
				neededKeys[Keys.Down] = Keys.Down;
				neededKeys[Keys.Left] = Keys.Left;
				neededKeys[Keys.Right] = Keys.Right;
			} else {
				neededKeys.Remove(Keys.Tab);
				neededKeys.Remove(Keys.Up);
				neededKeys.Remove(Keys.Down);
				neededKeys.Remove(Keys.Left);
				neededKeys.Remove(Keys.Right);
			}
			return showPopup;
		}
		internal ColorPopup Popup {
			// This is null when no popup exists or the base popup is not a ColorPopup.
			get { return base.Popup as ColorPopup; }
			set { base.Popup = value;}
		}
		protected override void CreatePopup() {
			Popup = new ColorPopup(this);
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Browsable(true), Category("Appearance"), TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		public DorleMex.XtraEditors.Persistent.PersistentColorEdit Properties { get { return base.Properties as DorleMex.XtraEditors.Persistent.PersistentColorEdit; } set { base.Properties = value; } }
		protected override void CreateProperties() {
			PropertiesCore = new DorleMex.XtraEditors.Persistent.PersistentColorEdit();
		}		
	}
}
