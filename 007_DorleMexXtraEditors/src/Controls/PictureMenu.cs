/*
 * Supplies a right-click menu for picture editors with Cut, Copy, Paste, Delete, a separator, Load
 * and Save, each item owner-drawn with an optional transparent icon. The menu reaches the picture
 * only through the control it was opened on, and only when that control implements IPictureMenu;
 * otherwise reading the picture gives null and writing it does nothing. Cut, Copy and Paste go
 * through the system clipboard as bitmap data, while Load and Save use one open dialog and one
 * save dialog created with the menu. Before each showing, OnPopup enables items by their position,
 * so the order in which InitializeComponent adds them must stay as it is.
 */
using System;
using System.IO;
using System.Drawing;
using System.Resources;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.ComponentModel;
using System.Reflection;

namespace DorleMex.XtraEditors.Controls {
	/// <summary>
	/// A menu item that paints its own row: text after a left margin of indention pixels, with an
	/// icon drawn unscaled at x 4 and centred in a 16-pixel slot.
	/// </summary>
	public class PictureMenuItem : MenuItem {
		/// <summary>
		/// Width of the icon margin and also the smallest row height.
		/// </summary>
		private const int indention = 20;
		private Bitmap image;
		private int textheight;

		public PictureMenuItem(string s) : this(s, null, null, false) {
		}

		/// <summary>
		/// Items with an image are owner-drawn; the text-only constructor, used here for the
		/// separator, leaves OwnerDraw off.
		/// </summary>
		public PictureMenuItem(string s, EventHandler e, Image im) : this(s, e, im, true) {
		}

		public PictureMenuItem(string s, EventHandler e, Image im, bool ownerdraw) {
			Text = s;
			Click += e;
			// The cast needs a Bitmap, so any other Image type throws here; MakeTransparent alters
			// that same bitmap object.
			image = (Bitmap)im;
			if(image != null) image.MakeTransparent();
			DrawItem += new DrawItemEventHandler(mi_DrawItem);
			MeasureItem += new MeasureItemEventHandler(mi_MeasureItem);
			OwnerDraw = ownerdraw;
			// Row height is the menu font height plus 4, but at least indention; a 13-pixel font
			// gives max(17, 20) = 20.
			textheight = Math.Max(SystemInformation.MenuFont.Height + 4, indention);
		}
		
		private void mi_MeasureItem(object sender, MeasureItemEventArgs e) {
			e.ItemWidth = (int)e.Graphics.MeasureString(Text, SystemInformation.MenuFont).Width;
			e.ItemHeight = textheight;
			// Width is the measured text plus the icon margin.
			e.ItemWidth += indention;
		}
			
		private void mi_DrawItem(object sender, DrawItemEventArgs e) {
			MenuItem item = sender as MenuItem;
			Brush brush = new SolidBrush(e.ForeColor);
			int xoff = e.Bounds.Left + indention + 4;
			// yoff centres the text in the row and ioff centres a 16-pixel icon; with textheight
			// 20, ioff is Top + 2.
			int yoff = e.Bounds.Top + (textheight - e.Font.Height) / 2;
			int ioff = e.Bounds.Top + (textheight - 16) / 2;
			// The check frame's x is 4 from the menu's left edge, not from Bounds.Left.
			Rectangle rc = new Rectangle(4, ioff, 16, 16);
			Graphics g = e.Graphics;

			// With an icon the frame grows to 18x18 so it surrounds the icon instead of covering
			// it.
			if(image != null) rc.Inflate(1, 1);
			e.DrawBackground();
			e.DrawFocusRectangle();
			// An unselected row is repainted in the menu colour; if it is also disabled, a white
			// copy of the text goes one pixel down and right, and the grey text drawn last lies
			// over it for an engraved look.
			if((e.State & DrawItemState.Selected) == 0) {
				g.FillRectangle(new SolidBrush(SystemColors.Menu), e.Bounds);
				if((e.State & DrawItemState.Disabled) != 0) {
					brush = new SolidBrush(Color.White);
					g.DrawString(item.Text, e.Font, brush, xoff + 1, yoff + 1);
				}
			}
			// A checked row gets a sunken light frame; with no icon a flat check mark fills it,
			// otherwise the icon drawn next sits inside it.
			if((e.State & DrawItemState.Checked) != 0) {
				g.FillRectangle(SystemBrushes.ControlLightLight, rc);
 				ControlPaint.DrawBorder3D(g, rc, Border3DStyle.SunkenOuter);
				if(image == null) ControlPaint.DrawCheckBox(g, rc, ButtonState.Checked | ButtonState.Flat);
			}
			// Disabled rows use dark grey text and a greyed icon, and a selected disabled row is
			// filled darkest grey.
			if((e.State & DrawItemState.Disabled) != 0) {
				brush = new SolidBrush(SystemColors.ControlDark);
				if((e.State & DrawItemState.Selected) != 0) {
					g.FillRectangle(new SolidBrush(SystemColors.ControlDarkDark), e.Bounds);
				}
				if(image != null) 
					ControlPaint.DrawImageDisabled(g, image, 4, ioff, Color.Black);
			} else
				if(image != null) g.DrawImageUnscaled(image, 4, ioff);
			// Text is drawn last so it stays above every fill and the icon.
			g.DrawString(item.Text, e.Font, brush, xoff, yoff);
		}
	}

	[ToolboxItem(false)]
	public class PictureMenu : ContextMenu {
		ResourceManager res;
		OpenFileDialog openfile;
		SaveFileDialog savefile;

		public PictureMenu() {
			InitializeComponent();
		}

