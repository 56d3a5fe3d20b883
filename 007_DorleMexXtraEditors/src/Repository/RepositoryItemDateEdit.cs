/*
 * Repository item for the date editor: a popup item whose overridden factory hook supplies a
 * PersistentDateEdit as its settings object.
 */
using System.ComponentModel;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemDateEdit : RepositoryItemPopup {
		public RepositoryItemDateEdit() {
		}
		public RepositoryItemDateEdit(PersistentDateEdit p) : base(p) {}
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentDateEdit();
		}
		/// <summary>
		/// Typed view of the base settings; null when the stored object is not a
		/// PersistentDateEdit.
		/// </summary>
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentDateEdit Properties { get { return base.Properties as PersistentDateEdit; }}		
	}
}
