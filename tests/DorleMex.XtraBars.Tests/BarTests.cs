using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using DorleMex.XtraBars;
using DorleMex.XtraBars.Controls;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.Controls;
using Xunit;

namespace DorleMex.XtraBars.Tests {
	public class BarTests : IDisposable {
		MainWindow window;
		public BarTests() {
			window = new MainWindow();
			window.StartPosition = FormStartPosition.Manual;
			window.Location = new Point(0, 0);
		}
		public void Dispose() {
			window.Dispose();
			XInput.Pump();
		}
		void ShowWindow() {
			window.Show();
			XInput.Pump();
		}
		static Point Center(BarItemLink link) {
			Rectangle r = link.LinkViewInfo.LinkRect;
			return link.BarControl.PointToScreen(new Point(r.X + r.Width / 2, r.Y + r.Height / 2));
		}
		static ArrayList Captions(CustomBarControl control) {
			ArrayList res = new ArrayList();
			foreach(BarItemLink link in control.VisibleLinks2) res.Add(link.Caption);
			return res;
		}

		/// <summary>
		/// The designer's bars dock into the dock controls the manager gave their sides; the toolbars
		/// of the second designer pass share a row under the main menu, which keeps its row to itself,
		/// and their edit links take the widths of their LinkPersistInfo. The sub-menu's links follow
		/// the LinksPersistInfo set last.
		/// </summary>
		[Fact]
		public void DesignerBuild_DocksTheBarsAndMakesTheDescribedLinks() {
			ShowWindow();
			BarManager m = window.BarManager1;
			Assert.Equal(4, m.Bars.Count);
			Assert.Equal(BarDockStyle.Top, window.BarDockControl1.DockStyle);
			Assert.Equal(BarDockStyle.Bottom, window.BarDockControl2.DockStyle);
			Assert.Same(window.BarDockControl1, m.Bars[0].BarControl.Parent);
			Assert.Same(window.BarDockControl2, m.Bars[1].BarControl.Parent);
			Assert.Equal(2, window.BarDockControl1.RowCount);
			Assert.Equal(m.Bars[2].BarControl.Top, m.Bars[3].BarControl.Top);
			Assert.True(m.Bars[3].BarControl.Left >= m.Bars[2].BarControl.Right);
			Assert.True(m.Bars[2].BarControl.Top >= m.Bars[0].BarControl.Bottom);
			Assert.Equal(90, ((BarEditItemLink)m.Bars[2].ItemLinks[0]).EditWidth);
			Assert.Equal(220, ((BarEditItemLink)m.Bars[3].ItemLinks[0]).EditWidth);
			Assert.Equal(new object[] { "Configurazione", "Importa Tabelle", "Esporta Tabelle", "Uscita" }, ToCaptions(window.BarSubItem1.ItemLinks));
			Assert.False(window.BarSubItem1.GetLink(3).BeginGroup);
			// AppMain's login clears the Hidden bit of the toolbars and keeps their other options.
			m.Bars[2].Options = m.Bars[2].Options & ~BarOptionFlags.Hidden;
			Assert.Equal((BarOptionFlags)80, m.Bars[2].Options);
			Assert.True(m.Bars[2].BarControl.Visible);
		}
		static object[] ToCaptions(BarItemLinks links) {
			object[] res = new object[links.Count];
			for(int i = 0; i < links.Count; i++) res[i] = links[i].Caption;
			return res;
		}

		/// <summary>
		/// EnvMenu's fixed menu and frmNota's InsertItem put the links where they say; a link that
		/// begins a group gets a separator in the open menu.
		/// </summary>
		[Fact]
		public void RuntimeMenu_AddInsertAndClearLinks() {
			window.BuildFixedMenu();
			ShowWindow();
			BarManager m = window.BarManager1;
			Assert.Equal(new object[] { "File", "Modifica", "?" }, ToCaptions(m.Bars[0].ItemLinks));
			Assert.Equal(new object[] { "Configurazione", "Uscita" }, ToCaptions(window.BarSubItem1.ItemLinks));
			Assert.True(window.BarSubItem1.GetLink(1).BeginGroup);
			Assert.Equal(new object[] { "File", "Modifica", "?" }, Captions(m.Bars[0].BarControl).ToArray());
			window.BarSubItem1.InsertItem(window.BarSubItem1.GetLink(1), window.BarButtonItem2);
			Assert.Equal(new object[] { "Configurazione", "Esporta Tabelle", "Uscita" }, ToCaptions(window.BarSubItem1.ItemLinks));
			XInput.Click(Center(window.BarSubItem1.Links[0]));
			SubMenuFormBarControl menu = ((BarCustomContainerItemLink)window.BarSubItem1.Links[0]).SubMenuBarControl;
			Assert.NotNull(menu);
			Assert.Equal(1, ((DorleMex.XtraBars.ViewInfo.SubMenuControlViewInfo)menu.BarViewInfo).Separators.Count);
			Assert.Equal(new object[] { "Configurazione", "Esporta Tabelle", "Uscita" }, Captions(menu).ToArray());
		}

