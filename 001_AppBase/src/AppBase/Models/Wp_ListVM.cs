/*
 * Flat payer row with the same fields as Wp_DetailVM: the RSEQNO, RUID and DTA_STS record columns,
 * the payer and object fields, and SEARCH_VALUE. Because the names match, a name-based mapper such
 * as the AutoMapper calls in DepartmentCRUD can copy between the two.
 */
using System;
using System.ComponentModel.DataAnnotations;


namespace APPBASE.Models
{
    public class Wp_ListVM
    {
        public Nullable<int> RSEQNO { get; set; }
        public string RUID { get; set; }
        public string DTA_STS { get; set; }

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
        public string SEARCH_VALUE { get; set; }

    }
}
