/*
 * Ties pick-image items to the collection's image list: items added through Add take the current
 * list, and changing the list reassigns it to each stored item.
 */
using System.Drawing.Design;
using System.Windows.Forms;
using DorleMex.Utils.Editors;
using DorleMex.Utils;

namespace DorleMex.XtraEditors.Controls {
	public class PickImageItems : ComboBoxItems {
		public new PickImageItem this[int index] { get { return base[index] as PickImageItem; } set { base[index] = value; } }
		public override int Add(object pi) {
			if(pi is PickImageItem)
				(pi as PickImageItem).ImageList = ImageList;
			return base.Add(pi);
		}

		protected virtual void AddRange(PickImageItem[] pii) {
			// Adds items one at a time through Add so each receives the collection's image list.
			for(int i = 0; i < pii.GetLength(0); i++) {
				Add(pii[i]);
			}
		}
		
		protected override object CreateFriendlyObject(object item) {
			PickImageItem cbi = null;
			// A string becomes an item with that description, no value and image index -1.
			if(item is string) cbi = new PickImageItem(item as string);
			if(item is PickImageItem) cbi = item as PickImageItem;
			return cbi;
		}

		ImageList imageList = null;

		public ImageList ImageList { 
			get { return imageList; } 
			set {
				if(imageList != value) {
					imageList = value;
					for(int i = 0; i < Count; i++)
						this[i].ImageList = imageList;
				}
			}
		}
	}
}
