/*
 * Holds the settings behind the combo-box and image-picker editors: the item list, drop-down row
 * count, auto-complete, case sensitivity, immediate popup, Ctrl-scroll and double-click cycling.
 * Each setter returns early on an unchanged value and otherwise announces the property name
 * through MessageCenter. InitializeComponent sets the defaults, creates the list through the
 * overridable CreateItems and forwards the list's own change messages under an "Items." prefix.
 * AssignCore copies these settings, the item list reference and the event handlers from another
 * instance. The factory overrides pair each settings class with its editor, view info, painter and
 * repository item.
 */
using System;

using System.ComponentModel;
using System.Windows.Forms;
using DorleMex.Utils;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Repository;
namespace DorleMex.XtraEditors.Persistent {
	[DesignTimeVisible(false), ToolboxItem(false)]
	public class PersistentComboBox: PersistentPopup {
		/// <summary>
		/// Stays null until CreateItems runs from InitializeComponent.
		/// </summary>
		ComboBoxItems items = null;
		int dropDownRows = 7;
		bool cycleOnDblClick = false;
		/// <summary>
		/// These initial values are replaced in InitializeComponent, which turns AutoComplete,
		/// UseCtrlScroll and CycleOnDblClick on.
		/// </summary>
		bool autoComplete = false;
		bool immediatePopup = false;
		bool useCtrlScroll = false;
		bool caseSensitive = false;
		[DefaultValue(ShowDropDown.Never)]
		public override ShowDropDown ShowDropDown { get { return base.ShowDropDown; } set { base.ShowDropDown = value; } }
		[DefaultValue(TextEditStyles.Standard), Browsable(true)]
		public override TextEditStyles TextEditStyle { get { return base.TextEditStyle; } set { base.TextEditStyle = value; } }
		[DefaultValue(true)]
		public virtual bool AutoComplete {
			get { return autoComplete; }
			set {
				// Comparing through the getter means that assigning the current value raises no
				// change message.
				if (AutoComplete == value) return;
				autoComplete = value;
				MessageCenter.RaiseChanged(this, "AutoComplete");
			}
		}
		[DefaultValue(false)]
		public virtual bool CaseSensitive {
			get { return caseSensitive; }
			set {
				if(CaseSensitive == value) return;
				caseSensitive = value;
				MessageCenter.RaiseChanged(this, "CaseSensitive");
			}
		}
		[DefaultValue(false)]
		public virtual bool ImmediatePopup {
			get { return immediatePopup; }
			set {
				if (ImmediatePopup == value) return;
				immediatePopup = value;
				MessageCenter.RaiseChanged(this, "ImmediatePopup");
			}
		}
		[DefaultValue(true)]
		public virtual bool UseCtrlScroll {
			get { return useCtrlScroll; }
			set {
				if(UseCtrlScroll == value) return;
				useCtrlScroll = value;
				MessageCenter.RaiseChanged(this, "UseCtrlScroll");
			}
		}
		EventHandler onSelectedIndexChanged = null;
		[Browsable(false)]
		public event EventHandler SelectedIndexChanged {
			add { onSelectedIndexChanged += value; } 
			remove { onSelectedIndexChanged -= value; }
		}
		/// <summary>
		/// Public so the editor can raise it with itself as sender. The handlers live here rather
		/// than on the editor, so AssignCore carries them along with the settings.
		/// </summary>
		public void RaiseSelectedIndexChanged(object sender, EventArgs e) {
			if (onSelectedIndexChanged != null) onSelectedIndexChanged(sender, e);
		}
		EventHandler onSelectedItemChanged = null;
		[Browsable(false)]
		public event EventHandler SelectedItemChanged {
			add { onSelectedItemChanged += value; } 
			remove { onSelectedItemChanged -= value; }
		}
		public void RaiseSelectedItemChanged(object sender, EventArgs e) {
			if (onSelectedItemChanged != null) onSelectedItemChanged(sender, e);
		}
		protected virtual void CreateItems() {
			items = new ComboBoxItems();
		}
		/// <summary>
		/// Runs only if the base copy succeeds. The item list is shared by reference, and the
		/// copied delegates mean that handlers attached to the sample also fire for this instance.
		/// </summary>
		protected override bool AssignCore(PersistentBaseEdit sample) {
			if (!base.AssignCore(sample)) return false;
			PersistentComboBox cs = sample as PersistentComboBox;
			if (cs != null) {
				items = cs.items;
				dropDownRows = cs.dropDownRows;
				cycleOnDblClick = cs.cycleOnDblClick;
				useCtrlScroll = cs.useCtrlScroll;
				autoComplete = cs.autoComplete;
				immediatePopup = cs.immediatePopup;
				caseSensitive = cs.caseSensitive;
				onSelectedIndexChanged = cs.onSelectedIndexChanged;
				onSelectedItemChanged = cs.onSelectedItemChanged;
			}
			return true;
		}
		
