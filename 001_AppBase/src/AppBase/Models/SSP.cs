/*
 * Entity for the SSP01SSP table: one record with account and deposit codes, payer and object
 * details stored as text, an amount, a tax period and year, a date and signing fields. The shared
 * CRUD key and audit columns come from the base class.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;

namespace APPBASE.Models
{
    [Table("SSP01SSP")]
    public class Ssp : CRUD
    {
        public string DTA_STS { get; set; }
        /// <summary>
        /// WP_RUID, AKUN_RUID and CURRENCY_RUID are plain strings with no foreign-key attribute, so
        /// nothing in this class ties them to another table.
        /// </summary>
        public string WP_RUID { get; set; }
        public string AKUN_RUID { get; set; }
        public string ID_SSP { get; set; }
        public string KODE_AKUN { get; set; }
        public string AKUN_PAJAK { get; set; }
        public string KODE_SETORAN { get; set; }
        public string JENIS_SETORAN { get; set; }
        public string KETERANGAN { get; set; }
        /// <summary>
        /// The fields from ID_WP to ALAMAT_OP share their names with Wp_DetailVM. They are stored
        /// on this record alongside WP_RUID.
        /// </summary>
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
        /// A nullable decimal, so a row can be saved with no amount and readers must handle null.
        /// </summary>
        public Nullable<decimal> JMLPEMBAYARAN { get; set; }
        public string TERBILANG { get; set; }
        /// <summary>
        /// Period and year are nullable ints, unlike the text fields around them.
        /// </summary>
        public Nullable<int> MASAPAJAK { get; set; }
        public Nullable<int> TAHUNPAJAK { get; set; }
        public Nullable<System.DateTime> TANGGAL { get; set; }
        public string TANDATANGAN { get; set; }
        public string TEMPAT { get; set; }
        public string KETETAPAN { get; set; }
        public string NAMAPEMBAYAR { get; set; }
        public string NPWPPEMBAYAR { get; set; }
        public string AKUNPAJAK { get; set; }
        public string PEMBAYARANLAIN { get; set; }
        public string CURRENCY_RUID { get; set; }
    }
}
