/*
 * Holds a check editor's settings and maps check states to and from arbitrary edit values, which
 * default to true, false and null. It also creates the matching editor, view info, painter and
 * repository item. Each picture exists twice: as the user-set field and as a Core field, which the
 * getters return and the sizes are computed from. The Core field copies the user picture only
 * under the UserDefined style; otherwise it comes from the shared images list through GetImage.
 * Each property setter raises a change message named after the property through MessageCenter, but
 * only when the value changes.
 */
namespace DorleMex.XtraEditors.Persistent {
	using System;
	using System.ComponentModel;
	using System.ComponentModel.Design.Serialization;
	using System.Drawing;
	using System.Drawing.Design;
	using System.Drawing.Drawing2D;
	using System.Drawing.Imaging;
	using System.Collections;
	using System.Windows.Forms;
	using DorleMex.Utils;
	using DorleMex.Utils.IO;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.Registrator;
	using DorleMex.XtraEditors.Design;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Repository;

	[ ToolboxItem(false), DesignTimeVisible(false)]
	public partial class PersistentCheckEdit : PersistentBaseEdit {
		private static ArrayList images;
		private static Size imagesSize;
		/// <summary>
		/// Largest Core picture sizes; -1 means no Core picture is set.
		/// </summary>
		internal int MaxImageWidth = -1;
		internal int MaxImageHeight = -1;
		#region images
		protected void SetupImageSize() {
			MaxImageHeight = GetMaxImageHeight();
			MaxImageWidth = GetMaxImageWidth();
		}
		#endregion
		private int captionWidth;
		private StyleIndeterminate nullStyle;

		private bool allowGrayed;
		private bool stretchImage;
		private bool fullFocusRect;
		private bool border3D;
		
		private string caption;

		private CheckStyles checkStyle;
		private CheckAlignStyles checkAlign;
		private object valueChecked;
		private object valueUnchecked;
		private object valueGrayed;

		private Image pictureChecked;
		private Image pictureUnchecked;
		private Image pictureGrayed;

		private Image pictureCheckedCore;
		private Image pictureUncheckedCore;
		private Image pictureGrayedCore;

		private int radioGroupIndex;

		protected override BaseEditViewInfo CreateViewInfoCore() { return new CheckEditViewInfo(this); }

		protected override BaseEdit CreateEditorCore() { return new CheckEdit(this);}

		protected override DorleMex.XtraEditors.Painters.PainterBaseEdit CreatePainterCore() { 
			return new DorleMex.XtraEditors.Painters.PainterCheckEdit(); 
		}

		protected override RepositoryItem CreateRepositoryItemCore() { return new RepositoryItemCheckEdit(this);}

		/// <summary>
		/// Two nulls count as equal, a null o1 against a non-null o2 does not, and in every other
		/// case o1.Equals decides.
		/// </summary>
		private bool IsObjectsEquals(object o1, object o2) {
			if((o1 == o2) || ((o1 != null) && o1.Equals(o2))) return true;
			return false;
		}
		/// <summary>
		/// ValueChecked is tested first, so if it equals ValueUnchecked the state reads Checked.
		/// With the default values, true gives Checked, false gives Unchecked, and null or any
		/// other value, such as 5, gives Indeterminate.
		/// </summary>
		internal CheckState GetCheckState(object val) {
			if(IsObjectsEquals(ValueChecked, val)) return CheckState.Checked;
			if(IsObjectsEquals(ValueUnchecked, val)) return CheckState.Unchecked;
			return CheckState.Indeterminate;
		}
		/// <summary>
		/// Starts from ValueUnchecked, so any CheckState other than Checked and Indeterminate maps
		/// to it.
		/// </summary>
		internal object SetCheckState(CheckState val) {
			object result = ValueUnchecked;
			if(val == CheckState.Indeterminate) result = ValueGrayed;
			if(val == CheckState.Checked) result = ValueChecked;
			return result;
		}
		
		protected override void InitializeComponent() {
			base.InitializeComponent();
			isRequiredUpdateOnMouseMove = true;
			ClassNameCore = "CheckEdit";
			nullStyle = StyleIndeterminate.InactiveChecked;
			allowGrayed = false;
			stretchImage = false;
			fullFocusRect = true;
			border3D = false;
			checkStyle = CheckStyles.Standard;
			checkAlign = CheckAlignStyles.NoText;
			pictureCheckedCore = null;
			pictureUncheckedCore = null;
			pictureGrayedCore = null;

			pictureChecked = null;
			pictureUnchecked = null;
			pictureGrayed = null;
			valueChecked = true;
			valueUnchecked = false;
			valueGrayed = null;
			caption = "";
			radioGroupIndex = -1;
			LoadImages();
		}

		private Image GetImage(int npic) {
			int ind = (int)checkStyle * 4 + npic;
			if(ind >= 0 && ind < images.Count) return images[ind] as Image;
			return null;
		}