		/// <summary>
		/// A click on a sub-menu link opens its menu below it; a click on an item of the menu closes
		/// the menu and raises ItemClick with that item, first on the item and then on the manager.
		/// </summary>
		[Fact]
		public void SubMenuOpens_AndAClickRaisesItemClick() {
			window.BuildFixedMenu();
			ShowWindow();
			ArrayList events = new ArrayList();
			window.BarButtonItem6.ItemClick += delegate(object sender, ItemClickEventArgs e) { events.Add("item " + e.Item.Caption); };
			window.BarManager1.ItemClick += delegate(object sender, ItemClickEventArgs e) { events.Add("manager " + e.Item.Caption); };
			BarCustomContainerItemLink file = (BarCustomContainerItemLink)window.BarSubItem1.Links[0];
			XInput.Click(Center(file));
			Assert.True(file.Opened);
			Form menuForm = file.SubMenuBarControl.Form;
			Assert.True(menuForm.Visible);
			Assert.True(menuForm.Top >= file.BarControl.PointToScreen(new Point(0, file.LinkViewInfo.LinkRect.Bottom)).Y - 1);
			XInput.Click(Center(window.BarButtonItem6.Links[0]));
			Assert.Equal(new object[] { "item Configurazione", "manager Configurazione" }, events.ToArray());
			Assert.False(file.Opened);
			Assert.False(menuForm.Visible);
		}

		/// <summary>
		/// A click outside the bars closes an open menu without running anything; pointing at another
		/// sub-menu link of the main menu while a menu is open switches to that menu.
		/// </summary>
		[Fact]
		public void OpenMenu_FollowsThePointerAndClosesOnAClickOutside() {
			window.BuildFixedMenu();
			ShowWindow();
			BarCustomContainerItemLink file = (BarCustomContainerItemLink)window.BarSubItem1.Links[0];
			BarCustomContainerItemLink info = (BarCustomContainerItemLink)window.BarSubItem4.Links[0];
			XInput.Click(Center(file));
			Assert.True(file.Opened);
			XInput.MoveTo(Center(info));
			Assert.False(file.Opened);
			Assert.True(info.Opened);
			XInput.Click(window.PointToScreen(new Point(400, 300)));
			Assert.False(info.Opened);
		}

		/// <summary>
		/// A disabled item shows but a click on it runs nothing and leaves the menu open; an item whose
		/// Visibility is Never and a link made invisible are left out of the menu; a hidden bar's control
		/// is hidden and its dock control gives the room back.
		/// </summary>
		[Fact]
		public void DisabledAndHiddenItems() {
			window.BuildFixedMenu();
			window.BarSubItem1.AddItem(window.BarButtonItem2);
			window.BarSubItem1.AddItem(window.BarButtonItem1);
			ShowWindow();
			int clicks = 0;
			window.BarManager1.ItemClick += delegate { clicks++; };
			window.BarButtonItem6.Enabled = false;
			window.BarButtonItem2.Visibility = BarItemVisibility.Never;
			window.BarButtonItem1.Links[window.BarButtonItem1.Links.Count - 1].Visible = false;
			BarCustomContainerItemLink file = (BarCustomContainerItemLink)window.BarSubItem1.Links[0];
			XInput.Click(Center(file));
			Assert.Equal(new object[] { "Configurazione", "Uscita" }, Captions(file.SubMenuBarControl).ToArray());
			XInput.Click(Center(window.BarButtonItem6.Links[0]));
			Assert.Equal(0, clicks);
			Assert.True(file.Opened);
			int height = window.BarDockControl1.Height;
			window.BarManager1.Bars[3].Visible = false;
			window.BarManager1.Bars[2].Visible = false;
			XInput.Pump();
			Assert.False(window.BarManager1.Bars[2].BarControl.Visible);
			Assert.True(window.BarDockControl1.Height < height);
		}

