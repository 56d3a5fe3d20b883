/*
 * Repository item for the image picker, derived from the combo box item so it also forwards that
 * item's selection events to its PersistentPickImage settings.
 */
using System.ComponentModel;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemPickImage : RepositoryItemComboBox {
		public RepositoryItemPickImage() {
		}
		public RepositoryItemPickImage(PersistentPickImage p) : base(p) {
		}
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentPickImage();
		}
		/// <summary>
		/// Null here also means the inherited combo box events find no settings object and ignore
		/// subscriptions.
		/// </summary>
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentPickImage Properties { get { return base.Properties as PersistentPickImage; }}		
	}
}
