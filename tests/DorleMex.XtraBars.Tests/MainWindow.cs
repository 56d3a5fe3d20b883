/*
 * Builds a form whose bar manager is set up in two initialization passes. InitializeComponent
 * creates every item, editor, dock control and the two empty main menu and status bars, and gives
 * each sub-menu its links. InitializeToolbars then reopens the manager's BeginInit/EndInit to add
 * two toolbars of edit items and to replace File's links. BuildFixedMenu places the sub-menus on
 * the main menu at run time, and Years supplies rows for the lookups.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Repository;

namespace DorleMex.XtraBars.Tests {
	/// <summary>
	/// A main window built the way AppMain.Designer.vb builds its bars (two empty bars, the items, the
	/// sub-menus' LinksPersistInfo set after Items.AddRange) and then the way AppMainNota.Designer.vb
	/// adds the Periodi and Società toolbars with their edit items, each in its own BeginInit/EndInit.
	/// </summary>
	class MainWindow : Form {
		public BarManager BarManager1;
		public BarDockControl BarDockControl1, BarDockControl2, BarDockControl3, BarDockControl4;
		public BarSubItem BarSubItem1, BarSubItem4, BarSubItem3;
		public BarButtonItem BarButtonItem6, BarButtonItem1, BarButtonItem2, BarButtonItem4, BarButtonItem7, BarButtonItem5, BarButtonItem3;
		public BarEditItem PeriodoA, MeseA, Azienda;
		public RepositoryItemLookUpEdit RepositoryPeriodoA, RepositoryMeseA, RepositoryAzienda;
		public PersistentRepository PersistentRepository1;

		public MainWindow() {
			InitializeComponent();
			InitializeToolbars();
		}
		void InitializeComponent() {
			BarManager1 = new BarManager();
			BarDockControl1 = new BarDockControl();
			BarDockControl2 = new BarDockControl();
			BarDockControl3 = new BarDockControl();
			BarDockControl4 = new BarDockControl();
			PersistentRepository1 = new PersistentRepository();
			RepositoryPeriodoA = new RepositoryItemLookUpEdit();
			RepositoryMeseA = new RepositoryItemLookUpEdit();
			RepositoryAzienda = new RepositoryItemLookUpEdit();
			BarSubItem1 = new BarSubItem();
			BarButtonItem6 = new BarButtonItem();
			BarButtonItem1 = new BarButtonItem();
			BarButtonItem2 = new BarButtonItem();
			BarButtonItem4 = new BarButtonItem();
			BarSubItem3 = new BarSubItem();
			BarButtonItem5 = new BarButtonItem();
			BarButtonItem3 = new BarButtonItem();
			BarSubItem4 = new BarSubItem();
			BarButtonItem7 = new BarButtonItem();
			PeriodoA = new BarEditItem();
			MeseA = new BarEditItem();
			Azienda = new BarEditItem();
			((ISupportInitialize)BarManager1).BeginInit();
			SuspendLayout();
			BarManager1.AllowCustomization = false;
			BarManager1.Bars.AddRange(new Bar[] {
				new Bar(BarManager1, "MainMenu", BarDockStyle.Top, (BarOptionFlags)54, new Rectangle(0, 0, 29, 21), new LinksInfo(new object[0]), new Point(0, 0), 0, (BarCanDockStyle)31, Color.Empty, -1, -1),
				new Bar(BarManager1, "StatusBar", BarDockStyle.Bottom, (BarOptionFlags)16, new Rectangle(0, 0, 29, 21), new LinksInfo(new object[0]), new Point(0, 0), 0, (BarCanDockStyle)31, Color.Empty, -1, -1) });
			BarManager1.Categories.Add("Main Menu");
			BarManager1.Categories.Add("File");
			BarManager1.Categories.Add("Modifica");
			BarManager1.Categories.Add("Info");
			BarManager1.Categories.Add("Periodi");
			BarManager1.Categories.Add("Società");
			BarManager1.DockControls.Add(BarDockControl1);
			BarManager1.DockControls.Add(BarDockControl2);
			BarManager1.DockControls.Add(BarDockControl3);
			BarManager1.DockControls.Add(BarDockControl4);
			BarManager1.DockingEnabled = true;
			BarManager1.EditorsRepository = PersistentRepository1;
			BarManager1.Form = this;
			BarManager1.Items.AddRange(new BarItem[] { BarSubItem1, BarButtonItem6, BarButtonItem1, BarButtonItem2, BarButtonItem4, BarSubItem3, BarButtonItem5, BarButtonItem3, BarSubItem4, BarButtonItem7, PeriodoA, MeseA, Azienda });
			BarManager1.ItemsFont = new Font("Microsoft Sans Serif", 11f, FontStyle.Regular, GraphicsUnit.World);
			BarManager1.MaxItemId = 97;
			PersistentRepository1.Items.AddRange(new RepositoryItem[] { RepositoryPeriodoA, RepositoryMeseA, RepositoryAzienda });
			foreach(RepositoryItemLookUpEdit r in new RepositoryItemLookUpEdit[] { RepositoryPeriodoA, RepositoryMeseA, RepositoryAzienda }) {
				r.Properties.AllowFocused = false;
				r.Properties.BorderStyle = BorderStyles.UltraFlat;
				r.Properties.ButtonsBorderStyle = BorderStyles.UltraFlat;
				r.Properties.NullString = "";
			}
			RepositoryAzienda.Properties.PopupWidth = 300;
			BarSubItem1.Caption = "File";
			BarSubItem1.Id = 8;
			BarSubItem1.LinksPersistInfo = new LinksInfo(new object[] { new LinkPersistInfo(BarButtonItem6), new LinkPersistInfo(BarButtonItem1), new LinkPersistInfo(BarButtonItem2), new LinkPersistInfo(BarButtonItem4, true) });
			BarSubItem1.Name = "BarSubItem1";
			BarSubItem1.PaintStyle = BarItemPaintStyle.Caption;
			BarButtonItem6.Caption = "Configurazione";
			BarButtonItem6.CategoryIndex = 1;
			BarButtonItem6.Name = "BarButtonItem6";
			BarButtonItem1.Caption = "Importa Tabelle";
			BarButtonItem1.CategoryIndex = 1;
			BarButtonItem1.Name = "BarButtonItem1";
			BarButtonItem2.Caption = "Esporta Tabelle";
			BarButtonItem2.CategoryIndex = 1;
			BarButtonItem2.Name = "BarButtonItem2";
			BarButtonItem4.Caption = "Uscita";
			BarButtonItem4.CategoryIndex = 1;
			BarButtonItem4.Name = "BarButtonItem4";
			BarSubItem3.Caption = "Modifica";
			BarSubItem3.LinksPersistInfo = new LinksInfo(new object[] { new LinkPersistInfo(BarButtonItem5), new LinkPersistInfo(BarButtonItem3) });
			BarButtonItem5.Caption = "Divise";
			BarButtonItem5.CategoryIndex = 2;
			BarButtonItem3.Caption = "Parametri Bilancio";
			BarButtonItem3.CategoryIndex = 2;
			BarSubItem4.Caption = "?";
			BarSubItem4.LinksPersistInfo = new LinksInfo(new object[] { new LinkPersistInfo(BarButtonItem7) });
			BarButtonItem7.Caption = "Informazioni";
			BarButtonItem7.CategoryIndex = 3;
			PeriodoA.Caption = "Periodo A";
			PeriodoA.CategoryIndex = 4;
			PeriodoA.Edit = RepositoryPeriodoA;
			PeriodoA.EditValue = null;
			PeriodoA.PaintStyle = BarItemPaintStyle.Caption;
			MeseA.Caption = "Mese Corrente";
			MeseA.CategoryIndex = 4;
			MeseA.Edit = RepositoryMeseA;
			Azienda.Caption = "Società";
			Azienda.CategoryIndex = 5;
			Azienda.Edit = RepositoryAzienda;
			Azienda.PaintStyle = BarItemPaintStyle.Caption;
			AutoScaleBaseSize = new Size(5, 13);
			ClientSize = new Size(784, 550);
			Controls.AddRange(new Control[] { BarDockControl3, BarDockControl4, BarDockControl2, BarDockControl1 });
			IsMdiContainer = true;
			Text = "Applicazione Base";
			((ISupportInitialize)BarManager1).EndInit();
			ResumeLayout(false);
		}
		void InitializeToolbars() {
			((ISupportInitialize)BarManager1).BeginInit();
			// The leading number of each LinkPersistInfo becomes that link's edit width, as the
			// tests read back 90 and 220.
			BarManager1.Bars.AddRange(new Bar[] {
				new Bar(BarManager1, "Periodi", BarDockStyle.Top, (BarOptionFlags)80, new Rectangle(97, 218, 113, 23), new LinksInfo(new object[] { new LinkPersistInfo(90, PeriodoA), new LinkPersistInfo(110, MeseA) }), new Point(1, 0), 0, BarCanDockStyle.Floating | BarCanDockStyle.Left | BarCanDockStyle.Top | BarCanDockStyle.Right | BarCanDockStyle.Bottom, Color.Empty, -1, -1),
				new Bar(BarManager1, "Società", BarDockStyle.Top, (BarOptionFlags)80, new Rectangle(0, 0, 29, 20), new LinksInfo(new object[] { new LinkPersistInfo(220, Azienda) }), new Point(2, 0), 0, BarCanDockStyle.All, Color.Empty, -1, -1) });
			// This second assignment replaces the earlier one, so Uscita no longer begins a group
			// here.
			BarSubItem1.LinksPersistInfo = new LinksInfo(new object[] { new LinkPersistInfo(BarButtonItem6), new LinkPersistInfo(BarButtonItem1), new LinkPersistInfo(BarButtonItem2), new LinkPersistInfo(BarButtonItem4) });
			((ISupportInitialize)BarManager1).EndInit();
		}
		/// <summary>
		/// The fixed menu EnvMenu.GetMenu builds for a user without a menu: File with Configurazione
		/// and Uscita (after a separator), and ? with Informazioni.
		/// </summary>
		public void BuildFixedMenu() {
			// Items are addressed by their position in the Items.AddRange call: 0 is File, 1
			// Configurazione, 4 Uscita, 5 Modifica, 8 the ? sub-menu and 9 Informazioni, so
			// reordering that array changes this menu.
			BarManager1.Bars[0].AddItem(BarManager1.Items[0]);
			((BarSubItem)BarManager1.Items[0]).ClearLinks();
			((BarSubItem)BarManager1.Items[0]).AddItem(BarManager1.Items[1]);
			((BarSubItem)BarManager1.Items[0]).AddItem(BarManager1.Items[4]);
			// Uscita's last link is the one just added to File, so only that link gets the
			// separator.
			BarManager1.Items[4].Links[BarManager1.Items[4].Links.Count - 1].BeginGroup = true;
			BarManager1.Bars[0].AddItem(BarManager1.Items[5]);
			BarManager1.Bars[0].AddItem(BarManager1.Items[8]);
			((BarSubItem)BarManager1.Items[8]).ClearLinks();
			((BarSubItem)BarManager1.Items[8]).AddItem(BarManager1.Items[9]);
		}
		/// <summary>
		/// The column names are the ones the tests bind as KeyField and DisplayField, so renaming
		/// them breaks the lookups.
		/// </summary>
		public static DataTable Years() {
			DataTable table = new DataTable();
			table.Columns.Add("StoreValue", typeof(int));
			table.Columns.Add("Description", typeof(string));
			// Adds one row for each year from 2021 to 2025, an int key with its text as
			// description.
			for(int year = 2021; year <= 2025; year++) table.Rows.Add(year, year.ToString());
			return table;
		}
	}
}
