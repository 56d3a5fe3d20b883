/*
 * Drives the desktop program's Windows Forms screens from xUnit tests. Each test builds a form,
 * fills its controls by name and presses buttons through PerformClick, then checks the grid, the
 * stored record or the text a report or message box shows. A button that opens a dialog modally
 * blocks until that dialog closes, so WhenShown is armed before such a click. Its timer ticks
 * inside the dialog's modal loop, acts on the form and closes it, which lets the click return.
 * Records get names from NewName so a search finds only the row a test made, and printing tests
 * wrap their steps in WithReportFile so the report file sits beside the running executable.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using APPBASE.Models;
using APPBASE.View;
using Xunit;

namespace APPBASE.Tests
{
    /// <summary>
    /// The APPBASE program's jobs, run through its forms under X (Xvfb). The licence check itself
    /// is tested first; the other tests begin behind it, with the forms its main menu opens. They
    /// need the SQL Server stand-in (stubs/SqlServer/dbctl start).
    /// </summary>
    public class AppbaseTests
    {
        /// <summary>
        /// Searches the whole control tree below parent and casts the result. Single throws when no
        /// control, or more than one, carries the name, and the cast throws when the control has
        /// another type, so a renamed control fails the test at once.
        /// </summary>
        private static T Find<T>(Control parent, string name) where T : Control
        {
            return (T)parent.Controls.Find(name, true).Single();
        }

        /// <summary>
        /// PerformClick runs the button's Click handlers synchronously, so a dialog a handler opens
        /// modally blocks here until it is closed.
        /// </summary>
        private static void Click(Control parent, string name)
        {
            Find<Button>(parent, name).PerformClick();
        }

        /// <summary>
        /// Runs act on the form of type T as soon as it is shown; the caller then opens it
        /// modally. act must close the form; what it finds is checked after the dialog returns.
        /// </summary>
        private static void WhenShown<T>(Action<T> act) where T : Form
        {
            // A Windows Forms timer ticks through the UI thread's message loop, so it keeps
            // ticking inside the modal loop of a dialog opened after Start. Every 100 ms it looks
            // for the form.
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                // Only a visible form counts. With Form as T, any visible form matches, taking the
                // first one listed.
                T form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
                // Nothing shown yet, so this tick waits for the next one.
                if (form == null) return;
                // Stopped before act runs, so a nested dialog opened inside act cannot set this
                // callback off again; each call handles one showing only.
                timer.Stop();
                timer.Dispose();
                // Closing in finally ends the modal loop even when act throws, so the Click that
                // opened the dialog returns instead of hanging.
                try { act(form); }
                finally { form.Close(); }
            };
            // Must be called before the Click that opens the dialog, since that Click does not
            // return until the dialog closes.
            timer.Start();
        }

        /// <summary>Searches a list form the way a user does: search text, then "Cari".</summary>
        private static DataGridView Search(frmBaseLIST list, string text)
        {
            // The filter text is set before cmdView runs the search. The grid is looked up
            // afterwards, so the caller reads the rows this search produced.
            Find<TextBox>(list, "txtFilter").Text = text;
            Click(list, "cmdView");
            return Find<DataGridView>(list, "gridList");
        }

        /// <summary>The code reads Reports\SSP_form.rpt beside the program that runs, here the test runner.</summary>
        private static void WithReportFile(Action act)
        {
            // Application.ExecutablePath is the process's executable, here the test runner, while
            // BaseDirectory is the test assembly's folder holding the report; the file is copied
            // from the second to the first.
            string reports = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Reports");
            // Recorded before creating the folder, so cleanup removes only what this helper added:
            // the whole folder when it made it, else just the copied file.
            bool madeReports = !Directory.Exists(reports);
            Directory.CreateDirectory(reports);
            // Overwrite is true, so a file already in place is replaced.
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Reports", "SSP_form.rpt"), Path.Combine(reports, "SSP_form.rpt"), true);
            try
            {
                act();
            }
            finally
            {
                if (madeReports) Directory.Delete(reports, true);
                else File.Delete(Path.Combine(reports, "SSP_form.rpt"));
            }
        }

        private static string NewName(string prefix)
        {
            // Ten hex digits of a fresh GUID, for example "WP 3f2a9c01be", make the name unique
            // among rows left by earlier runs.
            return prefix + " " + Guid.NewGuid().ToString("N").Substring(0, 10);
        }

        [Fact]
        public void Start_WithoutValidLicence_ShowsRefusalAndNoMainWindow()
        {
            // An application domain of its own: the Application.Exit of the refusal leaves a quit
            // message that would end the next dialog of another test.
            AppDomain domain = AppDomain.CreateDomain("Start", null, AppDomain.CurrentDomain.SetupInformation);
            // DoCallBack runs StartProgram inside the new domain and returns when Main returns.
            // The values StartProgram stored with SetData are read back here with GetData.
            domain.DoCallBack(StartProgram);
            Assert.Equal("Aplikasi tidak bisa dijalankan, silahkan hubungi administrator", domain.GetData("shown"));
            // mainWindow comes back boxed, so it is compared with false as an object. It stays
            // null, and fails this check, when no form was caught.
            Assert.Equal(false, domain.GetData("mainWindow"));
        }

        /// <summary>Runs Program.Main, noting the message box it shows and whether frmMain opened.</summary>
        private static void StartProgram()
        {
            // Armed before Main starts, so the first visible form, the refusal box, is caught
            // while it runs its modal loop.
            WhenShown<Form>(box =>
            {
                // Checked while the box is still open.
                AppDomain.CurrentDomain.SetData("mainWindow", Application.OpenForms.OfType<frmMain>().Any());
                // Mono's message box keeps its text in this field.
                AppDomain.CurrentDomain.SetData("shown", box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic)?.GetValue(box));
            });
            // Main is found by name as a non-public static method of the program's assembly.
            // Invoking it with null arguments fits only a Main without parameters.
            typeof(frmMain).Assembly.GetType("APPBASE.Program").GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, null);
        }

        [Fact]
        public void Taxpayer_CreatedFoundEditedAndDeleted()
        {
            string name = NewName("WP");
            // The form is shown non-modally, so Show returns and the test fills and saves it on
            // its own thread. After cmdSave, RUID must be set.
            using (frmWp_detail detail = new frmWp_detail { IS_NEW = true })
            {
                detail.Show();
                Find<TextBox>(detail, "NAMA_WP").Text = name;
                Find<TextBox>(detail, "NPWP").Text = "012345678901000";
                Find<TextBox>(detail, "KOTA_WP").Text = "Bandung";
                Click(detail, "cmdSave");
                Assert.NotNull(detail.RUID);
            }

            using (frmWp_list list = new frmWp_list())
            {
                list.Show();
                DataGridView grid = Search(list, name);
                // Exactly one row must match the unique name, and its NAMA_WP cell must hold the
                // name as saved.
                Assert.Equal(name, Assert.Single(grid.Rows.Cast<DataGridViewRow>()).Cells["NAMA_WP"].Value);

                // "Ubah" opens the row in the detail form; the new name is saved there.
                WhenShown<frmWp_detail>(detail =>
                {
                    Find<TextBox>(detail, "NAMA_WP").Text = name + " X";
                    Click(detail, "cmdSave");
                });
                // cmdDetail opens the row in the detail form modally. The handler armed just above
                // renames the record and saves it, and WhenShown then closes the form.
                Click(list, "cmdDetail");
                // Searched again so the grid reflects the rename.
                grid = Search(list, name);
                Assert.Equal(name + " X", Assert.Single(grid.Rows.Cast<DataGridViewRow>()).Cells["NAMA_WP"].Value);
                // The value in column 1 of the single row is passed to WpDS.getData. KOTA_WP was
                // not touched by the edit, so it must have kept its value.
                Assert.Equal("Bandung", new WpDS().getData((string)grid[1, 0].Value).KOTA_WP);

                // Delete runs while the reopened detail dialog is showing; the search afterwards
                // must find no row.
                WhenShown<frmWp_detail>(detail => detail.Delete());
                Click(list, "cmdDetail");
                Assert.Empty(Search(list, name).Rows);
            }
        }

        [Fact]
        public void Slip_SavedWithTaxpayerAccountAndAmountInWords()
        {
            string name = NewName("WP");
            // The taxpayer is created directly through WpCRUD, without its form.
            new WpCRUD().Create(new Wp_DetailVM { NAMA_WP = name, NPWP = "098765432109000" });
            // Six digits from 100000 to 999999, since the upper bound of Next is exclusive.
            string account = new Random().Next(100000, 999999).ToString();
            // A new account code, entered through the list of account codes.
            using (frmAkun_list accounts = new frmAkun_list())
            {
                accounts.Show();
                WhenShown<frmAkun_detail>(detail =>
                {
                    Find<TextBox>(detail, "KODE_AKUN").Text = account;
                    Find<TextBox>(detail, "KODE_SETORAN").Text = "100";
                    Find<RichTextBox>(detail, "KETERANGAN").Text = "Masa PPh Pasal 21";
                    Click(detail, "cmdSave");
                });
                // cmdNew opens the empty account detail form modally, and the handler armed just
                // before fills and saves it.
                Click(accounts, "cmdNew");
            }

            using (frmSsp_detail slip = new frmSsp_detail { IS_NEW = true })
            {
                slip.Show();
                // Taxpayer and account are picked in the look-up lists.
                WhenShown<frmWp_list>(list => { Search(list, name); Click(list, "cmdSelect"); });
                Click(slip, "cmdLookup_WP");
                WhenShown<frmAkun_list>(list => { Search(list, account); Click(list, "cmdSelect"); });
                Click(slip, "cmdLookup_AKUN");
                // Index 2 is the third entry; the stored MASAPAJAK of 3 checked below is the index
                // plus one.
                Find<ComboBox>(slip, "MASAPAJAK").SelectedIndex = 2;
                Find<TextBox>(slip, "TEMPAT").Text = "Bandung";
                TextBox amount = Find<TextBox>(slip, "JMLPEMBAYARAN");
                amount.Text = "21511318.5";
                // Leaving the amount field spells the amount out.
                slip.ActiveControl = amount;
                // Setting ActiveControl to the amount and then to another box moves focus off the
                // amount, so its leave handling runs without a user pressing Tab.
                slip.ActiveControl = Find<TextBox>(slip, "TEMPAT");
                Click(slip, "cmdSave");

                // Read back through SspDS by the RUID the save set, so the checks see what was
                // stored rather than what the form shows.
                Ssp_DetailVM saved = new SspDS().getData(slip.RUID);
                Assert.Equal("dua puluh satu juta lima ratus sebelas ribu tiga ratus delapan belas koma lima", saved.TERBILANG);
                Assert.Equal(21511318.5m, saved.JMLPEMBAYARAN);
                Assert.Equal(3, saved.MASAPAJAK);
                Assert.Equal(name, saved.NAMA_WP);
                Assert.Equal(account, saved.KODE_AKUN);
                Assert.Equal("Masa PPh Pasal 21", saved.KETERANGAN);
                // The box now shows the amount with thousands separators and two decimals:
                // 21511318.5 becomes 21,511,318.50.
                Assert.Equal("21,511,318.50", amount.Text);
            }
        }

        [Fact]
        public void Slip_OpenedFromListAndPreviewedWithItsData()
        {
            string name = NewName("WP");
            // The slip is inserted directly with SspCRUD, with the fields the report prints, so
            // only the list, detail and preview forms are driven.
            new SspCRUD().Create(new Ssp_DetailVM
            {
                NAMA_WP = name, NPWP = "011122233344000", KODE_AKUN = "411121", KODE_SETORAN = "100",
                JMLPEMBAYARAN = 250000m, TERBILANG = "dua ratus lima puluh ribu", MASAPAJAK = 4, TAHUNPAJAK = 2025,
                TANGGAL = new DateTime(2025, 5, 10), TEMPAT = "Jakarta", CURRENCY_RUID = "IDR"
            });
            // Set inside the preview's handler and read only after both dialogs have closed and
            // the report file has been cleaned up.
            string shown = null;
            WithReportFile(() =>
            {
                using (frmSsp_list list = new frmSsp_list())
                {
                    list.Show();
                    Search(list, name);
                    // The handlers nest: the detail form's handler arms the preview's handler
                    // before clicking cmdPrintPreview, so the preview is caught inside the detail
                    // dialog's modal loop.
                    WhenShown<frmSsp_detail>(slip =>
                    {
                        // The rendered text is read from the first child control of the report
                        // viewer.
                        WhenShown<frmPrintPreview>(preview => shown = preview.crystalReportViewer1.Controls[0].Text);
                        Click(slip, "cmdPrintPreview");
                    });
                    Click(list, "cmdDetail");
                }
            });
            // The labels are padded to a fixed width, so the spaces are part of the expected text.
            Assert.Contains("Nama WP             : " + name, shown);
            Assert.Contains("Terbilang           : dua ratus lima puluh ribu", shown);
            Assert.Contains("Masa Pajak          : 4", shown);
            // The date prints as day/month/year: 10 May 2025 gives 10/05/2025.
            Assert.Contains("Jakarta, 10/05/2025", shown);
        }

        [Fact]
        public void Slip_NextOnTheLastSlipKeepsItForThePreview()
        {
            string name = NewName("WP");
            // Created so that the slip reached by cmdLast bears this name.
            new SspCRUD().Create(new Ssp_DetailVM { NAMA_WP = name, NPWP = "011122233344000" });
            string shown = null;
            WithReportFile(() =>
            {
                using (frmSsp_detail slip = new frmSsp_detail { IS_NEW = true })
                {
                    slip.Show();
                    Click(slip, "cmdLast");
                    // Next, pressed on the last slip, must leave that slip loaded; the preview
                    // then shows it.
                    Click(slip, "cmdNext");
                    WhenShown<frmPrintPreview>(preview => shown = preview.crystalReportViewer1.Controls[0].Text);
                    Click(slip, "cmdPrintPreview");
                }
            });
            Assert.Contains("Nama WP             : " + name, shown);
        }

        [Fact]
        public void Slip_PrintWithoutItsReportFileSaysWhy()
        {
            string shown = null;
            // WhenShown<Form> would match the visible slip itself, so this timer picks the box by
            // its runtime type name instead.
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.GetType().Name == "MessageBoxForm");
                if (box == null) return;
                timer.Stop();
                // Unlike StartProgram, this cast and GetValue throw if the field is missing,
                // rather than yielding null.
                shown = (string)box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(box);
                box.Close();
            };
            using (frmSsp_detail slip = new frmSsp_detail { IS_NEW = true })
            {
                slip.Show();
                timer.Start();
                // Clicked without WithReportFile, so no report file is copied beside the
                // executable. The message box this opens blocks the call until the timer closes
                // it.
                Click(slip, "cmdPrint");
                timer.Dispose();
            }
            // The message must name the report file it could not use.
            Assert.Contains("SSP_form.rpt", shown);
        }
    }
}
