/*
 * Repository item for the extended memo editor, built on the blob item, whose factory hook
 * supplies a PersistentMemoExEdit settings object.
 */
using System.ComponentModel;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemMemoExEdit : RepositoryItemBlobEdit {
		public RepositoryItemMemoExEdit() {
		}
		public RepositoryItemMemoExEdit(PersistentMemoExEdit p) : base(p) {}
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentMemoExEdit();
		}
		/// <summary>
		/// Typed accessor over the base settings; yields null on a type mismatch.
		/// </summary>
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentMemoExEdit Properties { get { return base.Properties as PersistentMemoExEdit; }}		
	}
}
