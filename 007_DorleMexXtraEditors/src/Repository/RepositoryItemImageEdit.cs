/*
 * Repository item for the image editor, derived from the blob item and replacing its settings
 * object with a PersistentImageEdit.
 */
using System.ComponentModel;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemImageEdit : RepositoryItemBlobEdit {
		public RepositoryItemImageEdit() {
		}
		public RepositoryItemImageEdit(PersistentImageEdit p) : base(p) {}
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentImageEdit();
		}
		/// <summary>
		/// Hides the blob item's Properties; the as cast gives null if the settings are of another
		/// type.
		/// </summary>
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentImageEdit Properties { get { return base.Properties as PersistentImageEdit; }}		
	}
}
