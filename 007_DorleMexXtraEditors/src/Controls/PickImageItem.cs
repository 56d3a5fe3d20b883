/*
 * Extends the combo box item with its own value and an image index into an image list. Changing
 * the value or the index raises Changed with the item's index. The display text is the
 * description, or the value's text when there is no description, and an empty string when both are
 * null.
 */
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using DorleMex.Utils.Editors;
using DorleMex.Utils;

namespace DorleMex.XtraEditors.Controls {
	[TypeConverter("DorleMex.XtraEditors.TypeConverters.PickImageItemTypeConverter, DorleMex.XtraEditors.Design"), DefaultProperty("Description")]
	public class PickImageItem : ComboBoxItem {
		object _value;

		int imageIndex;

		ImageList imageList = null;

		/// <summary>
		/// Overload choice matters: a string argument binds as the description and an int as the
		/// image index, so new PickImageItem("A") has no value, and new PickImageItem(3) has image
		/// index 3 and no value.
		/// </summary>
		public PickImageItem(string desc, object val, int index) : base(desc) {
			this._value = val;
			this.imageIndex = index;
		}
		public PickImageItem(object val, int index) : this(null, val, index) {}
		public PickImageItem(string desc, int index) : this(desc, null, index) {}
		public PickImageItem(int index) : this(null, null, index) {}

		public PickImageItem(string desc, object val) : this(desc, val, -1) {}
		public PickImageItem(object val) : this(null, val, -1) {}
		public PickImageItem(string desc) : this(desc, null, -1) {}
		public PickImageItem() : this(null, null, -1) {}

		[Browsable(true), Editor("DorleMex.Utils.Editors.UIObjectEditor, DorleMex.Utils", typeof(UITypeEditor))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public override object Value { 
			get { return _value; } 
			// Compares by reference, so an equal but distinct value object still raises Changed.
			set { if(value == _value)return; 
				_value = value; RaiseChanged(index, "Value"); } 
		}
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ImageList ImageList {
			get { return imageList; }
			// Setting the image list raises no Changed event.
			set { imageList = value; }
		}
		[Editor("DorleMex.Utils.Design.ImageIndexesEditor, DorleMex.Utils", typeof(UITypeEditor))]
		[ImageListAttribute("ImageList")]
		public int ImageIndex {
			get { return imageIndex; }
			set {
				if(value != imageIndex) {
					imageIndex = value;
					RaiseChanged(index, "ImageIndex");
				}
			}
		}

		public override string ToString() {
			if(description == null) {
				return _value == null ? "" : _value.ToString();
			}
			return description.ToString();
		}
	}
}
