/*
 * Repository item for a check editor. CreatePropertiesCore stores a PersistentCheckEdit, and
 * Properties returns it through an `as` cast, which gives null if the base holds another type.
 */
#pragma warning disable 1591

namespace DorleMex.XtraEditors.Repository {
	using System.Windows.Forms;
	using System.Drawing.Design;
	using System.ComponentModel;
	using DorleMex.Utils;
	using DorleMex.Utils.Serializing;
	using DorleMex.XtraEditors.Persistent;
	using DorleMex.XtraEditors.Registrator;
	using DorleMex.XtraEditors.Editors;
	using DorleMex.XtraEditors.Repository;
	using DorleMex.Accessibility;

	public class RepositoryItemCheckEdit : RepositoryItem {
		public RepositoryItemCheckEdit() { }
		public RepositoryItemCheckEdit(PersistentCheckEdit p) : base(p) { }
		protected override void CreatePropertiesCore() {
			PropertiesCore = new PersistentCheckEdit();
		}
        [Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        TypeConverter(typeof(ExpandableObjectConverter)), Browsable(true)]
		public new PersistentCheckEdit Properties { get { return base.Properties as PersistentCheckEdit; } }
	}
}
