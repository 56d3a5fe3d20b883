/*
 * Repository item for a spin editor, built on the button-edit item. CreatePropertiesCore stores a
 * PersistentSpinEdit, and Properties returns it through an `as` cast. The button events and the
 * clearing of buttons at initialization come from the button-edit item.
 */
#pragma warning disable 1591

namespace DorleMex.XtraEditors.Repository {
	using System.Windows.Forms;
	using System.ComponentModel;
	using System.Drawing.Design;
	using DorleMex.Utils;
	using DorleMex.Utils.Serializing;
	using DorleMex.XtraEditors.Editors;
	using DorleMex.XtraEditors.Persistent;
	using DorleMex.XtraEditors.Registrator;
	using DorleMex.XtraEditors.Repository;
	using DorleMex.Accessibility;

	public class RepositoryItemSpinEdit : RepositoryItemButtonEdit {
		public RepositoryItemSpinEdit() { }
		public RepositoryItemSpinEdit(PersistentSpinEdit p) : base(p) { }
		protected override void CreatePropertiesCore() {
			PropertiesCore = new PersistentSpinEdit();
		}
        [Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        TypeConverter(typeof(ExpandableObjectConverter)), Browsable(true)]
		public new PersistentSpinEdit Properties { get { return base.Properties as PersistentSpinEdit; } }
	}
}
#pragma warning restore 1591
