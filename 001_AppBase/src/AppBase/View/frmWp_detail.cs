/*
 * Detail form for one payer record. RUID and RSEQNO are inherited from frmBaseDETAIL.
 * setFieldmaping fills the text boxes from a Wp_DetailVM, and setVM reads them back into a new
 * one. Create and Update send whatever oVM holds to WpCRUD, so setVM must run before them, or they
 * send a null or stale view model. Navigation asks WpDS for a record by sequence number, or for
 * the first or last record, and copies it to the form only when one comes back.
 */
using System;
using System.Windows.Forms;

namespace APPBASE.View
{
    public partial class frmWp_detail : APPBASE.View.frmBaseDETAIL
    {
        /// <summary>
        /// Every override shares this field: setVM replaces it, viewData and navigation replace it
        /// with what WpDS returns, and New clears it.
        /// </summary>
        APPBASE.Models.Wp_DetailVM oVM;
        APPBASE.Models.WpCRUD oCRUD = new APPBASE.Models.WpCRUD();
        APPBASE.Models.WpDS oDS = new APPBASE.Models.WpDS();
        public frmWp_detail()
        {
            InitializeComponent();
        }

        private void ID_WP_TextChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// A key marked Handled never reaches the text box, so only digits and control characters
        /// such as Backspace get through.
        /// </summary>
        private void NPWP_KeyPress(object sender, KeyPressEventArgs e)
        {
            e.Handled = !(char.IsDigit(e.KeyChar) || char.IsControl(e.KeyChar));
        }

        /// <summary>
        /// Same digit-only rule as NPWP, applied to the field shown beside the "Nomor" label.
        /// </summary>
        private void NAMA_OP_KeyPress(object sender, KeyPressEventArgs e)
        {
            e.Handled = !(char.IsDigit(e.KeyChar) || char.IsControl(e.KeyChar));
        }

        /// <summary>
        /// The postal code, phone and fax handlers below apply the same digit-only filter.
        /// </summary>
        private void KODEPOS_WP_KeyPress(object sender, KeyPressEventArgs e)
        {
            e.Handled = !(char.IsDigit(e.KeyChar) || char.IsControl(e.KeyChar));
            
        }

        private void KODETELEPON_WP_KeyPress(object sender, KeyPressEventArgs e)
        {
            e.Handled = !(char.IsDigit(e.KeyChar) || char.IsControl(e.KeyChar));
        }

        private void TELP_WP_KeyPress(object sender, KeyPressEventArgs e)
        {
            e.Handled = !(char.IsDigit(e.KeyChar) || char.IsControl(e.KeyChar));
        }

        private void KODEFAX_WP_KeyPress(object sender, KeyPressEventArgs e)
        {
            e.Handled = !(char.IsDigit(e.KeyChar) || char.IsControl(e.KeyChar));
        }

        private void FAX_WP_KeyPress(object sender, KeyPressEventArgs e)
        {
            e.Handled = !(char.IsDigit(e.KeyChar) || char.IsControl(e.KeyChar));
        }
        /// <summary>
        /// Clears the visible fields and drops oVM. The hidden ID_WP box and the inherited RUID and
        /// RSEQNO keep their values.
        /// </summary>
        public override void New()
        {
            oVM = null;
            this.NAMA_WP.Text = "";
            this.NPWP.Text = "";
            this.ALAMAT_WP.Text = "";
            this.KOTA_WP.Text = "";
            this.KODEPOS_WP.Text = "";
            this.KODETELEPON_WP.Text = "";
            this.TELP_WP.Text = "";
            this.KODEFAX_WP.Text = "";
            this.FAX_WP.Text = "";
            this.NAMA_OP.Text = "";
            this.ALAMAT_OP.Text = "";
        }

        public override void Create()
        {
            // After saving, the form takes RSEQNO and RUID from oCRUD and reloads through
            // viewData, so the boxes show what WpDS returns for that RUID.
            oCRUD.Create(oVM);
            RSEQNO = oCRUD.RSEQNO;
            RUID = oCRUD.RUID;
            viewData();
        }

        public override void Update()
        {
            // Sends oVM, whose RUID setVM copied from the form, so the record updated is the one
            // on screen.
            oCRUD.Update(oVM);
        }

