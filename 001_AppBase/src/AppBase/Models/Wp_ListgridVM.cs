/*
 * Narrow payer row holding only the record columns, SEARCH_VALUE, name, NPWP and the two phone
 * parts, with the same names as in Wp_DetailVM.
 */
using System;
using System.ComponentModel.DataAnnotations;


namespace APPBASE.Models
{
    public class Wp_ListgridVM
    {
        #region base kolom
        public Nullable<int> RSEQNO { get; set; }
        public string RUID { get; set; }
        public string DTA_STS { get; set; }
        public string SEARCH_VALUE { get; set; }
        #endregion

        #region  custom fields ---
        public string NAMA_WP { get; set; }
        public string NPWP { get; set; }
        public string KODETELEPON_WP { get; set; }
        public string TELP_WP { get; set; }
        #endregion
    }
}
