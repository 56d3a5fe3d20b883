/*
 * A plain holder that repeats the Akun columns and adds RSEQNO, RUID and SEARCH_VALUE. It has no
 * table mapping and no validation attributes.
 */
namespace APPBASE.Models
{
    using System.ComponentModel.DataAnnotations;

    public class Akun_ListVM
    {
        public int? RSEQNO { get; set; }

        public string RUID { get; set; }

        public string DTA_STS { get; set; }

        public string KODE_AKUN { get; set; }

        public string AKUN_PAJAK { get; set; }

        public string KODE_SETORAN { get; set; }

        public string JENIS_SETORAN { get; set; }

        public string KETERANGAN { get; set; }

        public string SEARCH_VALUE { get; set; }
    }
}
