/*
 * Repository item for a button editor whose properties object is a PersistentButtonEdit.
 * CreatePropertiesCore supplies that object, and Properties returns it typed through an `as` cast.
 * The ButtonClick and ButtonPressed events have no storage of their own: subscriptions go straight
 * to Properties and are dropped when Properties is null.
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

	public class RepositoryItemButtonEdit : RepositoryItemTextEdit {
		public RepositoryItemButtonEdit() { }
		public RepositoryItemButtonEdit(PersistentButtonEdit p) : base(p) { }
        /// <summary>
        /// Every button is removed from Properties when initialization begins; the base
        /// implementation is not called.
        /// </summary>
        protected override void BeginInitCore() {
            Properties.Buttons.Clear();
        }
        public event ButtonClickEventHandler ButtonClick {
            add { if(Properties != null) Properties.ButtonClick += value; }
            remove { if(Properties != null) Properties.ButtonClick -= value; }
        }
        public event ButtonPressedEventHandler ButtonPressed {
            add { if(Properties != null) Properties.ButtonPressed += value; }
            remove { if(Properties != null) Properties.ButtonPressed -= value; }
        }
		/// <summary>
		/// Makes the base class hold a PersistentButtonEdit instead of a PersistentTextEdit.
		/// </summary>
		protected override void CreatePropertiesCore() {
			PropertiesCore = new PersistentButtonEdit();
		}
        [Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        TypeConverter(typeof(ExpandableObjectConverter)), Browsable(true)]
		public new PersistentButtonEdit Properties { get { return base.Properties as PersistentButtonEdit; } }
	}
}
#pragma warning restore 1591
