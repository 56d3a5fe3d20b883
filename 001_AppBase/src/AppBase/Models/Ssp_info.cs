/*
 * Read-only style model mapped to VWSSP01SSP_INFO that carries one SSP record in a single flat
 * row. The first group of columns comes from the SSP side. The BASE_ group repeats the taxpayer,
 * object and account fields from the comparison source. SEARCH_VALUE is an extra item. Unlike
 * Jobttl, it doesn't derive from CRUD, so the ADTRL_ audit columns are declared here directly.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;

namespace APPBASE.Models
{
    [TableAttribute("VWSSP01SSP_INFO")]
    public class Ssp_info 
    {
        //-----ref pada table SSP 
        public string ADTRL_WKS { get; set; }
        public string ADTRL_IP { get; set; }
        public string ADTRL_USR { get; set; }
        public string ADTRL_PRG { get; set; }
        /// <summary>
        /// The date and numeric columns are Nullable so rows with NULL in those columns still
        /// materialise instead of failing on conversion.
        /// </summary>
        public Nullable<DateTime> ADTRL_DT { get; set; }
        public Nullable<int> RSEQNO { get; set; }
        /// <summary>
        /// [Key] is required because no property matches Entity Framework's Id naming convention.
        /// Each RUID must be unique in the view, or tracked rows with the same key will collide.
        /// </summary>
        [Key]
        public string RUID { get; set; }
        public string DTA_STS { get; set; }
        public string WP_RUID { get; set; }
        public string AKUN_RUID { get; set; }
        public string ID_SSP { get; set; }
        public string CURRENCY_RUID { get; set; }
        public string CURRENCY_ID { get; set; }
        public string CURRENCY_NM { get; set; }
        public string CURRENCY_SYM { get; set; }
        /// <summary>
        /// decimal keeps the payment amount exact, with no binary rounding as double would have.
        /// </summary>
        public Nullable<decimal> JMLPEMBAYARAN { get; set; }
        public string TERBILANG { get; set; }
        public Nullable<int> MASAPAJAK { get; set; }
        public Nullable<int> TAHUNPAJAK { get; set; }
        public Nullable<DateTime> TANGGAL { get; set; }
        public string TANDATANGAN { get; set; }
        public string TEMPAT { get; set; }
        public string KETETAPAN { get; set; }
        public string NAMAPEMBAYAR { get; set; }
        public string NPWPPEMBAYAR { get; set; }
        public string AKUNPAJAK { get; set; }
        public string PEMBAYARANLAIN { get; set; }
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
        public string KODE_AKUN { get; set; }
        public string AKUN_PAJAK { get; set; }
        public string KODE_SETORAN { get; set; }
        public string JENIS_SETORAN { get; set; }
        public string KETERANGAN { get; set; }

        //---- dari table BANDING SSP
        public string BASE_ID_WP { get; set; }
        /// <summary>
        /// The BASE_ prefix lets this second set share one row with the same-named fields above
        /// without clashing.
        /// </summary>
        public string BASE_NAMA_WP { get; set; }
        public string BASE_NPWP { get; set; }
        public string BASE_ALAMAT_WP { get; set; }
        public string BASE_KOTA_WP { get; set; }
        public string BASE_KODEPOS_WP { get; set; }
        public string BASE_TELP_WP { get; set; }
        public string BASE_TTD_WP { get; set; }
        public string BASE_JABATAN_WP { get; set; }
        public string BASE_KODETELEPON_WP { get; set; }
        public string BASE_KODEFAX_WP { get; set; }
        public string BASE_FAX_WP { get; set; }
        public string BASE_NAMA_OP { get; set; }
        public string BASE_ALAMAT_OP { get; set; }
        public string BASE_KODE_AKUN { get; set; }
        public string BASE_AKUN_PAJAK { get; set; }
        public string BASE_KODE_SETORAN { get; set; }
        public string BASE_JENIS_SETORAN { get; set; }
        public string BASE_KETERANGAN { get; set; }
        //aditional items
        public string SEARCH_VALUE { get; set; }

    }
}
