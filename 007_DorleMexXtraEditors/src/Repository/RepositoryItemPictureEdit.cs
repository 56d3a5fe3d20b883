/*
 * Repository item for the picture editor, deriving from RepositoryItem directly rather than the
 * popup item, with a PersistentPictureEdit settings object.
 */
using System.ComponentModel;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemPictureEdit : RepositoryItem {
		public RepositoryItemPictureEdit() {
		}
		public RepositoryItemPictureEdit(PersistentPictureEdit p) : base(p) {}
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentPictureEdit();
		}
		/// <summary>
		/// Typed view of the base settings; the as cast returns null when they are not a
		/// PersistentPictureEdit.
		/// </summary>
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentPictureEdit Properties { get { return base.Properties as PersistentPictureEdit; }}		
	}
}
