using System;
using System.Collections;
using System.ComponentModel;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.Repository {
	/// <summary>
	/// An editor kept as settings only, for a grid column or a bar item; the host makes the editor
	/// from Properties when a cell or an item is edited.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class RepositoryItem : Component, ISupportInitialize {
		PersistentBaseEdit properties;
		string name = "";
		int beginInitCount = 0;
		public RepositoryItem() {
			CreatePropertiesCore();
		}
		public RepositoryItem(PersistentBaseEdit p) {
			if(p == null) CreatePropertiesCore();
			else PropertiesCore = p;
		}
		protected virtual void CreatePropertiesCore() {
			PropertiesCore = new PersistentBaseEdit();
		}
		protected PersistentBaseEdit PropertiesCore {
			get { return properties; }
			set { properties = value; }
		}
		[Browsable(false)]
		public PersistentBaseEdit Properties { get { return properties; } }
		[DefaultValue("")]
		public string Name {
			get { return name; }
			set { name = value == null ? "" : value; }
		}
		/// <summary>
		/// Raised when an editor made from this item validates.
		/// </summary>
		public event CancelEventHandler Validating {
			add { if(Properties != null) Properties.Validating += value; }
			remove { if(Properties != null) Properties.Validating -= value; }
		}
		/// <summary>
		/// A new editor that shares the settings of this item.
		/// </summary>
		public BaseEdit CreateEditor() { return Properties.CreateEditor(); }
		public void BeginInit() {
			if(++beginInitCount == 1) BeginInitCore();
		}
		public void EndInit() {
			if(beginInitCount == 0) return;
			if(--beginInitCount == 0) EndInitCore();
		}
		protected virtual void BeginInitCore() { }
		protected virtual void EndInitCore() { }
		public override string ToString() { return name; }
	}

	public class RepositoryItemCollection : CollectionBase {
		public RepositoryItem this[int index] { get { return (RepositoryItem)List[index]; } }
		/// <summary>
		/// The first item with that name, or null.
		/// </summary>
		public RepositoryItem this[string name] {
			get {
				foreach(RepositoryItem item in List) if(item.Name == name) return item;
				return null;
			}
		}
		public int Add(RepositoryItem item) {
			if(item == null) return -1;
			int index = List.IndexOf(item);
			return index >= 0 ? index : List.Add(item);
		}
		public void AddRange(RepositoryItem[] items) {
			foreach(RepositoryItem item in items) Add(item);
		}
		public void Remove(RepositoryItem item) { if(List.Contains(item)) List.Remove(item); }
		public bool Contains(RepositoryItem item) { return List.Contains(item); }
		public int IndexOf(RepositoryItem item) { return List.IndexOf(item); }
	}

	/// <summary>
	/// The repository items a form's grids and bars share.
	/// </summary>
	[ToolboxItem(true), DesignTimeVisible(true)]
	public class PersistentRepository : Component {
		RepositoryItemCollection items = new RepositoryItemCollection();
		public PersistentRepository() { }
		public PersistentRepository(IContainer container) : this() {
			if(container != null) container.Add(this);
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public RepositoryItemCollection Items { get { return items; } }
	}
}