        public override void Delete()
        {
            // Deletes by the inherited RUID. The text boxes keep the deleted values.
            oCRUD.Delete(RUID);
        }

        public override void setVM()
        {
            // Builds a fresh view model each call, so RSEQNO, DTA_STS and SEARCH_VALUE stay null.
            // Only RUID and the text values are carried.
            oVM = new APPBASE.Models.Wp_DetailVM();
            oVM.RUID = RUID;
            oVM.ID_WP =                 this.ID_WP.Text;
            oVM.NAMA_WP =               this.NAMA_WP.Text;
            oVM.NPWP =                  this.NPWP.Text;
            oVM.ALAMAT_WP =             this.ALAMAT_WP.Text;
            oVM.KOTA_WP =               this.KOTA_WP.Text;
            oVM.KODEPOS_WP =            this.KODEPOS_WP.Text;
            oVM.TELP_WP =               this.TELP_WP.Text;
            oVM.KODETELEPON_WP =        this.KODETELEPON_WP.Text;
            oVM.KODEFAX_WP =            this.KODEFAX_WP.Text;
            oVM.FAX_WP =                this.FAX_WP.Text;
            oVM.NAMA_OP =               this.NAMA_OP.Text;
            oVM.ALAMAT_OP =             this.ALAMAT_OP.Text;
        }

        public override void setFieldmaping()
        {
             // Also sets the inherited RUID so it matches the displayed record. RSEQNO is left to
             // the callers.
             RUID =                     oVM.RUID;
             this.ID_WP.Text =           oVM.ID_WP;
             this.NAMA_WP.Text =          oVM.NAMA_WP;
             this.NPWP.Text =            oVM.NPWP;
             this.ALAMAT_WP.Text =        oVM.ALAMAT_WP;
             this.KOTA_WP.Text =          oVM.KOTA_WP;
             this.KODEPOS_WP.Text =       oVM.KODEPOS_WP;
             this.TELP_WP.Text =          oVM.TELP_WP;
             this.KODETELEPON_WP.Text =   oVM.KODETELEPON_WP;
             this.KODEFAX_WP.Text =       oVM.KODEFAX_WP;
             this.FAX_WP.Text =           oVM.FAX_WP;
             this.NAMA_OP.Text =          oVM.NAMA_OP;
            this.ALAMAT_OP.Text =         oVM.ALAMAT_OP;
            
        }

        public override void viewData()
        {
            // Unlike the navigation methods, this passes oVM to setFieldmaping without a null
            // check, so RUID has to name an existing record.
            oVM = oDS.getData(RUID);
            setFieldmaping();
        }

        public override void First()
        {
            // Each navigation method changes RSEQNO, RUID and the boxes only when WpDS returns a
            // record. On null those keep their values, but oVM is left null.
            oVM = oDS.getData_first();
            if (oVM != null)
            {
                RSEQNO = oVM.RSEQNO;
                RUID = oVM.RUID;
                setFieldmaping();
            }
        }

        public override void Previous()
        {
            // Moves only when RSEQNO is above 1; for example, RSEQNO 5 asks WpDS for 4. A null
            // RSEQNO makes the lifted comparison false, so nothing moves.
            if (RSEQNO > 1 && RSEQNO != null)
            {
                oVM = oDS.getData(RSEQNO - 1);
                if (oVM != null)
                {
                    RSEQNO = oVM.RSEQNO;
                    RUID = oVM.RUID;
                    setFieldmaping();
                }
            }
        }

        public override void Next()
        {   
            // Unlike Previous, this checks no bound: RSEQNO 5 asks WpDS for 6, and a null RSEQNO
            // gives null + 1, which is null.
            oVM = oDS.getData(RSEQNO + 1);
            if (oVM != null)
            {
                RSEQNO = oVM.RSEQNO;
                RUID = oVM.RUID;
                setFieldmaping();
            }
        }

        public override void Last()
        {
            oVM = oDS.getData_last();
            if (oVM != null)
            {
                RSEQNO = oVM.RSEQNO;
                RUID = oVM.RUID;
                setFieldmaping();
            }
        }
    }
}