		[DefaultValue(true)]
		public bool CycleOnDblClick {
			get { return cycleOnDblClick; }
			set {
				if (CycleOnDblClick == value) return;
				cycleOnDblClick = value;
				MessageCenter.RaiseChanged(this, "CycleOnDblClick");
			}
		}
		/// <summary>
		/// Number of Rows in the DropDown..
		/// </summary>
		[DefaultValue(7)]
		public int DropDownRows {
			get { return dropDownRows; }
			set {
				// Any int is accepted; no range check is made here.
				if (DropDownRows == value) return;
				dropDownRows = value;
				MessageCenter.RaiseChanged(this, "DropDownRows");
			}
		}
		/// <summary>
		/// ComboBox items..
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public virtual ComboBoxItems Items {
			get { return items; }
			set {
				if (items == value) return;
				items = value;
				MessageCenter.RaiseChanged(this, "Items");
			}
		}
		/// <summary>
		/// Handles Items changes..
		/// </summary>
		protected virtual void ItemsChanged(object sender, PropertiesChangedEventArgs e) {
			for(int i = 0; i < e.Messages.Count; i++) {
				MessageCenter.RaiseChanged(e.Messages[i].Sender, "Items." + e.Messages[i].Name);
			}
		}
		/// <summary>
		/// The base setup runs first, then the defaults are applied. CreateItems must run before
		/// the subscription below, because Items is null until it does.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			immediatePopup = false;
			autoComplete = true;
			caseSensitive = false;
			useCtrlScroll = true;
			LockTextEditStyle = false;
			ShowDropDown = ShowDropDown.Never;
			TextEditStyle = TextEditStyles.Standard;
			cycleOnDblClick = true;
			CreateItems();
			Items.MessageCenter.Changed += new PropertiesChangedEventHandler(ItemsChanged);
			ClassNameCore = "ComboBox";
		}
		/// <summary>
		/// Factory overrides used by the base class to build the parts that match this settings
		/// type.
		/// </summary>
		protected override BaseEditViewInfo CreateViewInfoCore() { return new ComboBoxViewInfo(this); }
		protected override BaseEdit CreateEditorCore() { return new DorleMex.XtraEditors.ComboBox(this); }
		protected override DorleMex.XtraEditors.Painters.PainterBaseEdit CreatePainterCore() { return new DorleMex.XtraEditors.Painters.PainterComboBox(); }
		protected override RepositoryItem CreateRepositoryItemCore() { return new RepositoryItemComboBox(this); } 
	}
	/// <summary>
	/// Image-picker settings: by default it opens on a single click and immediately, and its text
	/// editor is disabled and locked.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class PersistentPickImage : PersistentComboBox {
		[DefaultValue(ShowDropDown.SingleClick)]
		public override ShowDropDown ShowDropDown { get { return base.ShowDropDown; } set { base.ShowDropDown = value; } }
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override MaskData MaskData { get { return base.MaskData; } }
		[Browsable(false), DefaultValue(TextEditStyles.DisableTextEditor)]
		public override TextEditStyles TextEditStyle { get { return base.TextEditStyle; } set { base.TextEditStyle = value; } }
		[DefaultValue(true)]
		public override bool ImmediatePopup { get { return base.ImmediatePopup; } set { base.ImmediatePopup = value; } }
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public new PickImageItems Items { get { return base.Items as PickImageItems; } set { base.Items = value; } }
		protected override bool AssignCore(PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentPickImage cs = sample as PersistentPickImage;
			if(cs != null) {
				smallImages = cs.smallImages;
				largeImages = cs.largeImages;
			}
			return true;
		}
		ImageList smallImages = null;
		public ImageList SmallImages {
			get { return smallImages; }
			set {
				if (smallImages == value) return;
				smallImages = value;
				// The small list reaches the items only while no large list is set, so large
				// images take precedence.
				if(LargeImages == null) Items.ImageList = value;
				MessageCenter.RaiseChanged(this, "SmallImages");
			}
		}
		ImageList largeImages = null;
		public ImageList LargeImages {
			get { return largeImages; }
			set {
				if (largeImages == value) return;
				largeImages = value;
				// Always replaces the items' list, even with null, regardless of SmallImages.
				Items.ImageList = value;
				MessageCenter.RaiseChanged(this, "LargeImages");
			}
		}
		/// <summary>
		/// Follows the ShouldSerialize naming convention, so the designer writes these lists only
		/// when they are non-null.
		/// </summary>
		internal bool ShouldSerializeLargeImages() { return LargeImages != null; }
		internal bool ShouldSerializeSmallImages() { return SmallImages != null; }
		protected override void CreateItems() {
			// Goes through the Items setter, so this raises an "Items" change. The list starts
			// with LargeImages, which is null unless it has already been set.
			Items = new PickImageItems();
			Items.ImageList = LargeImages;
		}
		/// <summary>
		/// After the base defaults, these values are forced for image picking, and
		/// LockTextEditStyle is set to true so the disabled text editor is kept.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			useMaskBox = false;
			defaultAlignment = HorzAlignment.Near;
			TextEditStyle = TextEditStyles.DisableTextEditor;
			ShowDropDown = ShowDropDown.SingleClick;
			ImmediatePopup = true;
			LockTextEditStyle = true;
			smallImages = null;
			largeImages = null;
			ClassNameCore = "PickImage";
		}
		protected override BaseEdit CreateEditorCore() { return new DorleMex.XtraEditors.PickImage(this); }
		protected override DorleMex.XtraEditors.Painters.PainterBaseEdit CreatePainterCore() { return new DorleMex.XtraEditors.Painters.PainterPickImage(); }
		protected override RepositoryItem CreateRepositoryItemCore() { return new RepositoryItemPickImage(this); } 
		protected override BaseEditViewInfo CreateViewInfoCore() { return new PickImageViewInfo(this); }
		/// <summary>
		/// Linear search in which the first match wins; a null value matches an item whose Value is
		/// null, and any other value uses Equals. For example, with item values 1 and 2, a val of 2
		/// returns the second item's ToString. Returns an empty string if the list is missing or
		/// nothing matches.
		/// </summary>
		protected override string GetDisplayTextCore(object val, System.IFormatProvider format, System.IFormatProvider customFormat, string formatString) {
			if (Items == null) return "";
			for(int i = 0; i < Items.Count; i++) {
				if ( (Items[i].Value == null && val == null) || 
					(Items[i].Value != null && Items[i].Value.Equals(val)) ) return Items[i].ToString();
			}
			return "";
		}
	}
}
