/*
 * A picture editor that stores its edit value as encoded image bytes and exposes the decoded
 * picture through Image. Setting Image encodes the picture in the format given by Properties and
 * writes the bytes to EditValueCore. A new edit value takes the reverse path through
 * OnValueChanged, which decodes the bytes into a Bitmap. The lockImage flag links the two paths so
 * that an image just assigned is not rebuilt from its own bytes. ImageConverter performs both
 * conversions and returns null when they fail.
 */
namespace DorleMex.XtraEditors {
	using System;
	using System.Drawing;
	using System.Windows.Forms;
    using System.Drawing.Design;
	using System.Drawing.Imaging;
	using System.ComponentModel;
	using System.ComponentModel.Design;

	using DorleMex.Utils;
	using DorleMex.Utils.Menu;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Drawing;
	using DorleMex.XtraEditors.Repository;
	using DorleMex.XtraEditors.Persistent;
	using ImageConverter = DorleMex.XtraEditors.Controls.ImageConverter;

	#region PictureEdit
	/// <summary>
	/// Represents a picture editor control.
	/// </summary>
	[ToolboxItem(true)]
	public class PictureEdit : BaseEdit, IPersisters, IPictureMenu {
		Image image;
		ContextMenu cmenu;

		public PictureEdit() : this(null) {}
		public PictureEdit(PersistentPictureEdit p) : base(p) {}

		bool lockImage = false;
		/// <summary>
		/// The view info receives the decoded Image, not the raw byte edit value.
		/// </summary>
		protected override void SyncEditValueToViewInfo() {
			viewInfo.EditValue = Image;
		}
		/// <summary>
		/// Image values are used as they are. Any other value is cast to a byte array and decoded,
		/// so a value that is not a byte array gives a null image.
		/// </summary>
		protected override void OnValueChanged() {
			if(!lockImage) {
				if(EditValue is Bitmap || EditValue is Image) image = EditValue as Image;
				else image = ImageConverter.FromByteArray(ImageConverter.ToByteArray(EditValue));
			}
			base.OnValueChanged();
		}

		#region Text 
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override string Text {
			get { return base.Text; }
		}
		#endregion

		/// <summary>
		/// Setups the default properties for the PictureEdit.
		/// </summary>
		protected override void SetupDefaultProperties() {
			base.SetupDefaultProperties();
			Properties.AllowFocused = false;
		}

		/// <summary>
		/// Initializes the component.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			cmenu = new PictureMenu();
		}

		/// <summary>
		/// Creates the PictureEdit properties.
		/// </summary>
		protected override void CreateProperties() {
            PropertiesCore = new PersistentPictureEdit();
		}

		#region Key Processing
        protected override void OnKeyDown(KeyEventArgs e) {
			// Escape cancels the pending edit on the bound data source and is marked handled
			// before base processing runs.
			if(e.KeyCode == Keys.Escape && BindingManager != null) {
				BindingManager.CancelCurrentEdit();
				e.Handled = true;
			}
			base.OnKeyDown(e);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets a PictureEdit properties.
		/// </summary>
		[TypeConverter(typeof(ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance"), Browsable(true)]
		public new PersistentPictureEdit Properties {
            get { return base.Properties as PersistentPictureEdit; }
            set { base.Properties = value; }
		}
		#endregion

		protected override void OnMouseUp(MouseEventArgs e) {
			base.OnMouseUp(e);
			// The built-in picture menu opens only when no ContextMenu is assigned, the right
			// button is released inside the editor bounds, the menu is enabled, and the editor is
			// not read-only.
			if(ContextMenu == null && (e.Button & MouseButtons.Right) != 0 
				&& viewInfo.Bounds.Contains(e.X, e.Y) && ShowPopupMenu) cmenu.Show(this, new Point(e.X, e.Y));
		}

		/// <summary>
		/// Determines whether the Image property should be serialized.
		/// </summary>
		/// <returns>true if it is to be serialized, otherwise false.</returns>
		protected bool ShouldSerializeImage() {
			return Image != null;
		}

		/// <summary>
		/// Sets the Image property to a null reference.
		/// </summary>
		public virtual void ResetImage() {
			Image = null;
		}

		/// <summary>
		/// Specifies whether the popup menu should be displayed.
		/// </summary>
		bool ShowPopupMenu {
			get { return Properties.ShowMenu && !Properties.ReadOnly; }
		}

		/// <summary>
		/// Gets or sets a picture to be displayed in the PictureEdit.
		/// </summary>
		public Image Image {
			get { return image; }
			set {
				if(image != value) {
					image = value;
					// While lockImage is set, an OnValueChanged call raised during this write
					// keeps the image just assigned instead of decoding the bytes again.
					lockImage = true;
					// If encoding fails both in the chosen format and in JPEG, the edit value
					// becomes null while Image still holds the picture.
					EditValueCore = ImageConverter.ToByteArray(image, Properties.ImageFormat);
					Properties.MessageCenter.RaiseChanged(this, "Image");
					lockImage = false;
				}
			}
		}
        PersistentBaseEdit IPersisters.Properties { get { return base.Properties; } }
    }
	#endregion  PictureEdit
}

namespace DorleMex.XtraEditors.Controls {
	using System;
	using System.IO;
	using System.Drawing;
	using System.Drawing.Imaging;

	#region ImageConverter
	public class ImageConverter {
		/// <summary>
		/// Image.FromStream needs its stream for the whole life of the image. The picture is
		/// therefore copied into a new Bitmap, and the stream-bound image is disposed before the
		/// stream is closed. Any decoding error leaves the result null.
		/// </summary>
		protected static Image FromByteArray(byte[] b, int offset) {
			if(b == null) return null;
			Image image = null;
			MemoryStream mStream = new MemoryStream(b, offset, b.Length - offset);
			try {
				Image imageFromStream = Image.FromStream(mStream);
				image = new Bitmap(imageFromStream);
				imageFromStream.Dispose();
			}
			catch{}
			mStream.Close();
			return image;
		}
		public static Image FromByteArray(byte[] b) {
			if(b == null) return null;
			Image image = null;
			// Arrays longer than 78 bytes are first decoded starting at offset 78. If that gives
			// no image, the whole array is decoded from the start.
			if(b.Length > 78) image = FromByteArray(b, 78);
			if(image == null) image = FromByteArray(b, 0);
			return image;
		}
		public static byte[] ToByteArray(Image image, ImageFormat imageFormat) {
			if(image == null) return null;
			MemoryStream mStream = new MemoryStream();
			try { image.Save(mStream, imageFormat); }
			catch { 
				try { image.Save(mStream, ImageFormat.Jpeg); }
				catch { return null; }
			}			
			byte[] b	= mStream.ToArray();
			mStream.Close();
			return b;
		}
		public static byte[] ToByteArray(object obj) {
			// A null value casts to a null array. Any other value that is not a byte array fails
			// the cast and also returns null.
			try { return (byte[])obj; }
			catch { return null; }
		}
	}
	#endregion ImageConverter
}
