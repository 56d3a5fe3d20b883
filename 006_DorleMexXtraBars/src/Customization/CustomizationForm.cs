/*
 * Shows the manager's categories in a left list and, for the selected one, the captions of the
 * items filed under it. While the window is on screen the manager's IsCustomizing is set: it is
 * raised once the form is first shown and cleared when it closes.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DorleMex.XtraBars.Customization {
	/// <summary>
	/// Lists the manager's items by category while the bars are customized; the links then show as in
	/// customization (no highlight, selection frame).
	/// </summary>
	[ToolboxItem(false)]
	public class CustomizationForm : Form {
		BarManager manager;
		ListBox categories, items;
		public CustomizationForm(BarManager manager) {
			this.manager = manager;
			Text = "Personalizza";
			FormBorderStyle = FormBorderStyle.SizableToolWindow;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
			ClientSize = new Size(360, 260);
			categories = new ListBox();
			categories.Dock = DockStyle.Left;
			categories.Width = 140;
			items = new ListBox();
			items.Dock = DockStyle.Fill;
			Controls.Add(items);
			Controls.Add(categories);
			foreach(string category in manager.Categories) categories.Items.Add(category);
			categories.SelectedIndexChanged += new EventHandler(OnCategoryChanged);
			// The handler is attached first, so selecting index 0 fills the item list at once;
			// with no categories both lists stay empty.
			if(categories.Items.Count > 0) categories.SelectedIndex = 0;
		}
		public BarManager Manager { get { return manager; } }
		void OnCategoryChanged(object sender, EventArgs e) {
			items.Items.Clear();
			// Items match by position: an item with CategoryIndex 1 lists under the second
			// category.
			foreach(BarItem item in manager.Items) if(item.CategoryIndex == categories.SelectedIndex) items.Items.Add(item.Caption);
		}
		protected override void OnShown(EventArgs e) {
			base.OnShown(e);
			manager.IsCustomizing = true;
		}
		protected override void OnClosed(EventArgs e) {
			manager.IsCustomizing = false;
			base.OnClosed(e);
		}
	}
}
