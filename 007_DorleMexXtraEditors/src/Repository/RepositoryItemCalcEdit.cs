/*
 * Repository item for the calculator editor, which swaps the popup base's settings object for a
 * PersistentCalcEdit and hides Properties with a typed accessor.
 */
using System.ComponentModel;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemCalcEdit : RepositoryItemPopup {
		public RepositoryItemCalcEdit() {
		}
		public RepositoryItemCalcEdit(PersistentCalcEdit p) : base(p) {}
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentCalcEdit();
		}
		/// <summary>
		/// Returns null, not an exception, if base.Properties holds something other than a
		/// PersistentCalcEdit.
		/// </summary>
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentCalcEdit Properties { get { return base.Properties as PersistentCalcEdit; }}		
	}
}
