/*
 * PersistentColorEdit holds the settings of a ColorEdit: ShowColorBox, IsIntValue, CellViewStyle
 * and a 16-entry custom colour array. Each setter raises a MessageCenter change with the property
 * name, but only when the value differs; ColorEdit reacts to "IsIntValue" and "CustomColors". The
 * Create methods pair these settings with ColorEdit, ColorEditViewInfo, PainterColorEdit and
 * RepositoryItemColorEdit. AssignCore copies all of these settings from another
 * PersistentColorEdit.
 */
namespace DorleMex.XtraEditors.Persistent {
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using DorleMex.Utils;
	using DorleMex.Utils.Design;
	using DorleMex.XtraEditors.Drawing;
	using DorleMex.XtraEditors.Repository;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Painters;
	using DorleMex.Utils.Drawing;
	using System.Drawing.Design;
	[DesignTimeVisible(false), ToolboxItem(false)]
	public class PersistentColorEdit : PersistentPopup {
		bool showColorBox;
		CellViewStyle cellViewStyle;
		/// <summary>
		/// This field is internal so ColorEdit reads it directly. Changing it through IsIntValue
		/// makes the editor convert its stored value.
		/// </summary>
		internal bool isIntValue;
		Color[] customColors;
		[
		Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public override MaskData MaskData { get { return base.MaskData; } }
		[DefaultValue(ShowDropDown.SingleClick)]
		public override ShowDropDown ShowDropDown { get { return base.ShowDropDown; } set { base.ShowDropDown = value; } }
		protected override void InitializeComponent() {
			base.InitializeComponent ();
			useMaskBox = false;
			ShowColorBox = true;
			this.ShowDropDown = ShowDropDown.SingleClick;
			cellViewStyle = CellViewStyle.Flat;
			isIntValue = false;
			ClassNameCore = "ColorEdit";
			customColors = new Color[16];
			for(int i = 0; i < 16; i++) CustomColors[i] = Color.White;
		}
		protected override BaseEditViewInfo CreateViewInfoCore() {
			return new ColorEditViewInfo(this);
		}
		protected override BaseEdit CreateEditorCore() {
			return new DorleMex.XtraEditors.ColorEdit(this);
		}
		protected override PainterBaseEdit CreatePainterCore() {
			return new PainterColorEdit();
		}
		protected override RepositoryItem CreateRepositoryItemCore() {
			return new RepositoryItemColorEdit(this);
		}
		protected override bool AssignCore(PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentColorEdit pers = sample as PersistentColorEdit;
			if(pers != null) {
				showColorBox = pers.showColorBox;
				cellViewStyle = pers.CellViewStyle;
				isIntValue = pers.isIntValue;
				// Entries are copied one by one into this object's own array, so the two objects
				// do not share an array, and no CustomColors change is raised.
				for(int i = 0; i < 16; i++) {
					customColors[i] = pers.customColors[i];
				}
			}
			return true;
		}
		[DefaultValue(true)]
		public virtual bool ShowColorBox {
			get { return showColorBox; }
			set {
				if(showColorBox != value) {
					showColorBox = value;
					MessageCenter.RaiseChanged(this, "ShowColorBox");
				}
			}
		}
		[DefaultValue(false)]
		public virtual bool IsIntValue {
			get { return isIntValue; }
			set {
				if(isIntValue != value) {
					isIntValue = value;
					MessageCenter.RaiseChanged(this, "IsIntValue");
				}
			}
		}
		[DefaultValue(CellViewStyle.Flat)]
		public CellViewStyle CellViewStyle {
			get { return cellViewStyle; }
			set {
				if(CellViewStyle != value) {
					cellViewStyle = value;
					MessageCenter.RaiseChanged(this, "CellViewStyle");
				}
			}
		}
		internal bool ShouldSerializeCustomColors() {
			for(int n = 0; n < CustomColors.Length; n++) {
				// Color equality also compares names, so an ARGB white such as
				// FromArgb(255,255,255,255) counts as different from White and is serialized.
				if(CustomColors[n] != Color.White) return true;
			}
			return false;
		}
		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		]
		public Color[] CustomColors {
			get {
				return customColors;
			}
			set {
				// Null, or an array whose length is not 16, is ignored without notice. Another
				// array of 16 is taken by reference and raises CustomColors.
				if(value == null) return;
				if(value.Length != 16) return;
				if(CustomColors != value) {
					customColors = value;
					MessageCenter.RaiseChanged(this, "CustomColors");
				}
			}
		}
	}
}