		/// <summary>
		/// Positions 0–3 and 6 are Cut, Copy, Paste, Delete and Save; Load at 5 stays enabled and
		/// the separator at 4 is untouched. Paste depends only on the clipboard holding a bitmap.
		/// </summary>
		protected override void OnPopup(EventArgs e) {
			MenuItems[0].Enabled = SourceControlImage != null;
			MenuItems[1].Enabled = SourceControlImage != null;
			MenuItems[2].Enabled = ClipboardImage != null;
			MenuItems[3].Enabled = SourceControlImage != null;
			MenuItems[6].Enabled = SourceControlImage != null;
			base.OnPopup(e);
		}

		/// <summary>
		/// Items are added in the order OnPopup's positions expect. The open dialog starts on
		/// filter 5, all picture files, and the save dialog on filter 3, JPEG.
		/// </summary>
		protected virtual void InitializeComponent() {
			try {
			res = new ResourceManager("PictureEdit", Assembly.GetExecutingAssembly());
			} catch {
				res = new ResourceManager(".DorleMex.XtraEditors.CheckEdit", Assembly.GetExecutingAssembly());
			}
			MenuItems.Add(new PictureMenuItem("Cut",  new EventHandler(OnClickedCut), (Bitmap)res.GetObject("Cut")));
			MenuItems.Add(new PictureMenuItem("Copy", new EventHandler(OnClickedCopy), (Bitmap)res.GetObject("Copy")));
			MenuItems.Add(new PictureMenuItem("Paste", new EventHandler(OnClickedPaste), (Bitmap)res.GetObject("Paste")));
			MenuItems.Add(new PictureMenuItem("Delete", new EventHandler(OnClickedDelete), (Bitmap)res.GetObject("Delete")));
			MenuItems.Add(new PictureMenuItem("-"));
			MenuItems.Add(new PictureMenuItem("Load",   new EventHandler(OnClickedLoad), (Bitmap)res.GetObject("Load")));
			MenuItems.Add(new PictureMenuItem("Save",   new EventHandler(OnClickedSave), (Bitmap)res.GetObject("Save")));

			openfile = new OpenFileDialog();
			savefile = new SaveFileDialog();

			openfile.Filter = "Bitmap Files (*.bmp)|*.bmp|Graphics Interchange Format (*.gif)|*.gif|JPEG File Interchange Format (*.jpg;*.jpeg)|*.jpg;*.jpeg|Icon Files (*.ico)|*.ico|All Picture Files |*.bmp;*.gif;*.jpg;*.jpeg;*.ico;*.png;*.tif|All Files |*.*";
			openfile.Title = "Open";
			openfile.FilterIndex = 5;
			savefile.Filter = "Bitmap Files (*.bmp)|*.bmp|Graphics Interchange Format (*.gif)|*.gif|JPEG File Interchange Format (*.jpg)|*.jpg";
			savefile.Title = "Save As";
			savefile.FilterIndex = 3;
		}

		protected virtual void OnClickedLoad(object sender, EventArgs e) {
			if(openfile.ShowDialog() == DialogResult.OK) {
				try {
					// The picture is copied into a new Bitmap and the loaded image disposed, so
					// the stored image does not keep the file open.
					using(Image loaded = Image.FromFile(openfile.FileName)) PasteImage(new Bitmap(loaded));
				} catch {
					// Any failure, whether in reading the file or in handing the picture to the
					// control, is reported as a wrong format.
					MessageBox.Show("Wrong picture format", "Open error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}

		/// <summary>
		/// The format follows the chosen filter: 1 gives BMP, 2 gives GIF, anything else JPEG. An
		/// existing file is deleted first; the stream is closed in finally, but errors are not
		/// caught here and reach the caller.
		/// </summary>
		protected virtual void OnClickedSave(object sender, EventArgs e) {
			if(SourceControlImage != null && savefile.ShowDialog() == DialogResult.OK) {
				FileInfo f = new FileInfo(savefile.FileName);
				FileStream stream = null;
				ImageFormat format = null;
				try {
					if(f.Exists) f.Delete();
					stream = new FileStream(savefile.FileName, FileMode.Create);
					switch(savefile.FilterIndex) {
						case 1 : format = ImageFormat.Bmp;
							break;
						case 2 : format = ImageFormat.Gif;
							break;
						default : format = ImageFormat.Jpeg;
							break;
					}
					SourceControlImage.Save(stream, format);
				} finally {
					if(stream != null) stream.Close();
				}
			}
		}

		protected virtual void OnClickedCut(object sender, EventArgs e) {
			SourceControl.Refresh();
			// The clipboard takes the picture before PasteImage(null) clears it from the control.
			ClipboardImage = SourceControlImage;
			PasteImage(null);
		}

		protected virtual void OnClickedCopy(object sender, EventArgs e) {
			ClipboardImage = SourceControlImage;
		}

		protected virtual void OnClickedPaste(object sender, EventArgs e) {
			PasteImage(ClipboardImage);
		}

		protected virtual void OnClickedDelete(object sender, EventArgs e) {
			PasteImage(null);
			if(SourceControl != null) SourceControl.Refresh();
		}

		protected virtual Image SourceControlImage {
			get { return SourceControl is IPictureMenu ? ((IPictureMenu)SourceControl).Image : null; }
		}

		protected virtual void PasteImage(Image im) {
			if (SourceControl is IPictureMenu) ((IPictureMenu)SourceControl).Image = im;
		}

		/// <summary>
		/// Only bitmap-format clipboard data counts; anything else reads as null, which disables
		/// Paste.
		/// </summary>
		Image ClipboardImage {
			get {
				IDataObject cd = Clipboard.GetDataObject();
				if(cd == null) return null;
				else
					if(cd.GetDataPresent(DataFormats.Bitmap)) return (Image)cd.GetData(DataFormats.Bitmap);
					else return null;
			}
			set {
				Clipboard.SetDataObject(value);
			}
		}

	}
}
