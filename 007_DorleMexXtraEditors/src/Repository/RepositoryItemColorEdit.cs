/*
 * Repository item for the color editor, built on the popup item, whose settings live in a
 * PersistentColorEdit created by the overridden factory hook.
 */
using System.ComponentModel;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemColorEdit : RepositoryItemPopup {
		public RepositoryItemColorEdit() {
		}
		public RepositoryItemColorEdit(PersistentColorEdit p) : base(p) {}
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentColorEdit();
		}
		/// <summary>
		/// Content serialization makes the designer write out the settings object's members, not a
		/// reference to it; the cast yields null on a type mismatch.
		/// </summary>
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentColorEdit Properties { get { return base.Properties as PersistentColorEdit; }}		
	}
}
