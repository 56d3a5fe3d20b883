// Stand-in for the outside grid library DevExpress.XtraGrid (not available): what every view of
// a grid has (GridView is the one kind of view).
using System.ComponentModel;

namespace DevExpress.XtraGrid.Views.Base {
	public abstract class BaseView : Component, ISupportInitialize {
		string name = "";
		int updateCount;
		readonly StyleFormatConditionCollection formatConditions;

		protected BaseView() { formatConditions = new StyleFormatConditionCollection(this); }

		public string Name {
			get { return name; }
			set { name = value ?? ""; }
		}
		/// <summary>Name of the data relation a detail view shows; "" for the main view.</summary>
		public string LevelName { get; internal set; } = "";
		/// <summary>0 for the main view, 1 for its details, and so on.</summary>
		public int DetailLevel { get; internal set; }
		/// <summary>The grid that shows the view.</summary>
		public GridControl GridControl { get; internal set; }
		/// <summary>Styles applied to the cells or rows whose values meet a condition.</summary>
		public StyleFormatConditionCollection FormatConditions { get { return formatConditions; } }

		/// <summary>Holds back redrawing and rebuilding until the matching EndUpdate.</summary>
		public virtual void BeginUpdate() { updateCount++; }
		public virtual void EndUpdate() {
			if(updateCount > 0 && --updateCount == 0) OnEndUpdate();
		}
		protected bool IsUpdating { get { return updateCount > 0; } }
		protected abstract void OnEndUpdate();

		/// <summary>Redraws the view.</summary>
		public abstract void Invalidate();
		/// <summary>Applies changed columns and options and redraws.</summary>
		public abstract void LayoutChanged();
		/// <summary>Creates one column for each field of the bound rows.</summary>
		public abstract void PopulateColumns();

		void ISupportInitialize.BeginInit() { BeginUpdate(); }
		void ISupportInitialize.EndInit() { EndUpdate(); }
	}
}
