/*
 * Holds an image editor's settings and creates its view info, editor, repository item and painter.
 * It also holds the two-icon list the painter draws from. Each setter raises a MessageCenter
 * change only when the value really changes, and AssignCore copies the settings from another
 * instance.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Drawing.Imaging;
using System.Security.Permissions;
using System.Windows.Forms;
using DorleMex.Utils;
using DorleMex.XtraEditors.Repository;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Repository.ItemCustomizeForms;
using DorleMex.XtraEditors.Popup;
using DorleMex.XtraEditors.Registrator;
using DorleMex.XtraEditors.Filtering;
using DorleMex.XtraEditors.Drawing;
using DorleMex.XtraEditors.Preview;
using DorleMex.XtraEditors.Painters;
using DorleMex.Accessibility;
using DorleMex.Utils.Design;
namespace DorleMex.XtraEditors.Persistent {
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class PersistentImageEdit : PersistentBlobEdit {
		bool drawUnscaled, showPopupMenu;
		ImageFormat imageformat;
		bool showIcon;
		private ImageList imagesCore;
		private ImageList images;
		/// <summary>
		/// Mask settings are hidden from the property grid and from designer serialization.
		/// </summary>
		[ Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public override MaskData MaskData { get { return base.MaskData; } }
		/// <summary>
		/// Defaults are no mask box, single-click drop-down, popup menu and icon shown, unscaled
		/// drawing, JPEG format and no custom images. The built-in icons load from an embedded
		/// bitmap.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent ();
			useMaskBox = false;
			ClassNameCore = "ImageEdit";
			drawUnscaled = true;
			ShowDropDown = ShowDropDown.SingleClick;
			showPopupMenu = true;
			imageformat = ImageFormat.Jpeg;
			showIcon = true;
			images = null;
			PersistentMemoExEdit.FillImageList("Images.ImageEx.bmp", ref imagesCore);
		}
		[DefaultValue(ShowDropDown.SingleClick)]
		public override ShowDropDown ShowDropDown { 
			get { return base.ShowDropDown; }
			set { base.ShowDropDown = value; } 
		}
		protected override DorleMex.XtraEditors.ViewInfo.BaseEditViewInfo CreateViewInfoCore() {
			return new ImageEditViewInfo(this);
		}
		protected override BaseEdit CreateEditorCore() {
			return new ImageEdit(this);
		}
		protected override RepositoryItem CreateRepositoryItemCore() {
			return new RepositoryItemImageEdit(this);
		}
		protected override DorleMex.XtraEditors.Painters.PainterBaseEdit CreatePainterCore() {
			return new PainterImageEdit();
		}
		/// <summary>
		/// Stops when the base copy fails. The custom image list is shared by reference, while each
		/// instance keeps its own built-in icons.
		/// </summary>
		protected override bool AssignCore(PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentImageEdit val = sample as PersistentImageEdit;
			if(val != null) {
				drawUnscaled = val.DrawUnscaled;
				showPopupMenu = val.ShowPopupMenu;
				imageformat = val.imageformat;
				showIcon = val.showIcon;
				images = val.images;
			}
			return true;
		}
		/// <summary>
		/// A custom list is used only when it holds at least two images, because the painter draws
		/// index 0 or 1. Otherwise the built-in list is used.
		/// </summary>
		internal ImageList mainImages { get { if(images != null && images.Images.Count > 1) return Images; return imagesCore; } }
		[DefaultValue(null)]
		public ImageList Images {
			get { return images; }
			set { 
				if(images != value) {
					images = value;
					MessageCenter.RaiseChanged(this, "Images");
				}
			}
		}
		[DefaultValue(true)]
		public bool ShowIcon {
			get { return showIcon; }
			set { 
				if(showIcon != value) {
					showIcon = value;
					MessageCenter.RaiseChanged(this, "ShowIcon");
				}
			}
		}
		[DefaultValue(true)]
		public bool DrawUnscaled {
			get { return drawUnscaled; }
			set { 
				if(drawUnscaled != value) {
					drawUnscaled = value;
					MessageCenter.RaiseChanged(this, "DrawUnscaled");
				}
			}
		}
		[DefaultValue(true)]
		public bool ShowPopupMenu {
			get { return showPopupMenu; }
			set { 
				if(showPopupMenu != value) {
					showPopupMenu = value;
					MessageCenter.RaiseChanged(this, "ShowPopupMenu");
				}
			}
		}
		/// <summary>
		/// Acts as the default for the format: it is serialized only when it differs from JPEG.
		/// </summary>
		internal bool ShouldSerializeImageFormat() { return ImageFormat != ImageFormat.Jpeg; }
		public ImageFormat ImageFormat {
			get { return imageformat; }
			set {
				if(imageformat != value) {
					imageformat = value;
					MessageCenter.RaiseChanged(this, "ImageFormat");
				}
			} 
		}
		protected override string GetDisplayTextCore(object val, IFormatProvider format, IFormatProvider customFormat, string formatString) {
			// The display text tells only whether a picture is present, never its content.
			if(val == null || val.Equals(System.DBNull.Value)) return "(Empty)";
			else return "(Picture)"; 
		}
	}
}
