/*
 * Repository item for the memo editor, derived from the text edit item and giving it a
 * PersistentMemoEdit settings object.
 */
using System.ComponentModel;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemMemoEdit : RepositoryItemTextEdit {
		public RepositoryItemMemoEdit() {
		}
		public RepositoryItemMemoEdit(PersistentMemoEdit p) : base(p) {}
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentMemoEdit();
		}
		/// <summary>
		/// The cast returns null rather than throwing if base.Properties is not a
		/// PersistentMemoEdit.
		/// </summary>
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentMemoEdit Properties { get { return base.Properties as PersistentMemoEdit; }}		
	}
}
