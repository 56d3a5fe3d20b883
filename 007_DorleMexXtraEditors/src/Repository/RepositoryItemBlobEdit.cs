/*
 * Repository item for the blob editor, keeping its settings in a PersistentBlobEdit object that
 * the designer shows as an expandable property and serializes by content.
 */
using System.ComponentModel;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemBlobEdit : RepositoryItemPopup {
		public RepositoryItemBlobEdit() {
		}
		public RepositoryItemBlobEdit(PersistentBlobEdit p) : base(p) {
		}
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentBlobEdit();
		}
		/// <summary>
		/// The as cast yields null instead of throwing when the stored settings object is not a
		/// PersistentBlobEdit.
		/// </summary>
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentBlobEdit Properties { get { return base.Properties as PersistentBlobEdit; }}		
	}
}