		/// <summary>
		/// An edit item's value is read back and painted in its link; a click on the link opens the
		/// lookup over it, and when a row is picked the repository item's CloseUp handler already reads
		/// the new value from the item, as AppMain's period handlers do.
		/// </summary>
		[Fact]
		public void EditItem_ValueReadBackAndPickedInItsLookUp() {
			window.RepositoryPeriodoA.Properties.LookUpData.DataSource = MainWindow.Years();
			window.RepositoryPeriodoA.Properties.PopulateColumns();
			window.RepositoryPeriodoA.Properties.LookUpData.DisplayField = "Description";
			window.RepositoryPeriodoA.Properties.LookUpData.KeyField = "StoreValue";
			window.PeriodoA.EditValue = 2023;
			ShowWindow();
			Assert.Equal(2023, window.PeriodoA.EditValue);
			object seen = null;
			window.RepositoryPeriodoA.CloseUp += delegate(object sender, CloseUpEventArgs e) { seen = window.PeriodoA.EditValue; };
			BarEditItemLink link = (BarEditItemLink)window.PeriodoA.Links[0];
			Rectangle r = ((DorleMex.XtraBars.ViewInfo.BarEditLinkViewInfo)link.LinkViewInfo).EditRectangle;
			XInput.Click(link.BarControl.PointToScreen(new Point(r.X + 10, r.Y + r.Height / 2)));
			BaseEdit editor = link.BarControl.ActiveEditor;
			Assert.NotNull(editor);
			Assert.Equal(2023, editor.EditValue);
			Assert.True(((PopupBase)editor).IsPopupOpen);
			XInput.Key(0xff54, false);
			XInput.Key(0xff0d, false);
			Assert.Equal(2024, seen);
			Assert.Equal(2024, window.PeriodoA.EditValue);
			XInput.Click(window.PointToScreen(new Point(400, 300)));
			window.ActiveControl = null;
			XInput.Pump();
			Assert.Equal(2024, window.PeriodoA.EditValue);
		}

		/// <summary>
		/// A toolbar made at run time: a check button keeps its Down state between clicks, two check
		/// buttons of one group release each other, and Ctrl+O runs the item with that shortcut.
		/// </summary>
		[Fact]
		public void CheckButtonsGroupsAndShortCuts() {
			BarManager m = window.BarManager1;
			BarButtonItem open = new BarButtonItem(), bold = new BarButtonItem(), left = new BarButtonItem(), center = new BarButtonItem();
			m.Items.AddRange(new BarItem[] { open, bold, left, center });
			open.Caption = "&Apri...";
			open.ShortCut = Shortcut.CtrlO;
			bold.Caption = "Grassetto";
			bold.ButtonStyle = BarButtonStyle.Check;
			left.Caption = "Sinistra";
			center.Caption = "Centro";
			left.ButtonStyle = center.ButtonStyle = BarButtonStyle.Check;
			left.GroupIndex = center.GroupIndex = 1;
			Bar format = new Bar(m, "Format");
			format.AddItem(open);
			format.AddItem(bold).BeginGroup = true;
			format.AddItem(left).BeginGroup = true;
			format.AddItem(center);
			ShowWindow();
			ArrayList clicked = new ArrayList();
			m.ItemClick += delegate(object sender, ItemClickEventArgs e) { clicked.Add(e.Item); };
			XInput.Click(Center(bold.Links[0]));
			Assert.True(bold.Down);
			XInput.Click(Center(bold.Links[0]));
			Assert.False(bold.Down);
			XInput.Click(Center(left.Links[0]));
			XInput.Click(Center(center.Links[0]));
			Assert.False(left.Down);
			Assert.True(center.Down);
			XInput.Click(Center(center.Links[0]));
			Assert.True(center.Down);
			Assert.Equal(new object[] { bold, bold, left, center, center }, clicked.ToArray());
			clicked.Clear();
			window.Activate();
			XInput.MoveTo(window.PointToScreen(new Point(400, 300)));
			XInput.Key(0x6f, true);
			Assert.Equal(new object[] { open }, clicked.ToArray());
		}

