/*
 * Holds one mapped read type and four SSP view models. Wp_info maps to the database view
 * VWSSP01WP_INFO, keyed by RUID. The view models use the same column names as Wp_info and Akun, so
 * a joined row can be copied into one flat object by matching names. Ssp_ListVM and Ssp_DetailVM
 * have identical members. Ssp_ReportVM makes five of them non-nullable, and Ssp_ListgridVM keeps a
 * subset. Only Wp_info carries a table mapping.
 */
namespace APPBASE.Models
{
    using System;
    using System.Data.Entity;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    
    /// <summary>
    /// Wp_info has no base class, unlike Akun and City. So every column it exposes, including the
    /// ADTRL_ ones, RSEQNO and RUID, is declared here.
    /// </summary>
    [Table("VWSSP01WP_INFO")]
    public class Wp_info
    {
        public string ADTRL_WKS { get; set; }

        public string ADTRL_IP { get; set; }

        public string ADTRL_USR { get; set; }
        
        public string ADTRL_PRG { get; set; }

        public Nullable<DateTime> ADTRL_DT { get; set; }

        public int? RSEQNO { get; set; }

        /// <summary>
        /// Entity Framework only infers a key by convention from a property named Id or Wp_infoId.
        /// Without this attribute, building the model would fail for lack of a key.
        /// </summary>
        [Key]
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

        /// <summary>
        /// This property has no [NotMapped], so Entity Framework maps it like every other property.
        /// The view therefore has to supply a column of this name for queries to succeed.
        /// </summary>
        public string SEARCH_VALUE { get; set; }
    }

    /// <summary>
    /// First come the SSP columns (WP_RUID and AKUN_RUID link to the other records), then copies of
    /// the Wp_info and Akun columns. Every value-type property is nullable, so a missing value
    /// stays null instead of becoming 0.
    /// </summary>
    public class Ssp_ListVM
    {
        public int? RSEQNO { get; set; }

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
        /// The amount is decimal?, not double, so copying it from a decimal column loses no
        /// precision.
        /// </summary>
        public decimal? JMLPEMBAYARAN { get; set; }

        public string TERBILANG { get; set; }

        public int? MASAPAJAK { get; set; }

        public int? TAHUNPAJAK { get; set; }

        public DateTime? TANGGAL { get; set; }

        public string TANDATANGAN { get; set; }

        public string TEMPAT { get; set; }

        public string KETETAPAN { get; set; }

        public string NAMAPEMBAYAR { get; set; }

        public string NPWPPEMBAYAR { get; set; }

        public string AKUNPAJAK { get; set; }

        public string PEMBAYARANLAIN { get; set; }

        /// <summary>
        /// From here down, the property names and types match Wp_info and Akun exactly. Name-based
        /// copying from those types needs no per-field mapping.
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

        public string KODE_AKUN { get; set; }

        public string AKUN_PAJAK { get; set; }

        public string KODE_SETORAN { get; set; }

        public string JENIS_SETORAN { get; set; }

        public string KETERANGAN { get; set; }

        public string SEARCH_VALUE { get; set; }
    }

    /// <summary>
    /// Same properties and types as Ssp_ListVM, but declared as a separate class. Adding a column
    /// to one does not add it to the other, so both must be edited together.
    /// </summary>
    public class Ssp_DetailVM
    {
        public int? RSEQNO { get; set; }

        public string RUID { get; set; }

        public string DTA_STS { get; set; }

        public string WP_RUID { get; set; }

        public string AKUN_RUID { get; set; }

        public string ID_SSP { get; set; }

        public string CURRENCY_RUID { get; set; }

        public string CURRENCY_ID { get; set; }

        public string CURRENCY_NM { get; set; }

        public string CURRENCY_SYM { get; set; }

        public decimal? JMLPEMBAYARAN { get; set; }

        public string TERBILANG { get; set; }

        public int? MASAPAJAK { get; set; }

        public int? TAHUNPAJAK { get; set; }

        public DateTime? TANGGAL { get; set; }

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

        public string SEARCH_VALUE { get; set; }
    }

    /// <summary>
    /// RSEQNO, JMLPEMBAYARAN, MASAPAJAK, TAHUNPAJAK and TANGGAL are not nullable here. A null
    /// source value must be replaced before it can be assigned. An unset instance reads 0, 0m or
    /// DateTime.MinValue rather than null.
    /// </summary>
    public class Ssp_ReportVM
    {
        public int RSEQNO { get; set; }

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
        /// Assigning a null decimal? to this property directly throws InvalidOperationException.
        /// Callers need a default, for example ?? 0m.
        /// </summary>
        public decimal JMLPEMBAYARAN { get; set; }

        public string TERBILANG { get; set; }

        public int MASAPAJAK { get; set; }

        public int TAHUNPAJAK { get; set; }

        /// <summary>
        /// An unset value is DateTime.MinValue, not null, so a blank date shows up as that minimum
        /// value.
        /// </summary>
        public DateTime TANGGAL { get; set; }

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

        public string SEARCH_VALUE { get; set; }
    }

    /// <summary>
    /// A trimmed subset of Ssp_ListVM with the same nullable types. It drops the RUID links,
    /// ID_SSP, payment text and address fields, and keeps dates, names, currency, amount and
    /// account codes.
    /// </summary>
    public class Ssp_ListgridVM
    {
        public int? RSEQNO { get; set; }

        public string RUID { get; set; }

        public string DTA_STS { get; set; }

        public string SEARCH_VALUE { get; set; }

        public DateTime? TANGGAL { get; set; }

        public int? MASAPAJAK { get; set; }

        public int? TAHUNPAJAK { get; set; }

        public string NAMA_WP { get; set; }

        public string NPWP { get; set; }

        public string CURRENCY_RUID { get; set; }

        public string CURRENCY_ID { get; set; }

        public string CURRENCY_NM { get; set; }

        public string CURRENCY_SYM { get; set; }

        /// <summary>
        /// This stays nullable, as in the list and detail models, so no default is needed when the
        /// source is null.
        /// </summary>
        public decimal? JMLPEMBAYARAN { get; set; }

        public string KODE_AKUN { get; set; }

        public string AKUN_PAJAK { get; set; }

        public string KODE_SETORAN { get; set; }

        public string JENIS_SETORAN { get; set; }
    }
}
