/*
 * Repository item for the combo box editor, holding a PersistentComboBox settings object and
 * exposing its two selection-change events. The events keep no handler list of their own and pass
 * every subscription to whatever Properties returns at that moment.
 */
using System;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.Controls;
using System.ComponentModel;
using System.Windows.Forms;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemComboBox : RepositoryItemPopup {
		public RepositoryItemComboBox() {
		}
		public RepositoryItemComboBox(PersistentComboBox p) : base(p) {
		}
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentComboBox Properties { get { return base.Properties as PersistentComboBox; }}		
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentComboBox();
		}
		/// <summary>
		/// While Properties is null, add and remove do nothing, so a handler attached then is
		/// silently lost.
		/// </summary>
		public event EventHandler SelectedIndexChanged { add { if(Properties != null) Properties.SelectedIndexChanged += value; } remove { if(Properties != null) Properties.SelectedIndexChanged -= value; } }
		public event EventHandler SelectedItemChanged { add { if(Properties != null) Properties.SelectedItemChanged += value; } remove { if(Properties != null) Properties.SelectedItemChanged -= value; } }
	}
}