		/// <summary>
		/// frmNota's context menu: ShowPopup opens the menu at the point and a click on one of its
		/// items runs it and closes the menu.
		/// </summary>
		[Fact]
		public void PopupMenu_ShowsAtThePointAndRunsTheItemClicked() {
			PopupMenu popup = new PopupMenu();
			((System.ComponentModel.ISupportInitialize)popup).BeginInit();
			popup.LinksPersistInfo = new LinksInfo(new LinkPersistInfo[] { new LinkPersistInfo(window.BarButtonItem5), new LinkPersistInfo(window.BarButtonItem3, true) });
			popup.Manager = window.BarManager1;
			((System.ComponentModel.ISupportInitialize)popup).EndInit();
			ShowWindow();
			BarItem clicked = null;
			window.BarButtonItem3.ItemClick += delegate(object sender, ItemClickEventArgs e) { clicked = e.Item; };
			Point at = window.PointToScreen(new Point(300, 200));
			popup.ShowPopup(at);
			XInput.Pump();
			Assert.True(popup.Opened);
			Assert.Equal(at, popup.ItemLinks[0].BarControl.FindForm().Location);
			XInput.Click(Center(popup.ItemLinks[1]));
			Assert.Same(window.BarButtonItem3, clicked);
			Assert.False(popup.Opened);
		}

		/// <summary>
		/// With customization allowed a toolbar ends with the quick customization arrow; its menu has
		/// a row for each link, and a click on a row hides that link and leaves the menu open, a
		/// second click shows it again.
		/// </summary>
		[Fact]
		public void QuickCustomization_HidesAndShowsALink() {
			window.BarManager1.AllowCustomization = true;
			ShowWindow();
			Bar periodi = window.BarManager1.Bars[2];
			CustomBarControl bar = periodi.BarControl;
			BarItemLink quick = bar.VisibleLinks2.Count > 0 ? QuickLink(bar) : null;
			Assert.NotNull(quick);
			XInput.Click(Center(quick));
			SubMenuFormBarControl menu = ((BarCustomContainerItemLink)quick).SubMenuBarControl;
			Assert.NotNull(menu);
			Assert.Equal(new object[] { "Periodo A", "Mese Corrente" }, Captions(menu).ToArray());
			BarItemLink row = (BarItemLink)menu.VisibleLinks2[1];
			XInput.Click(Center(row));
			Assert.False(periodi.ItemLinks[1].Visible);
			Assert.Equal(new object[] { "Periodo A" }, Captions(bar).ToArray());
			Assert.True(((BarCustomContainerItemLink)quick).Opened);
			XInput.Click(Center(row));
			Assert.True(periodi.ItemLinks[1].Visible);
			Assert.Equal(new object[] { "Periodo A", "Mese Corrente" }, Captions(bar).ToArray());
		}
		static BarItemLink QuickLink(CustomBarControl bar) {
			DorleMex.XtraBars.ViewInfo.BarControlViewInfo vi = (DorleMex.XtraBars.ViewInfo.BarControlViewInfo)bar.BarViewInfo;
			return vi.QuickCustomizationLinkInfo != null ? vi.QuickCustomizationLinkInfo.ItemLink : null;
		}

