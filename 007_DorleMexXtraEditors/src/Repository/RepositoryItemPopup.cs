/*
 * Base repository item for the popup editors in this folder, storing a PersistentPopup settings
 * object and exposing popup and close-up events. Subclasses override CreatePropertiesCore with a
 * more specific settings type and hide Properties behind a typed cast. The events here read this
 * class's Properties, so they keep working for a subclass only while its settings object is a
 * PersistentPopup.
 */
using System.ComponentModel;
using System.Windows.Forms;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Persistent;
using DorleMex.Utils;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemPopup : RepositoryItemButtonEdit {
		public RepositoryItemPopup() {
		}
		public RepositoryItemPopup(PersistentPopup p) : base(p) {}
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentPopup Properties { get { return base.Properties as PersistentPopup; }}		
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentPopup();
		}
		/// <summary>
		/// A handler added or removed while Properties is null is dropped without error, since
		/// nothing is stored on the item itself.
		/// </summary>
		public event CancelEventHandler QueryCloseUp { add { if(Properties != null) Properties.QueryCloseUp += value; } remove { if(Properties != null) Properties.QueryCloseUp -= value; } }
		public event CancelEventHandler QueryPopUp { add { if(Properties != null) Properties.QueryPopUp += value; } remove { if(Properties != null) Properties.QueryPopUp -= value; } }
		public event CloseUpEventHandler CloseUp { add { if(Properties != null) Properties.CloseUp += value; } remove { if(Properties != null) Properties.CloseUp -= value; } }
	}
}
