/*
 * Detail form for one SSP record. The user picks a taxpayer and an account through modal lookup
 * lists, whose details fill the read-only fields on the two tabs, and types the payment amount,
 * which is spelled out in words when the field loses focus. setVM builds oVM from the controls
 * plus the cached oVM_wp and oVM_akun; setFieldmaping copies it back to the controls. Create,
 * Update and Delete go through SspCRUD, while reading, navigation by RSEQNO and the Crystal
 * Reports print and preview use oVM.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using APPBASE.Models;
using APPBASE.Helpers;

using CrystalDecisions.CrystalReports.Engine;
using System.IO;


namespace APPBASE.View
{
    public partial class frmSsp_detail : frmBaseDETAIL
    {
        /// <summary>
        /// Last parsed payment amount handed to hlpTerbilang; starts at 0 and changes only when the
        /// amount box holds text.
        /// </summary>
        Decimal? nPEMBAYARAN = 0;

        /// <summary>
        /// Performs the writes; after Create it exposes the new record's RSEQNO and RUID.
        /// </summary>
        SspCRUD oCRUD = new SspCRUD();

        SspDS oDS = new SspDS();
        /// <summary>
        /// Record currently shown or being saved; null after New until setVM or a load fills it.
        /// </summary>
        Ssp_DetailVM oVM;

        WpDS oDS_wp = new WpDS();
        string _WP_RUID = null;
        /// <summary>
        /// Key of the chosen taxpayer, set by the lookup or by setFieldmaping, and copied into oVM
        /// by setVM.
        /// </summary>
        public string WP_RUID
        {
            set { this._WP_RUID = value; }
            get { return this._WP_RUID; }
        }
        /// <summary>
        /// Full taxpayer detail; setVM copies more of its fields than the tab displays.
        /// </summary>
        Wp_DetailVM oVM_wp;

        AkunDS oDS_akun = new AkunDS();
        string _AKUN_RUID = null;
        /// <summary>
        /// Key of the chosen account, handled the same way as WP_RUID.
        /// </summary>
        public string AKUN_RUID
        {
            set { this._AKUN_RUID = value; }
            get { return this._AKUN_RUID; }
        }
        Akun_DetailVM oVM_akun;

        public frmSsp_detail()
        {
            InitializeComponent();
        }

        private void textBox1_TextChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Opens the taxpayer list modally in lookup mode and reads its RUID after it closes; a
        /// null RUID leaves the displayed taxpayer fields as they were.
        /// </summary>
        private void ViewWP()
        {
            using (frmWp_list frm = new frmWp_list())
            {
                frm.AS_LOOKUP = true;
                frm.ShowDialog();
                this.WP_RUID = frm.RUID;
                if (this.WP_RUID != null)
                {
                    oVM_wp = this.oDS_wp.getData(this.WP_RUID);
                    // Switches to the taxpayer tab so the freshly filled fields are visible.
                    this.tabControl1.SelectedIndex = 0;
                    this.setFieldmaping_wp();
                }
            }
        }

        private void ViewAkun()
        {
            using (frmAkun_list frm = new frmAkun_list())
            {
                frm.AS_LOOKUP = true;
                frm.ShowDialog();
                this.AKUN_RUID = frm.RUID;
                if (this.AKUN_RUID != null)
                {
                    oVM_akun = this.oDS_akun.getData(this.AKUN_RUID);
                    // Switches to the account tab for the same reason.
                    this.tabControl1.SelectedIndex = 1;
                    this.setFieldmaping_akun();
                }
            }
        }
        /// <summary>
        /// Fills only the visible taxpayer fields; the rest of oVM_wp is used later by setVM.
        /// </summary>
        private void setFieldmaping_wp()
        {
            NPWP.Text = oVM_wp.NPWP;
            NAMA_WP.Text = oVM_wp.NAMA_WP;
            ALAMAT_WP.Text = oVM_wp.ALAMAT_WP;
            NAMA_OP.Text = oVM_wp.NAMA_OP;
            ALAMAT_OP.Text = oVM_wp.ALAMAT_OP;
        }
        private void setFieldmaping_akun()
        {
            KODE_AKUN.Text = oVM_akun.KODE_AKUN;
            KODE_SETORAN.Text = oVM_akun.KODE_SETORAN;
            KETERANGAN.Text = oVM_akun.KETERANGAN;
        }

        private void cmdLookup_WP_Click(object sender, EventArgs e)
        {
            ViewWP();
        }

        private void cmdLookup_AKUN_Click(object sender, EventArgs e)
        {
            ViewAkun();
        }

        /// <summary>
        /// Parses the amount box into nPEMBAYARAN, converts that number to words with hlpTerbilang
        /// and writes the result into the read-only TERBILANG box.
        /// </summary>
        private void setPembayaran()
        {
            this.TERBILANG.Text = "";

            if (this.JMLPEMBAYARAN.Text.Trim() != null && this.JMLPEMBAYARAN.Text.Trim() != "")
            {
                nPEMBAYARAN = hlpConvertionAndFormating.ConvertStringToDecimal(this.JMLPEMBAYARAN.Text); ;
            }

            hlpTerbilang terbilang = new hlpTerbilang(nPEMBAYARAN);
            this.TERBILANG.Text = terbilang.Hasil();
        }

        /// <summary>
        /// The words are refreshed only when focus leaves the amount box, not on every keystroke.
        /// </summary>
        private void JMLPEMBAYARAN_Leave(object sender, EventArgs e)
        {
            setPembayaran();
        }

        private void KETETAPAN_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Setting Handled drops the key, so only digits and control keys such as Backspace get
            // through.
            e.Handled = !(char.IsDigit(e.KeyChar) || char.IsControl(e.KeyChar));
        }

        /// <summary>
        /// Accepts digits, control keys and at most one '.'; with "12.5" already typed, a further
        /// '.' is dropped.
        /// </summary>
        private void JMLPEMBAYARAN_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!char.IsControl(e.KeyChar)
                                && !char.IsDigit(e.KeyChar)
                                && e.KeyChar != '.')
            {
                e.Handled = true;
            }

            // only allow one decimal point
            if (e.KeyChar == '.'
                && (sender as TextBox).Text.IndexOf('.') > -1)
            {
                e.Handled = true;
            }
        }

        #region Action
        /// <summary>
        /// Clears the view models and the text fields; ID_SSP, TAHUNPAJAK, TANGGAL and
        /// CURRENCY_RUID keep their current values.
        /// </summary>
        public override void New()
        {
            this.oVM = null;
            this.oVM_wp = null;
            this.oVM_akun = null;

            TEMPAT.Text = "";
            TANDATANGAN.Text = "";

            MASAPAJAK.Text = "";
            KETETAPAN.Text = "";
            JMLPEMBAYARAN.Text = "";
            TERBILANG.Text = "";

            NPWP.Text = "";
            NAMA_WP.Text = "";
            ALAMAT_WP.Text = "";
            NAMA_OP.Text = "";
            ALAMAT_OP.Text = "";

            KODE_AKUN.Text = "";
            KODE_SETORAN.Text = "";
            KETERANGAN.Text = "";
        }

        /// <summary>
        /// Saves oVM, which setVM must already have filled, takes the new keys from oCRUD and
        /// reloads the record so the form shows what was stored.
        /// </summary>
        public override void Create()
        {
            oCRUD.Create(oVM);
            this.RSEQNO = oCRUD.RSEQNO;
            this.RUID = oCRUD.RUID;
            this.viewData();
        }

        /// <summary>
        /// Saves oVM under its RUID, then reloads from storage.
        /// </summary>
        public override void Update()
        {
            oCRUD.Update(oVM);
            this.viewData();
        }

        public override void Delete()
        {
            // Removes the record by RUID only; the controls are not cleared here.
            oCRUD.Delete(this.RUID);
        }

        /// <summary>
        /// Loads the record by RUID, then its taxpayer and account by the keys it holds, and shows
        /// all three.
        /// </summary>
        public override void viewData()
        {
            this.oVM = this.oDS.getData(this.RUID);
            this.oVM_wp = this.oDS_wp.getData(oVM.WP_RUID);
            this.oVM_akun = this.oDS_akun.getData(oVM.AKUN_RUID);
            this.setFieldmaping();
        }




        public override void Print()
        {

            try
            {
                // ssp
                ReportDocument report = new ReportDocument();

                // The report path hangs off the executable's folder; the two Replace calls let a
                // run from the build output find the project's Reports folder, e.g.
                // ...\bin\Debug\Reports\SSP_form.rpt becomes ...\Reports\SSP_form.rpt.
                string reportPath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + @"\Reports\SSP_form.rpt";
                reportPath = reportPath.Replace(@"bin\Debug\", "");
                reportPath = reportPath.Replace(@"bin\Release\", "");

                report.Load(reportPath);

                Ssp_ReportVM oReportVM = new Ssp_ReportVM();
                // The map is declared on every call and then copies the same-named properties of
                // oVM into the report model.
                AutoMapper.Mapper.CreateMap<Ssp_DetailVM, Ssp_ReportVM>();
                oReportVM = AutoMapper.Mapper.Map<Ssp_DetailVM, Ssp_ReportVM>(this.oVM);

                // The report binds to a collection, so the single record is wrapped in a one-item
                // list, giving one page.
                List<Ssp_ReportVM> pages = new List<Ssp_ReportVM>();
                pages.Add(oReportVM);

                BindingSource bindingSource = new BindingSource();
                bindingSource.DataSource = pages;

                report.SetDataSource(bindingSource);
                report.Refresh();

                // One copy, collated, printing from page 1 to page 1.
                report.PrintToPrinter(1, true, 1, 1);

            }
            catch (Exception e)
            {
                // Any failure, such as a missing report file or printer, is shown to the user
                // rather than thrown.
                MessageBox.Show(e.Message);
            }


        }

        /// <summary>
        /// Builds the same report as Print but hands it to a modal viewer instead of the printer.
        /// </summary>
        public override void PrintPreview()
        {

            try
            {
                // ssp
                ReportDocument report = new ReportDocument();

                string reportPath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + @"\Reports\SSP_form.rpt";
                reportPath = reportPath.Replace(@"bin\Debug\", "");
                reportPath = reportPath.Replace(@"bin\Release\", "");

                report.Load(reportPath);

                Ssp_ReportVM oReportVM = new Ssp_ReportVM();
                AutoMapper.Mapper.CreateMap<Ssp_DetailVM, Ssp_ReportVM>();
                oReportVM = AutoMapper.Mapper.Map<Ssp_DetailVM, Ssp_ReportVM>(this.oVM);

                List<Ssp_ReportVM> pages = new List<Ssp_ReportVM>();
                pages.Add(oReportVM);

                BindingSource bindingSource = new BindingSource();
                bindingSource.DataSource = pages;

                report.SetDataSource(bindingSource);

                frmPrintPreview frm = new frmPrintPreview();
                frm.crystalReportViewer1.ReportSource = report;
                frm.crystalReportViewer1.Refresh();
                frm.ShowDialog();

            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
            }


        }




        #endregion

        #region Methode

        /// <summary>
        /// Builds a fresh view model from the controls and the cached taxpayer and account; oVM_wp
        /// and oVM_akun must be non-null here, or the copying below throws.
        /// </summary>
        public override void setVM()
        {
            oVM = new Ssp_DetailVM();
            oVM.RUID = this.RUID;
            oVM.WP_RUID = this.WP_RUID;
            oVM.AKUN_RUID = this.AKUN_RUID;

            oVM.ID_SSP = ID_SSP.Text;
            oVM.JMLPEMBAYARAN = hlpConvertionAndFormating.ConvertStringToDecimal(JMLPEMBAYARAN.Text);
            oVM.TERBILANG = TERBILANG.Text;

            if (MASAPAJAK.SelectedIndex >= 0)
            {
                // The combo index is 0-based and the stored month is 1-based: "Maret" at index 2
                // is stored as 3; with nothing selected MASAPAJAK stays unset.
                oVM.MASAPAJAK = MASAPAJAK.SelectedIndex + 1;
            }
            oVM.TAHUNPAJAK = hlpConvertionAndFormating.ConvertStringToInt(TAHUNPAJAK.Text);
            oVM.TANGGAL = TANGGAL.Value;
            oVM.TANDATANGAN = TANDATANGAN.Text;
            oVM.TEMPAT = TEMPAT.Text;
            oVM.KETETAPAN = KETETAPAN.Text;
            // Stores the combo's text itself, e.g. "IDR", as the currency value.
            oVM.CURRENCY_RUID = CURRENCY_RUID.Text;

            // wp
            oVM.ID_WP = oVM_wp.ID_WP;
            oVM.NAMA_WP = oVM_wp.NAMA_WP;
            oVM.NPWP = oVM_wp.NPWP;
            oVM.ALAMAT_WP = oVM_wp.ALAMAT_WP;
            oVM.KOTA_WP = oVM_wp.KOTA_WP;
            oVM.KODEPOS_WP = oVM_wp.KODEPOS_WP;
            oVM.TELP_WP = oVM_wp.TELP_WP;
            oVM.TTD_WP = oVM_wp.TTD_WP;
            oVM.JABATAN_WP = oVM_wp.JABATAN_WP;
            oVM.KODETELEPON_WP = oVM_wp.KODETELEPON_WP;
            oVM.KODEFAX_WP = oVM_wp.KODEFAX_WP;
            oVM.FAX_WP = oVM_wp.FAX_WP;
            oVM.NAMA_OP = oVM_wp.NAMA_OP;
            oVM.ALAMAT_OP = oVM_wp.ALAMAT_OP;

            // akun
            oVM.KODE_AKUN = oVM_akun.KODE_AKUN;
            oVM.AKUN_PAJAK = oVM_akun.AKUN_PAJAK;
            oVM.KODE_SETORAN = oVM_akun.KODE_SETORAN;
            oVM.JENIS_SETORAN = oVM_akun.JENIS_SETORAN;
            oVM.KETERANGAN = oVM_akun.KETERANGAN;

        }
        /// <summary>
        /// Copies oVM into the controls; each null check on a nullable value leaves that control's
        /// current value in place.
        /// </summary>
        public override void setFieldmaping()
        {
            this.RUID = oVM.RUID;

            this.WP_RUID = oVM.WP_RUID;
            this.AKUN_RUID = oVM.AKUN_RUID;


            ID_SSP.Text = oVM.ID_SSP;
            JMLPEMBAYARAN.Text = hlpConvertionAndFormating.ConvertDecimalToStringFmt(oVM.JMLPEMBAYARAN);
            TERBILANG.Text = oVM.TERBILANG;

            if (oVM.MASAPAJAK != null)
            {
                // Reverse of setVM: stored month 3 selects index 2, "Maret".
                MASAPAJAK.SelectedIndex = (Int32)oVM.MASAPAJAK - 1;
            }
            if (oVM.TAHUNPAJAK != null)
            {
                // NumericUpDown throws if the year lies outside its 1900 to 2025 range.
                TAHUNPAJAK.Value = (Decimal)oVM.TAHUNPAJAK;
            }
            if (oVM.TANGGAL != null)
            {
                TANGGAL.Value = (DateTime)oVM.TANGGAL;
            }
            TANDATANGAN.Text = oVM.TANDATANGAN;

            TEMPAT.Text = oVM.TEMPAT;
            KETETAPAN.Text = oVM.KETETAPAN;

            NAMA_WP.Text = oVM.NAMA_WP;
            NPWP.Text = oVM.NPWP;
            ALAMAT_WP.Text = oVM.ALAMAT_WP;
            NAMA_OP.Text = oVM.NAMA_OP;
            ALAMAT_OP.Text = oVM.ALAMAT_OP;

            KODE_AKUN.Text = oVM.KODE_AKUN;
            KODE_SETORAN.Text = oVM.KODE_SETORAN;
            KETERANGAN.Text = oVM.KETERANGAN;

            CURRENCY_RUID.Text = oVM.CURRENCY_RUID;

        }


        /// <summary>
        /// Loads the first record; when none exists oVM is null and the form is left untouched.
        /// </summary>
        public override void First()
        {
            this.oVM = this.oDS.getData_first();
            if (this.oVM != null)
            {
                this.RSEQNO = oVM.RSEQNO;
                this.RUID = oVM.RUID;
                this.oVM_wp = this.oDS_wp.getData(oVM.WP_RUID);
                this.oVM_akun = this.oDS_akun.getData(oVM.AKUN_RUID);
                this.setFieldmaping();
            }
        }
        /// <summary>
        /// Moves back one sequence number; at 1 or with no current record nothing happens.
        /// </summary>
        public override void Previous()
        {
            if (this.RSEQNO > 1 && this.RSEQNO != null)
            {
                this.oVM = this.oDS.getData(this.RSEQNO - 1);
                if (this.oVM != null)
                {
                    this.RSEQNO = oVM.RSEQNO;
                    this.RUID = oVM.RUID;
                    this.oVM_wp = this.oDS_wp.getData(oVM.WP_RUID);
                    this.oVM_akun = this.oDS_akun.getData(oVM.AKUN_RUID);
                    this.setFieldmaping();
                }
            }
        }
        public override void Next()
        {
            // Asks for the following sequence number; a null result at the end keeps the current
            // record and oVM.
            Ssp_DetailVM oNext = this.oDS.getData(this.RSEQNO + 1);
            if (oNext != null)
            {
                this.oVM = oNext;
                this.RSEQNO = oVM.RSEQNO;
                this.RUID = oVM.RUID;
                this.oVM_wp = this.oDS_wp.getData(oVM.WP_RUID);
                this.oVM_akun = this.oDS_akun.getData(oVM.AKUN_RUID);
                this.setFieldmaping();
            }
        }
        public override void Last()
        {
            // Loads the last record, with the same empty-result handling as First.
            this.oVM = this.oDS.getData_last();
            if (this.oVM != null)
            {
                this.RSEQNO = oVM.RSEQNO;
                this.RUID = oVM.RUID;
                this.oVM_wp = this.oDS_wp.getData(oVM.WP_RUID);
                this.oVM_akun = this.oDS_akun.getData(oVM.AKUN_RUID);
                this.setFieldmaping();
            }
        }


        #endregion
    }
}