		/// <summary>
		/// The main window under Xvfb: main menu, the two toolbars with the periods and the company
		/// painted in their lookups, the status bar whose spring pane takes the rest of the width, and
		/// the MDI area between them.
		/// </summary>
		[Fact]
		public void Window_ShowsTheBars() {
			window.BuildFixedMenu();
			BarStaticItem position = new BarStaticItem(), name = new BarStaticItem();
			window.BarManager1.Items.AddRange(new BarItem[] { position, name });
			position.Caption = "Posizione";
			position.AutoSize = BarStaticItemSize.None;
			position.Width = 145;
			name.Caption = "Nome";
			name.AutoSize = BarStaticItemSize.Spring;
			window.BarManager1.Bars[1].AddItem(position);
			window.BarManager1.Bars[1].AddItem(name);
			window.RepositoryPeriodoA.Properties.LookUpData.DataSource = MainWindow.Years();
			window.RepositoryPeriodoA.Properties.PopulateColumns();
			window.RepositoryPeriodoA.Properties.LookUpData.DisplayField = "Description";
			window.RepositoryPeriodoA.Properties.LookUpData.KeyField = "StoreValue";
			window.PeriodoA.EditValue = 2024;
			ShowWindow();
			BarItemLink nameLink = name.Links[0];
			Assert.Equal(window.BarDockControl2.Width, nameLink.BarControl.Width);
			MdiClient client = null;
			foreach(Control c in window.Controls) if(c is MdiClient) client = (MdiClient)c;
			// The MDI area of AppMain lies between the bars.
			Assert.Equal(window.BarDockControl1.Bottom, client.Top);
			Assert.Equal(window.BarDockControl2.Top, client.Bottom);
			Assert.Equal(nameLink.BarControl.Width - 2, nameLink.LinkViewInfo.LinkRect.Right);
			Rectangle screen = window.RectangleToScreen(window.ClientRectangle);
			using(Bitmap shot = new Bitmap(screen.Width, screen.Height)) {
				using(Graphics g = Graphics.FromImage(shot)) g.CopyFromScreen(screen.Location, Point.Empty, screen.Size);
				shot.Save(Path.Combine(Path.GetTempPath(), "bars-window.png"));
				BarEditItemLink link = (BarEditItemLink)window.PeriodoA.Links[0];
				Rectangle edit = ((DorleMex.XtraBars.ViewInfo.BarEditLinkViewInfo)link.LinkViewInfo).EditRectangle;
				Point inEditor = window.PointToClient(link.BarControl.PointToScreen(new Point(edit.X + 4, edit.Y + edit.Height / 2)));
				Assert.Equal(SystemColors.Window.ToArgb(), shot.GetPixel(inEditor.X, inEditor.Y).ToArgb());
				Assert.True(DarkPixels(shot, window.BarManager1.Bars[0].BarControl) > 20);
			}
		}
		/// <summary>
		/// A double click on the drag border of a toolbar floats it in a window of its own with the
		/// bar's name as title; a double click on the title docks it back in its row.
		/// </summary>
		[Fact]
		public void Toolbar_FloatsAndDocksBack() {
			BarManager m = window.BarManager1;
			Bar format = new Bar(m, "Format", BarDockStyle.Top, (BarOptionFlags)88, Rectangle.Empty, new LinksInfo(new object[] { new LinkPersistInfo(window.BarButtonItem5), new LinkPersistInfo(window.BarButtonItem3, true) }), new Point(0, 2), 0, BarCanDockStyle.All, Color.Empty, -1, -1);
			ShowWindow();
			Rectangle grip = ((DorleMex.XtraBars.ViewInfo.BarControlViewInfo)format.BarControl.BarViewInfo).DragBorderRect;
			Point p = format.BarControl.PointToScreen(new Point(grip.X + grip.Width / 2, grip.Y + grip.Height / 2));
			XInput.DoubleClick(p);
			Assert.Equal(BarDockStyle.None, format.DockStyle);
			FloatFormBarControl floating = (FloatFormBarControl)format.BarControl;
			Assert.True(floating.Form.Visible);
			Assert.Equal("Format", floating.Form.TitleBar.Caption);
			Assert.Equal(new object[] { "Divise", "Parametri Bilancio" }, Captions(floating).ToArray());
			using(Bitmap shot = new Bitmap(floating.Form.Width, floating.Form.Height)) {
				using(Graphics g = Graphics.FromImage(shot)) g.CopyFromScreen(floating.Form.Location, Point.Empty, shot.Size);
				shot.Save(Path.Combine(Path.GetTempPath(), "bars-floating.png"));
			}
			Rectangle title = floating.Form.TitleBar.ElementRectangle;
			Point t = floating.Form.PointToScreen(new Point(title.X + 10, title.Y + title.Height / 2));
			XInput.DoubleClick(t);
			Assert.Equal(BarDockStyle.Top, format.DockStyle);
			Assert.IsType<DockedBarControl>(format.BarControl);
			Assert.False(floating.Form.Visible);
		}
		int DarkPixels(Bitmap shot, Control control) {
			Rectangle r = window.RectangleToClient(control.RectangleToScreen(control.ClientRectangle));
			int n = 0;
			for(int x = r.Left; x < r.Right; x++)
				for(int y = r.Top; y < r.Bottom; y++)
					if(shot.GetPixel(x, y).GetBrightness() < 0.3f) n++;
			return n;
		}
	}
}
