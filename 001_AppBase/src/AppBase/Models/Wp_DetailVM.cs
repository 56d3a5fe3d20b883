/*
 * Carries one payer record between frmWp_detail and WpCRUD/WpDS. setVM fills it from the text
 * boxes and setFieldmaping writes it back. First, Next, Previous and Last read RSEQNO and RUID
 * from it to move through records.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using APPBASE.Helpers;

namespace APPBASE.Models
{
    public class Wp_DetailVM
    {
        #region BASE FIELDS
        public Nullable<int> RSEQNO { get; set; }

        public string RUID { get; set; }
        public string DTA_STS { get; set; }
        #endregion

        #region CUSTOM FIELDS
        public string ID_WP { get; set; }
        public string NAMA_WP { get; set; }
        public string NPWP { get; set; }
        public string ALAMAT_WP { get; set; }
        public string KOTA_WP { get; set; }
        public string KODEPOS_WP { get; set; }
        public string TELP_WP { get; set; }
        public string TTD_WP { get; set; }
        public string JABATAN_WP { get; set; }
        public string KODETELEPON_WP { get; set; }
        public string KODEFAX_WP { get; set; }
        public string FAX_WP { get; set; }
        public string NAMA_OP { get; set; }
        public string ALAMAT_OP { get; set; }
        /// <summary>
        /// frmWp_detail has no text box for SEARCH_VALUE, and setVM never sets it.
        /// </summary>
        public string SEARCH_VALUE { get; set; }
        #endregion
}
}
