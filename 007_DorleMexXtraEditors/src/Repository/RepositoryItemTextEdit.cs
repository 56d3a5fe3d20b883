/*
 * Repository item for a text editor. CreatePropertiesCore stores a PersistentTextEdit in the base
 * class, and Properties reads it back through an `as` cast. Derived items override
 * CreatePropertiesCore with their own properties type, and this getter then returns the same
 * object seen as a PersistentTextEdit.
 */
#pragma warning disable 1591

namespace DorleMex.XtraEditors.Repository {
	using System.Windows.Forms;
	using System.Drawing.Design;
	using System.ComponentModel;
	using DorleMex.Utils;
	using DorleMex.Utils.Serializing;
	using DorleMex.XtraEditors.Editors;	
	using DorleMex.XtraEditors.Persistent;	
	using DorleMex.XtraEditors.Registrator;	
	using DorleMex.Utils.Drawing;
	using DorleMex.Utils.Paint;	
	using DorleMex.XtraEditors.Drawing;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Controls;	
	using DorleMex.XtraEditors.Repository;
	using DorleMex.Accessibility;

	public class RepositoryItemTextEdit : RepositoryItem {
		public RepositoryItemTextEdit() { }
		public RepositoryItemTextEdit(PersistentTextEdit p) : base(p) { }
		protected override void CreatePropertiesCore() {
			PropertiesCore = new PersistentTextEdit();
		}
        /// <summary>
        /// Gives null if the object held by the base is not a PersistentTextEdit.
        /// </summary>
        [Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        TypeConverter(typeof(ExpandableObjectConverter)), Browsable(true)]
		public PersistentTextEdit Properties { get { return base.Properties as PersistentTextEdit; } }
	}
}
#pragma warning restore 1591
