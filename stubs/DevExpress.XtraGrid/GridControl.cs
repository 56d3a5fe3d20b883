// Stand-in for the outside grid library DevExpress.XtraGrid (not available): the grid control.
// It shows its MainView (and, below it, the detail views of the expanded master rows) on WinForms
// DataGridViews, and binds the main view to DataSource through the BindingContext, so that the
// focused row and the CurrencyManager's position move together.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DorleMex.Utils;
using DorleMex.XtraEditors.Repository;

namespace DevExpress.XtraGrid {
	public class GridControl : UserControl, ISupportInitialize {
		object dataSource;
		BaseView mainView, focusView;
		PersistentRepository editorsRepository;
		readonly GridStyles styles;
		readonly GridLevelDefaults levelDefaults;
		readonly List<GridView> detailChain = new List<GridView>();
		CurrencyManager currency;
		int initCount;

		public GridControl() {
			styles = new GridStyles(this);
			levelDefaults = new GridLevelDefaults(this);
			Size = new Size(400, 200);
		}

		/// <summary>The rows shown by the main view: a DataTable, a DataView or another list.</summary>
		[DefaultValue(null)]
		public object DataSource {
			get { return dataSource; }
			set {
				dataSource = value;
				Rebind();
			}
		}

		/// <summary>The view that shows the top level of the data.</summary>
		public BaseView MainView {
			get { return mainView; }
			set {
				if(mainView == value) return;
				GridView old = mainView as GridView;
				if(old != null) old.Detach();
				mainView = value;
				focusView = null;
				GridView gv = value as GridView;
				if(gv != null) gv.Attach(this, null, "", 0);
				ArrangeViews();
				Rebind();
			}
		}

		public BaseView DefaultView { get { return mainView; } }

		/// <summary>The view whose rows have the keyboard focus; the main view until another is entered.</summary>
		public BaseView KeyboardFocusView { get { return focusView ?? mainView; } }

		/// <summary>The repository whose editors the views use.</summary>
		public PersistentRepository EditorsRepository {
			get { return editorsRepository; }
			set { editorsRepository = value; }
		}

		/// <summary>Detail views by relation name; a master row of a relation listed here can be expanded.</summary>
		public GridLevelDefaults LevelDefaults { get { return levelDefaults; } }

		/// <summary>The named styles of the grid.</summary>
		public GridStyles Styles { get { return styles; } }

		/// <summary>True when the system draws themed controls.</summary>
		public bool CanUseTheme { get { return Application.RenderWithVisualStyles; } }

		public event ViewFocusEventHandler KeyboardFocusViewChanged;
		public event ViewOperationEventHandler ViewRegistered;

		public void BeginInit() { initCount++; }
		public void EndInit() {
			if(initCount > 0 && --initCount == 0) Rebind();
		}

		protected override void OnBindingContextChanged(EventArgs e) {
			base.OnBindingContextChanged(e);
			if(dataSource != null) Rebind();
		}

		/// <summary>Binds the main view to DataSource through the current BindingContext.</summary>
		void Rebind() {
			if(initCount > 0) return;
			GridView gv = mainView as GridView;
			if(currency != null && (gv == null || dataSource == null)) currency = null;
			if(gv == null) return;
			CollapseDetails(gv);
			if(dataSource == null) { gv.SetDataList(null, null, null); return; }
			BindingContext context = BindingContext;
			CurrencyManager cm = null;
			if(context != null && (dataSource is IList || dataSource is IListSource)) cm = context[dataSource] as CurrencyManager;
			currency = cm;
			if(cm != null) {
				gv.SetDataList(cm.List, cm.GetItemProperties(), cm);
			} else {
				IList list = dataSource is IListSource ? ((IListSource)dataSource).GetList() : dataSource as IList;
				gv.SetDataList(list, list is ITypedList ? ((ITypedList)list).GetItemProperties(null) : null, null);
			}
		}

		internal void OnViewEntered(GridView view) {
			BaseView prev = KeyboardFocusView;
			if(prev == view) return;
			// a detail view stands under its master row: the parent views focus the rows it stands under
			for(GridView d = view, p = view.ParentView; p != null && p.GetDetailView(p.ExpandedRowHandle, 0) == d; d = p, p = p.ParentView)
				p.FocusedRowHandle = p.ExpandedRowHandle;
			focusView = view;
			if(KeyboardFocusViewChanged != null) KeyboardFocusViewChanged(this, new ViewFocusEventArgs(view, prev));
		}

		internal void RaiseViewRegistered(GridView view) {
			if(ViewRegistered != null) ViewRegistered(this, new ViewOperationEventArgs(view));
		}

