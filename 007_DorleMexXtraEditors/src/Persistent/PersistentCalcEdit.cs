/*
 * Holds the calculator editor's settings. The defaults set in InitializeComponent match the
 * DefaultValue attributes. The three Create...Core methods build the editor, the repository item
 * and the view info, each bound to this settings object, and AssignCore copies the calculator
 * fields from another instance. The public setters announce changes through
 * MessageCenter.RaiseChanged, under the property's name.
 */
using System.ComponentModel;
using System.Drawing;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Repository;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Mask;
using DorleMex.XtraEditors.Handler;
using DorleMex.Utils;
using DorleMex.Utils.Design;

namespace DorleMex.XtraEditors.Persistent {
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class PersistentCalcEdit : PersistentPopup {
		private bool drawButtonFrame;
		private CalcButtonStyle buttonStyle;
		private int precision;
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public override DorleMex.XtraEditors.Controls.MaskData MaskData {
			get { return base.MaskData; }
		}
		[DefaultValue(ShowDropDown.Never)]
		public override ShowDropDown ShowDropDown {
			get {
				return base.ShowDropDown;
			}
			set {
				base.ShowDropDown = value;
			}
		}
		[DefaultValue(TextEditStyles.Standard), Browsable(true)]
		public override TextEditStyles TextEditStyle {
			get {
				return base.TextEditStyle;
			}
			set {
				base.TextEditStyle = value;
			}
		}
		/// <summary>
		/// Turns off the mask box and aligns text to the far side. It unlocks the edit style before
		/// setting Standard and sets the drop-down to never show.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			useMaskBox = false;
			Style.StrFormat.Alignment = System.Drawing.StringAlignment.Far;
			ClassNameCore = "CalcEdit";
			LockTextEditStyle = false;
			textEditStyle = TextEditStyles.Standard;
			ShowDropDown = ShowDropDown.Never;
			drawButtonFrame = false;
			buttonStyle = CalcButtonStyle.Soft;
			precision = 10;
		}
		protected override DorleMex.XtraEditors.BaseEdit CreateEditorCore() { return new DorleMex.XtraEditors.CalcEdit(this); }
		protected override DorleMex.XtraEditors.Repository.RepositoryItem CreateRepositoryItemCore() { return new RepositoryItemCalcEdit(this); }
		protected override BaseEditViewInfo CreateViewInfoCore() { return new CalcEditViewInfo(this); }
		protected override bool AssignCore(PersistentBaseEdit sample) {
			// The calculator fields are copied only when the base copy succeeded and the sample is
			// also a calculator settings object. Other samples still return true.
			if(!base.AssignCore (sample)) return false;
			PersistentCalcEdit p = sample as PersistentCalcEdit;
			if(p != null) {
				drawButtonFrame = p.drawButtonFrame;
				buttonStyle = p.ButtonStyle;
				precision = p.Precision;
			}
			return true;
		}
		[DefaultValue(CalcButtonStyle.Soft)]
		public CalcButtonStyle ButtonStyle {
			get { return buttonStyle; }
			set {
				if(buttonStyle != value) {
					buttonStyle = value;
					MessageCenter.RaiseChanged(this, "ButtonStyle");
				}
			}
		}
		[DefaultValue(10)]
		public int Precision{
			get{return precision;}
			set{
				// Values are clamped to 2..15, so 1 becomes 2 and 20 becomes 15. The change notice
				// is raised on every set, even when the value is the same.
				if(value< 2) value = 2; if(value > 15) value = 15;
				precision = value;
				MessageCenter.RaiseChanged(this, "Precision");
			}
		}
		[DefaultValue(false)]
		public bool ButtonFrame{
			get {return drawButtonFrame;}
			set{
				if(drawButtonFrame == value) return;
				drawButtonFrame = value;
				MessageCenter.RaiseChanged(this, "ButtonFrame");
			}
		}
		/// <summary>
		/// Writes the field directly, so unlike the property setters it raises no change notice.
		/// </summary>
		internal void SetEditStyle(TextEditStyles style){
			textEditStyle = style;
		}
	}
}
