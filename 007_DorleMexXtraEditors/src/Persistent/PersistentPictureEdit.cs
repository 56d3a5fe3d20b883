/*
 * Holds the design settings of a picture editor and acts as the factory for the editor control,
 * painter, repository item and view info that work with them. Each settable property, except
 * ShowMenu, raises a change notice through MessageCenter only when its value really changes, so
 * dependent parts can repaint or re-layout; ShowMenu and the erasebackgroundEx flag change
 * silently. AssignCore copies the picture settings from another instance of this type once the
 * base copy succeeds. Auto height is always off, and a CustomHeight above zero sets the best-fit
 * height.
 */
using System.Drawing;
using System.Drawing.Design; 
using System.Drawing.Imaging;
using System.ComponentModel;
using DorleMex.Utils;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Repository;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Painters;
using DorleMex.XtraEditors.Popup;

namespace DorleMex.XtraEditors.Persistent {
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	public class PersistentPictureEdit : PersistentBaseEdit {

		PictureSizeMode sizemode;
		ContentAlignment picturealignment;
		ImageFormat imageformat;
		bool showmenu;
		bool erasebackground;
		/// <summary>
		/// Read by the painter: when true, an image smaller than the area leads to a background
		/// fill.
		/// </summary>
		internal bool erasebackgroundEx;
		
		protected override BaseEdit CreateEditorCore() {
			return new PictureEdit(this);
		}
		protected override PainterBaseEdit CreatePainterCore() {
			return new PainterPictureEdit();
		}
		protected override RepositoryItem CreateRepositoryItemCore() {
			return new RepositoryItemPictureEdit(this);
		}
		protected override BaseEditViewInfo CreateViewInfoCore() {
			return new PictureEditViewInfo(this);
		}

		[DefaultValue(false)]
		public override bool AllowFocused {
			get { return base.AllowFocused; }
			set { base.AllowFocused = value; }
		}

		/// <summary>
		/// These defaults match the DefaultValue attributes, and the Jpeg default matches
		/// ShouldSerializeImageFormat.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			ClassNameCore = "PictureEdit";
			sizemode = PictureSizeMode.Stretch;
			picturealignment = ContentAlignment.MiddleCenter;
			imageformat = ImageFormat.Jpeg;
			showmenu = true;
			erasebackground = false;
			erasebackgroundEx = false;
			style.HAlignment = HorzAlignment.Center;
		}
 
		/// <summary>
		/// Returns false without copying when the base refuses; a sample of another type adds
		/// nothing but still returns true. showmenu is not copied.
		/// </summary>
		protected override bool AssignCore(PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentPictureEdit src = sample as PersistentPictureEdit;
			if(src != null) {
				sizemode = src.sizemode;
				picturealignment = src.picturealignment;
				imageformat = src.imageformat;
				erasebackground = src.erasebackground;
				erasebackgroundEx = src.erasebackgroundEx;
				customHeight = src.customHeight;
			}
			return true;
		}
		[DefaultValue(true)]
		public bool ShowMenu {
			get { return showmenu; }
			set {
				if(showmenu != value) {
					showmenu = value;
				}
			}
		}
		
		[DefaultValue(false)]
		public bool EraseBackground {
			get {	return erasebackground; }
			set {
				if(erasebackground != value) {
					erasebackground = value;
					MessageCenter.RaiseChanged(this, "EraseBackground");
				}
			}
		}

		/// <summary>
		/// No change notice is raised, so nothing repaints from this call alone.
		/// </summary>
		public void SetEraseBackgroundEx(bool value) {
			erasebackgroundEx = value;
		}

		[DefaultValue(0)]
		public int CustomHeight {
			get { return customHeight; }
			set {
				if(customHeight != value) {
					customHeight = value;
					MessageCenter.RaiseChanged(this, "CustomHeight");
				}
			}
		}

		int customHeight = 0;

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public override bool AutoHeight {
			get { return false; }
		}

		[DefaultValue(PictureSizeMode.Stretch)]
		public PictureSizeMode SizeMode {
			get { return sizemode; }
			set {
				if(sizemode != value) {
					sizemode = value;
					MessageCenter.RaiseChanged(this, "SizeMode");
				}
			}
		}

		[DefaultValue(ContentAlignment.MiddleCenter)]
		public ContentAlignment PictureAlignment {
			get { return picturealignment; }
			set {
				if(picturealignment != value) {
					picturealignment = value;
					MessageCenter.RaiseChanged(this, "PictureAlignment");
				}
			}
		}
		/// <summary>
		/// ImageFormat is serialized only when it differs from Jpeg.
		/// </summary>
		internal bool ShouldSerializeImageFormat() { return ImageFormat != System.Drawing.Imaging.ImageFormat.Jpeg;  }
		public System.Drawing.Imaging.ImageFormat ImageFormat {
			get { return imageformat; }
			set {
				if(imageformat != value) {
					imageformat = value;
					MessageCenter.RaiseChanged(this, "ImageFormat");
				}
			}
		}
	}
}
