/*
 * Edits an image value kept as EditValue, with a drop-down popup for viewing it and a context menu
 * for changing it. Setting Image stores the picture as a byte array in the configured ImageFormat,
 * syncs the popup and raises a "Image" change notice. OnValueChanged turns an incoming EditValue
 * back into an Image. SyncImageToPopup saves a copy of the image whenever the popup is not
 * visible, so a popup closed without accepting puts the earlier image back.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;		
using DorleMex.Utils;
using DorleMex.XtraEditors.ViewInfo;
using System.ComponentModel.Design;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.Controls;

namespace DorleMex.XtraEditors 
{
	[ToolboxItem(true)]
	public class ImageEdit : PopupBase, Controls.IPictureMenu
	{
		/// <summary>
		/// Built-in menu, used only when the control has no ContextMenu of its own.
		/// </summary>
		ContextMenu cmenu;
		Image image;
		public ImageEdit() : this(null) {
		}
		/// <summary>
		/// The image as it was before the popup opened; it is restored when the popup closes
		/// without accepting.
		/// </summary>
		Image savedImage = null;
		/// <summary>
		/// Initializes a new instance of the ImageEdit class with the specified properties.
		/// </summary>
		/// <param name="p">A PersistentImageEdit instance which defines the ImageEdit properties.</param>
		public ImageEdit(Persistent.PersistentImageEdit p) : base(p) {		
		}

		/// <summary>
		/// Gets or sets the text associated with the control.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override string Text {
			get { return base.Text; }
		}			

		protected override void InitializeComponent() {
			base.InitializeComponent();
			cmenu = new DorleMex.XtraEditors.Controls.PictureMenu();
			this.savePopupSize = true;
		}

		protected override bool CanPopupOpen { get { return true; } }

		internal DorleMex.XtraEditors.Controls.ImagePopup Popup { 
			get { return base.Popup as DorleMex.XtraEditors.Controls.ImagePopup; } 
			set { base.Popup = value; }
		}

		/// <summary>
		/// The popup is told first so its OK button becomes enabled; savedImage changes only while
		/// no popup is visible, so changes made in an open popup can still be undone.
		/// </summary>
		protected void SyncImageToPopup() {			
			if(Popup != null) Popup.ImageChanged();
			if(Popup == null || !Popup.IsVisible)
				savedImage = image;
		}

		protected override void OnPopupCloseUp(object sender, Controls.CloseUpEventArgs e) {
			// Going back through the Image setter also rewrites EditValue and repaints the popup.
			if(!e.AcceptValue) Image = savedImage;
			base.OnPopupCloseUp (sender, e);
		}


		/// <summary>
		/// Shows the context menu.
		/// </summary>
		public void ShowContextMenu(Control control, Point pt) {
			// An assigned ContextMenu always wins; the built-in menu needs ShowPopupMenu on and
			// the control not read-only.
			if(this.ContextMenu == null && Properties.ShowPopupMenu && !Properties.ReadOnly) cmenu.Show(control, pt);
			else if(this.ContextMenu != null) {
				this.ContextMenu.Show(control, pt);
			}
		}

		/// <summary>
		/// Raises the System.Windows.Forms.Control.MouseUp event. 
		/// </summary>
		protected override void OnMouseUp(MouseEventArgs e) {
			base.OnMouseUp (e);
			if(this.ContextMenu == null && (e.Button & MouseButtons.Right) != 0 && Properties.ShowPopupMenu && !Properties.ReadOnly) {
				cmenu.Show(this, new Point(e.X, e.Y));
			}
		}

		protected override void OnValueChanged() {
			// Non-Image values such as stored bytes are converted to a byte array and then
			// decoded, so EditValue and image stay in step in both directions.
			if(EditValue is Image)
				image = this.EditValue as Image;
			else image = DorleMex.XtraEditors.Controls.ImageConverter.FromByteArray(DorleMex.XtraEditors.Controls.ImageConverter.ToByteArray(this.EditValue));
			SyncImageToPopup();
			base.OnValueChanged ();
		}

		public Image Image {
			get { return image; }
			set {
				// Assigning the same reference does nothing, so no change notice is raised.
				if(image != value) {
					image = value;
					this.EditValueCore = DorleMex.XtraEditors.Controls.ImageConverter.ToByteArray(image, Properties.ImageFormat);
					SyncImageToPopup();
					Properties.MessageCenter.RaiseChanged(this, "Image");
				}
			}
		}
		internal bool ShouldSerializeImage() {
			return Image != null;
		}

		protected override void CreatePopup() {
			Popup = new DorleMex.XtraEditors.Controls.ImagePopup(this);
		}
		/// <summary>
		/// Gets or sets a value containing the ImageEdit settings.
		/// </summary>
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public Persistent.PersistentImageEdit Properties {
			get { return base.Properties as DorleMex.XtraEditors.Persistent.PersistentImageEdit; }
			set { base.Properties = value; }
		}
		protected override void CreateProperties() {
			PropertiesCore = new Persistent.PersistentImageEdit();
		}
	}
}
