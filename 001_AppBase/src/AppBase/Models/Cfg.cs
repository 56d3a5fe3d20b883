using System;
using System.ComponentModel.DataAnnotations;

namespace APPBASE.Models
{
    /// <summary>
    /// Configuration record written by CfgCRUD (reached from no form).
    /// </summary>
    public class Cfg : CRUD
    {
        public string DTA_STS { get; set; }
        public Nullable<int> ID_WP { get; set; }
        public Nullable<int> ID_SSP { get; set; }
    }

    /// <summary>
    /// Configuration record read by CfgDS (reached from no form).
    /// </summary>
    public class Cfg_info
    {
        public Nullable<int> RSEQNO { get; set; }
        [Key]
        public string RUID { get; set; }
        public string DTA_STS { get; set; }
        public Nullable<int> ID_WP { get; set; }
        public Nullable<int> ID_SSP { get; set; }
    }
}
