/*
 * Maps the taxpayer entity onto table SSP01WP through the Table attribute. Each property shown
 * maps to the column of the same name, and every column is held as text. The class inherits from
 * CRUD, whose shared fields it receives.
 */
using System.ComponentModel.DataAnnotations.Schema;

namespace APPBASE.Models
{
    /// <summary>
    /// Taxpayer (wajib pajak) stored in SSP01WP; VWSSP01WP_INFO reads it with its SEARCH_VALUE.
    /// </summary>
    [Table("SSP01WP")]
    public class Wp : CRUD
    {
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
    }
}
