/*
 * Keeps the bar items that belong to one BarManager and ties each item's membership to that
 * manager. Add does not put the item in the list itself: it assigns the item's Manager and then
 * reports the item's index. Remove disposes the item instead of taking it out of the list.
 * InternalAdd, InternalInsert and InternalRemove edit InnerList directly, so CollectionBase's
 * OnInsert and OnRemove hooks do not run for them.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing.Text;

namespace DorleMex.XtraBars {
	public class BarItems : System.Collections.CollectionBase {
		private BarManager manager;
		internal BarItems(BarManager AManager) {
			manager = AManager;
		}
		protected BarManager Manager { get { return manager; } }
		public BarItem this[int index] { get { return (BarItem)List[index]; } }
		public virtual void AddRange(BarItem[] items) {
			foreach(BarItem item in items) {
				Add(item);
			}
		}
		public virtual int Add(object item) {
			BarItem bi = (BarItem)item;
			// An item already owned by this manager is left as it is and its current index is
			// returned.
			if(bi.Manager == Manager) return IndexOf(item);
			bi.Manager = Manager;
			return IndexOf(item);
		}
		protected override void OnClear() {
			// Walks from the end, disposing each item before CollectionBase empties the list.
			for(int i = Count - 1; i >= 0; i--) {
				BarItem bi = this[i];
				bi.Dispose();
			}
		}
		protected override void OnInsert(int index, object item) {
			BarItem bi = (BarItem)item;
			if(bi.Manager == Manager) return;
			// Detaches the item from its previous manager through the property, then binds it to
			// this one by setting the field only.
			bi.Manager = null;
			bi.manager = Manager;
			base.OnInsert(index, item);
		}
		public virtual bool Contains(object item) {
			return List.Contains(item);
		}
		public virtual new int Count { get { return List.Count; } }
		public virtual int IndexOf(object item) {
			return List.IndexOf(item);
		}
		public virtual void Insert(int index, object item) {
			List.Insert(index, item);
		}
		public virtual void Remove(object item) {
			(item as BarItem).Dispose();
		}
		public virtual void RemoveAt(int index) {
			// An index outside 0..Count-1 is ignored rather than thrown.
			if(index < 0 || index >= Count) return;
			Remove(this[index]);
		}
		internal void InternalAdd(object item) {
			InnerList.Add(item);
		}
		internal void InternalInsert(int index, object item) {
			InnerList.Insert(index, item);
		}
		internal void InternalRemove(object item) {
			InnerList.Remove(item);
		}
	}
	public class ItemClickEventArgs : EventArgs {
		private BarItem item;
		private BarItemLink link;
		public ItemClickEventArgs(BarItem AItem, BarItemLink ALink) {
			item = AItem;
			link = ALink;
		}
		public BarItem Item { get { return item; } }
		public BarItemLink Link { get { return link; } }
	}
	public class ItemCancelEventArgs : ItemClickEventArgs {
		private bool cancel;
		/// <summary>
		/// Cancel starts at the given value, and a handler may change it to veto the action.
		/// </summary>
		public ItemCancelEventArgs(BarItem item, BarItemLink link, bool cancel)
			: base(item, link) {
			this.cancel = cancel;
		}
		public bool Cancel { get { return cancel; } set { cancel = value; } }
	}
}
