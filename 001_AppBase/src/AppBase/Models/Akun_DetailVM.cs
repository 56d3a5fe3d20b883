/*
 * View model with no logic: a nullable RSEQNO, the RUID string, the account and deposit code text
 * fields, and SEARCH_VALUE.
 */
using System;

namespace APPBASE.Models
{
    public class Akun_DetailVM
    {
        public Nullable<int> RSEQNO { get; set; }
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
