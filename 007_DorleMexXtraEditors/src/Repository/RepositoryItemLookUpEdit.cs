/*
 * Repository item for the lookup editor, keeping a PersistentLookUpEdit settings object and
 * exposing its not-in-list and new-value events. Both events forward add and remove straight to
 * Properties, so no handler is stored on the item itself.
 */
using System.ComponentModel;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.Controls;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemLookUpEdit : RepositoryItemPopup {
		public RepositoryItemLookUpEdit() {
		}
		public RepositoryItemLookUpEdit(PersistentLookUpEdit p) : base(p) {}
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentLookUpEdit();
		}
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentLookUpEdit Properties { get { return base.Properties as PersistentLookUpEdit; }}		
		/// <summary>
		/// If Properties is null, subscribing or unsubscribing here has no effect and raises no
		/// error.
		/// </summary>
		public event GetNotInListValueEventHandler GetNotInListValue { add { if(Properties != null) Properties.GetNotInListValue += value; } remove { if(Properties != null) Properties.GetNotInListValue -= value; } }
		public event ProcessNewValueEventHandler ProcessNewValue { add { if(Properties != null) Properties.ProcessNewValue += value; } remove { if(Properties != null) Properties.ProcessNewValue -= value; } }
	}
}
