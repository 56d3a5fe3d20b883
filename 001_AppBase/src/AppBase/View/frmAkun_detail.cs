/*
 * Detail form for Akun records. It fills the base form's hooks using five text fields, AkunCRUD
 * for writes and AkunDS for reads. oVM carries one record between screen and storage: setVM builds
 * it from the fields before a save, and setFieldmaping copies it back onto the fields and RUID.
 * The browse hooks fetch the first record, the last record, or the one with RSEQNO one lower or
 * higher. When a record is found they move RSEQNO and RUID to it.
 */
using System;
using System.Windows.Forms;

namespace APPBASE.View
{
    public partial class frmAkun_detail : APPBASE.View.frmBaseDETAIL
    {
        APPBASE.Models.Akun_DetailVM oVM;
        APPBASE.Models.AkunCRUD oCRUD = new APPBASE.Models.AkunCRUD();
        APPBASE.Models.AkunDS oDS = new APPBASE.Models.AkunDS();

        public frmAkun_detail()
        {
            InitializeComponent();
        }

        public override void New()
        {
            // Only oVM and the fields are cleared; RSEQNO and RUID keep the last record's values.
            oVM = null;
            this.KODE_AKUN.Text = "";
            this.AKUN_PAJAK.Text = "";
            this.KODE_SETORAN.Text = "";
            this.JENIS_SETORAN.Text = "";
            this.KETERANGAN.Text = "";
        }

        public override void Create()
        {
            oCRUD.Create(oVM);
            // The stored row's keys are taken over so viewData can reload it by RUID and show it
            // as saved.
            RSEQNO = oCRUD.RSEQNO;
            RUID = oCRUD.RUID;
            viewData();
        }

        public override void Update()
        {
            oCRUD.Update(oVM);
        }

        public override void Delete()
        {
            // Removes the record whose RUID the form currently holds.
            oCRUD.Delete(RUID);
        }

        public override void setVM()
        {
            oVM = new APPBASE.Models.Akun_DetailVM();
            // RUID comes from the form, so an Update addresses the stored row being shown.
            oVM.RUID = RUID;
            oVM.KODE_AKUN = this.KODE_AKUN.Text;
            oVM.AKUN_PAJAK = this.AKUN_PAJAK.Text;
            oVM.KODE_SETORAN = this.KODE_SETORAN.Text;
            oVM.JENIS_SETORAN = this.JENIS_SETORAN.Text;
            oVM.KETERANGAN = this.KETERANGAN.Text;
        }

        public override void setFieldmaping()
        {
            // oVM must not be null here; the browse hooks call this only after checking.
            RUID = oVM.RUID;
            this.KODE_AKUN.Text = oVM.KODE_AKUN;
            this.AKUN_PAJAK.Text = oVM.AKUN_PAJAK;
            this.KODE_SETORAN.Text = oVM.KODE_SETORAN;
            this.JENIS_SETORAN.Text = oVM.JENIS_SETORAN;
            this.KETERANGAN.Text = oVM.KETERANGAN;
        }

        public override void viewData()
        {
            oVM = oDS.getData(RUID);
            setFieldmaping();
        }

        public override void First()
        {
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
            // Steps back only from 2 upward: at RSEQNO 5 it asks for 4, while at 1 or with no
            // number it does nothing.
            if (RSEQNO > 1 && RSEQNO != null)
            {
                oVM = oDS.getData(RSEQNO - 1);
                // If no record has the lower number, the form keeps the record it shows.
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
            // From RSEQNO 5 it asks for 6; when nothing comes back, as past the last record, the
            // form stays put.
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