		/// <summary>Shows a detail view under the view of its master row.</summary>
		internal void ShowDetail(GridView master, GridView detail) {
			int at = master == mainView ? 0 : detailChain.IndexOf(master) + 1;
			for(int i = detailChain.Count - 1; i >= at; i--) detailChain.RemoveAt(i);
			detailChain.Add(detail);
			ArrangeViews();
		}

		/// <summary>Hides the detail views below a view.</summary>
		internal void CollapseDetails(GridView master) {
			int at = master == mainView ? 0 : detailChain.IndexOf(master) + 1;
			if(at <= 0 && master != mainView) return;
			bool changed = false;
			for(int i = detailChain.Count - 1; i >= at; i--) {
				GridView d = detailChain[i];
				detailChain.RemoveAt(i);
				if(focusView == d) OnViewEntered(master);
				changed = true;
			}
			if(changed) ArrangeViews();
		}

		internal bool IsShown(GridView view) { return view == mainView || detailChain.Contains(view); }

		/// <summary>
		/// Lays the views out top to bottom: the main view fills what the detail views, each under a
		/// splitter, leave free.
		/// </summary>
		void ArrangeViews() {
			SuspendLayout();
			Controls.Clear();
			GridView gv = mainView as GridView;
			if(gv != null) {
				Control main = gv.Panel;
				main.Dock = DockStyle.Fill;
				Controls.Add(main);
				int height = Math.Max(80, ClientSize.Height / (detailChain.Count + 2));
				foreach(GridView d in detailChain) {
					Splitter splitter = new Splitter();
					splitter.Dock = DockStyle.Bottom;
					Control panel = d.Panel;
					panel.Dock = DockStyle.Bottom;
					panel.Height = height;
					Controls.Add(splitter);
					Controls.Add(panel);
				}
			}
			ResumeLayout(true);
		}

		protected override void Dispose(bool disposing) {
			if(disposing) {
				GridView gv = mainView as GridView;
				if(gv != null) gv.Detach();
			}
			base.Dispose(disposing);
		}
	}

	/// <summary>The detail views of a grid, each under the name of the data relation it shows.</summary>
	public class GridLevelDefaults {
		readonly List<KeyValuePair<string, BaseView>> items = new List<KeyValuePair<string, BaseView>>();
		readonly GridControl grid;
		internal GridLevelDefaults(GridControl grid) { this.grid = grid; }

		public int Count { get { return items.Count; } }
		public BaseView this[string relationName] {
			get {
				int i = IndexOf(relationName);
				return i < 0 ? null : items[i].Value;
			}
		}
		public void Add(string relationName, BaseView view) {
			Remove(relationName);
			items.Add(new KeyValuePair<string, BaseView>(relationName, view));
			GridView gv = view as GridView;
			if(gv != null) gv.Attach(grid, null, relationName, 1);
		}
		public void Remove(string relationName) {
			int i = IndexOf(relationName);
			if(i < 0) return;
			GridView gv = items[i].Value as GridView;
			items.RemoveAt(i);
			if(gv != null && gv.ParentView != null) gv.ParentView.CollapseMasterRow();
		}
		public bool Contains(string relationName) { return IndexOf(relationName) >= 0; }
		int IndexOf(string relationName) {
			for(int i = 0; i < items.Count; i++) if(items[i].Key == relationName) return i;
			return -1;
		}
	}

	/// <summary>The named styles of a grid, used by format conditions, columns and views.</summary>
	public class GridStyles {
		readonly Dictionary<string, ViewStyle> items = new Dictionary<string, ViewStyle>();
		readonly GridControl grid;
		internal GridStyles(GridControl grid) { this.grid = grid; }

		public int Count { get { return items.Count; } }
		/// <summary>The style of that name, or Nothing.</summary>
		public ViewStyle this[string name] {
			get {
				ViewStyle s;
				return name != null && items.TryGetValue(name, out s) ? s : null;
			}
		}
		/// <summary>Creates an empty style; parentName names the element it belongs to.</summary>
		public ViewStyle Add(string name, string parentName) {
			ViewStyle style = new ViewStyle(name, parentName);
			Set(name, style);
			return style;
		}
		public void Add(string name, ViewStyle style) { Set(name, style); }
		public void AddReplace(string name, ViewStyle style) { Set(name, style); }
		public bool Contains(string name) { return name != null && items.ContainsKey(name); }
		public void Remove(string name) {
			if(name != null && items.Remove(name)) grid.Invalidate(true);
		}
		void Set(string name, ViewStyle style) {
			items[name] = style;
			grid.Invalidate(true);
		}
	}
}
