// Stand-in for the outside grid library DevExpress.XtraGrid (not available): how the grid uses the
// DorleMex repository items of 007 (DorleMex.XtraEditors) to show and edit its cells.
using System;
using System.Drawing;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Repository;

namespace DevExpress.XtraGrid {
	internal static class EditorBridge {
		static RepositoryItemTextEdit defaultItem;

		/// <summary>The plain text editor of cells whose column names none.</summary>
		internal static RepositoryItem DefaultItem {
			get {
				if(defaultItem == null) defaultItem = new RepositoryItemTextEdit();
				return defaultItem;
			}
		}

		internal static bool IsReadOnly(RepositoryItem item) { return item.Properties != null && item.Properties.ReadOnly; }

		/// <summary>A new editor control sharing the item's settings.</summary>
		internal static BaseEdit CreateEditor(RepositoryItem item) {
			return item.Properties == null ? null : item.Properties.CreateEditor();
		}

		internal static object GetValue(BaseEdit editor) { return editor.EditValue; }
		internal static void SetValue(BaseEdit editor, object value) { editor.EditValue = value; }

		internal static string GetDisplayText(RepositoryItem item, object value) {
			return item.Properties == null ? Convert.ToString(value) : item.Properties.GetDisplayText(value);
		}

		/// <summary>Text of an empty cell: a lookup's NullString, else nothing.</summary>
		internal static string NullText(RepositoryItem item) {
			RepositoryItemLookUpEdit lookUp = item as RepositoryItemLookUpEdit;
			return lookUp != null && lookUp.Properties.NullString != null ? lookUp.Properties.NullString : "";
		}

		/// <summary>Editors that show another text than the value: a lookup shows the display field of the key.</summary>
		internal static bool TryGetListText(RepositoryItem item, object value, out string text) {
			text = null;
			RepositoryItemLookUpEdit lookUp = item as RepositoryItemLookUpEdit;
			if(lookUp != null) {
				if(value == null || value is DBNull) { text = NullText(item); return true; }
				text = lookUp.Properties.GetDisplayText(value);
				return true;
			}
			RepositoryItemPickImage pick = item as RepositoryItemPickImage;
			if(pick != null) {
				PickImageItem p = FindPickItem(pick, value);
				text = p != null && p.Description != null ? Convert.ToString(p.Description) : "";
				return true;
			}
			return false;
		}

		internal static bool TryGetCheckState(RepositoryItem item, object value, out bool isChecked) {
			isChecked = false;
			RepositoryItemCheckEdit check = item as RepositoryItemCheckEdit;
			if(check == null) return false;
			int cmp;
			isChecked = ValueCompare.TryCompare(value, check.Properties.ValueChecked, out cmp) && cmp == 0;
			return true;
		}

		/// <summary>The value a click on a check cell writes: unchecked when it is checked, else checked.</summary>
		internal static object NextCheckValue(RepositoryItem item, object value) {
			RepositoryItemCheckEdit check = (RepositoryItemCheckEdit)item;
			bool isChecked;
			TryGetCheckState(item, value, out isChecked);
			return isChecked ? check.Properties.ValueUnchecked : check.Properties.ValueChecked;
		}

		/// <summary>Image of a pick-image cell: the image of the item whose value the cell holds.</summary>
		internal static bool TryGetImage(RepositoryItem item, object value, out Image image) {
			image = null;
			RepositoryItemPickImage pick = item as RepositoryItemPickImage;
			if(pick == null) return false;
			PickImageItem p = FindPickItem(pick, value);
			if(p != null && pick.Properties.SmallImages != null && p.ImageIndex >= 0 && p.ImageIndex < pick.Properties.SmallImages.Images.Count)
				image = pick.Properties.SmallImages.Images[p.ImageIndex];
			return true;
		}

		static PickImageItem FindPickItem(RepositoryItemPickImage pick, object value) {
			foreach(object o in pick.Properties.Items) {
				PickImageItem p = o as PickImageItem;
				int cmp;
				if(p != null && ValueCompare.TryCompare(p.Value, value, out cmp) && cmp == 0) return p;
			}
			return null;
		}
	}
}