		/// <summary>
		/// Returns -1 when no Core picture is set, and otherwise the largest height; heights of 13,
		/// none and 16 give 16.
		/// </summary>
		protected virtual int GetMaxImageHeight() {
			int result = -1;
			if(pictureCheckedCore != null) result = pictureCheckedCore.Height;
			if(pictureUncheckedCore != null) result = Math.Max(result, pictureUncheckedCore.Height);
			if(pictureGrayedCore != null) result = Math.Max(result, pictureGrayedCore.Height);
			return result;
		}
		
		protected virtual int GetMaxImageWidth() {
			int result = -1;
			if(pictureCheckedCore != null) result = pictureCheckedCore.Width;
			if(pictureUncheckedCore != null) result = Math.Max(result, pictureUncheckedCore.Width);
			if(pictureGrayedCore != null) result = Math.Max(result, pictureGrayedCore.Width);
			return result;
		}

		[RefreshProperties(RefreshProperties.All), DefaultValue(false)]
		public bool AllowGrayed { 
			get {return allowGrayed;} 
			set {
				if(allowGrayed != value) {
					allowGrayed = value;
					MessageCenter.RaiseChanged(this, "AllowGrayed");
				}
			}
		}
		
		/// <summary>
		/// Measures the caption with the current Style on a Graphics for window handle zero and
		/// truncates the width to an int. CheckEdit calls this when Caption, Style or EndUpdate
		/// messages arrive, so CaptionWidth keeps its old value until then.
		/// </summary>
		internal void CaptionWidthCalc() {
			Graphics g = Graphics.FromHwnd(new IntPtr(0));
			captionWidth = (int)Style.CalcTextSize(g, caption, 0).Width;
			g.Dispose();
		}
		[ Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public int CaptionWidth { get { return captionWidth;}}

		[ DefaultValue(StyleIndeterminate.InactiveChecked) ]
		public StyleIndeterminate NullStyle { 
			get { return nullStyle; } 
			set {
				if(nullStyle != value) {
					nullStyle = value;
					MessageCenter.RaiseChanged(this, "NullStyle");
				}
			}
		}

		[ RefreshProperties(RefreshProperties.All), 
		DefaultValue(CheckStyles.Standard) ]
		public CheckStyles CheckStyle { 
			get { return checkStyle; }
			// Changing the style swaps the Core pictures. UserDefined takes the user pictures,
			// while any other style takes entries 1, 0 and 3 of its block for checked, unchecked
			// and grayed. Sizes are then recomputed before the change is raised.
			set {
				if(checkStyle != value) {
					checkStyle = value;
					if(CheckStyle == CheckStyles.UserDefined) {
						pictureCheckedCore = pictureChecked;
						pictureUncheckedCore = pictureUnchecked;
						pictureGrayedCore = pictureGrayed;
					} else {
						pictureCheckedCore = GetImage(1);
						pictureUncheckedCore = GetImage(0);
						pictureGrayedCore = GetImage(3);
					}
					SetupImageSize();
					MessageCenter.RaiseChanged(this, "CheckStyle");
				}
			}
		}
		[ DefaultValue(CheckAlignStyles.NoText) ]
		public CheckAlignStyles CheckAlign { 
			get { return checkAlign; }
			set {
				if(checkAlign != value) {
					checkAlign = value;
					MessageCenter.RaiseChanged(this, "CheckAlign");
				}
			}
		}
		[ DefaultValue(false) ]
		public bool StretchImage { 
			get { return stretchImage;}
			set {
				if(stretchImage != value) {
					stretchImage = value;
					MessageCenter.RaiseChanged(this, "StretchImage");
				}
			}
		}
		[ DefaultValue(true) ]
		public bool FullFocusRect { 
			get { return fullFocusRect;}
			set {
				if(fullFocusRect != value) {
					fullFocusRect = value;
					MessageCenter.RaiseChanged(this, "FullFocusRect");
				}
			}
		}
		[ DefaultValue(false) ]
		public bool Border3D { 
			get { return border3D;}
			set {
				if(border3D != value) {
					border3D = value;
					MessageCenter.RaiseChanged(this, "Border3D");
				}
			}
		}
		/// <summary>
		/// The caption is serialized only when it is neither null nor empty.
		/// </summary>
		internal bool ShouldSerializeCaption() { return Caption != null && Caption != ""; }

		public string Caption { 
			get { return caption;} 
			set { 
				if(caption != value) {
					caption = value;
					MessageCenter.RaiseChanged(this, "Caption");
				}
			}
		}
		/// <summary>
		/// User pictures are serialized only under the UserDefined style.
		/// </summary>
		internal bool ShouldSerializePictureChecked() {
			if(CheckStyle != CheckStyles.UserDefined) return false;
			return PictureChecked != null;
		}
		public virtual void ResetPictureChecked() { PictureChecked = null; }
		public Image PictureChecked { 
			get {return pictureCheckedCore;} 
			// The new value is compared by reference against the user field, not the Core one.
			// Because the getter returns the Core picture, under another style reading the
			// property back gives the built-in image instead of the value just set.
			set {
				if(!ReferenceEquals(pictureChecked, value)) {
					pictureChecked = value;
					if(CheckStyle == CheckStyles.UserDefined) {
						pictureCheckedCore = pictureChecked;
					}
					// MakeTransparent alters the Bitmap object itself, so under UserDefined the
					// caller's own image instance changes too.
					if(pictureCheckedCore is Bitmap)
						(pictureCheckedCore as Bitmap).MakeTransparent();
					SetupImageSize();
					MessageCenter.RaiseChanged(this, "PictureChecked");
				}
			}
		} 
		internal bool ShouldSerializePictureUnchecked() {
			if(CheckStyle != CheckStyles.UserDefined) return false;
			return PictureUnchecked != null;
		}
		public virtual void ResetPictureUnchecked() { PictureUnchecked = null; }
		public Image PictureUnchecked { 
			get {return pictureUncheckedCore;} 
			set {
				if(!ReferenceEquals(pictureUnchecked, value)) {
					pictureUnchecked = value;
					if(CheckStyle == CheckStyles.UserDefined) {
						pictureUncheckedCore = pictureUnchecked;
					}
					if(pictureUncheckedCore is Bitmap)
						(pictureUncheckedCore as Bitmap).MakeTransparent();
					SetupImageSize();
					MessageCenter.RaiseChanged(this, "PictureUnchecked");
				}
			}
		} 
		
		internal bool ShouldSerializePictureGrayed() {
			if(CheckStyle != CheckStyles.UserDefined) return false;
			return PictureGrayed != null;
		}
		public virtual void ResetPictureGrayed() { PictureGrayed = null; }
		public Image PictureGrayed { 
			get {return pictureGrayedCore;} 
			set {
				if(!ReferenceEquals(pictureGrayed, value)) {
					pictureGrayed = value;
					// Here the user picture itself is made transparent, whatever the current
					// style.
					if(pictureGrayed is Bitmap)
						(pictureGrayed as Bitmap).MakeTransparent();
					if(CheckStyle == CheckStyles.UserDefined) {
						pictureGrayedCore = pictureGrayed;
					}
					SetupImageSize();
					MessageCenter.RaiseChanged(this, "PictureGrayed");
				}
			}
		} 

		[ DefaultValue(true), Editor("DorleMex.Utils.Editors.UIObjectEditor, DorleMex.Utils", typeof(UITypeEditor)) ]
		public object ValueChecked { 
			get { return valueChecked;}
			set {
				// The != operator on object compares references, so a newly boxed equal value,
				// such as another true, still counts as a change and raises ValueChecked.
				if(valueChecked != value) {
					valueChecked = value;
					MessageCenter.RaiseChanged(this, "ValueChecked");
				}
			}
		}
		[ DefaultValue(false), Editor("DorleMex.Utils.Editors.UIObjectEditor, DorleMex.Utils", typeof(UITypeEditor)) ]
		public object ValueUnchecked { 
			get { return valueUnchecked;}
			set {
				if(valueUnchecked != value) {
					valueUnchecked = value;
					MessageCenter.RaiseChanged(this, "ValueUnchecked");
				}
			}
		}
		[ DefaultValue(null), Editor("DorleMex.Utils.Editors.UIObjectEditor, DorleMex.Utils", typeof(UITypeEditor)) ]
		public object ValueGrayed { 
			get { return valueGrayed;}
			set {
				if(valueGrayed != value) {
					valueGrayed = value;
					MessageCenter.RaiseChanged(this, "ValueGrayed");
				}
			}
		}
		/// <summary>
		/// -1 means no group. CheckEdit treats editors in the same parent with an equal index other
		/// than -1 as one radio group.
		/// </summary>
		[ DefaultValue(-1)]
		public int RadioGroupIndex {
			get { return radioGroupIndex;} 
			set {
				if(radioGroupIndex != value) {
					radioGroupIndex = value;
					MessageCenter.RaiseChanged(this, "RadioGroupIndex");
				}
			}
		}


		/// <summary>
		/// Fields are copied directly, so no change messages are raised and no sizes are
		/// recomputed; the MaxImage sizes are taken over as they are. A sample that is not a
		/// PersistentCheckEdit copies nothing here but still returns true, and false comes only
		/// from the base.
		/// </summary>
		protected override bool AssignCore(PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentCheckEdit pc = sample as PersistentCheckEdit;
			if(pc != null) {
				nullStyle = pc.nullStyle;
				allowGrayed = pc.allowGrayed;
				stretchImage = pc.stretchImage;
				fullFocusRect = pc.fullFocusRect;
				checkStyle = pc.checkStyle;
				checkAlign = pc.checkAlign;
				border3D = pc.border3D;
				caption = pc.caption;
				valueChecked = pc.valueChecked;
				valueUnchecked = pc.valueUnchecked;
				valueGrayed = pc.valueGrayed;

				pictureChecked = pc.pictureChecked;
				pictureUnchecked = pc.pictureUnchecked;
				pictureGrayed = pc.pictureGrayed;

				pictureCheckedCore = pc.pictureCheckedCore;
				pictureUncheckedCore = pc.pictureUncheckedCore;
				pictureGrayedCore = pc.pictureGrayedCore;

				radioGroupIndex = pc.radioGroupIndex;

				MaxImageHeight = pc.MaxImageHeight;
				MaxImageWidth = pc.MaxImageWidth;
			}
			return true;
		}
	}
}
