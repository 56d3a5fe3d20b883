/*
 * Repository item for the progress bar, deriving straight from RepositoryItem and keeping its
 * settings in a PersistentProgressBar.
 */
using System.ComponentModel;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Persistent;
namespace DorleMex.XtraEditors.Repository {
	public class RepositoryItemProgressBar : RepositoryItem {
		public RepositoryItemProgressBar() {
		}
		public RepositoryItemProgressBar(PersistentProgressBar p) : base(p) {}
		protected override void CreatePropertiesCore() { 
			this.PropertiesCore = new PersistentProgressBar();
		}
		/// <summary>
		/// The as cast makes this null, not an exception, when the stored settings object is of
		/// another type.
		/// </summary>
		[Browsable(true), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance")]
		public new PersistentProgressBar Properties { get { return base.Properties as PersistentProgressBar; }}		
	}
}
