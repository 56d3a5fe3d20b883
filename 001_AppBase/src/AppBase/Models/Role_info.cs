/*
 * Holds a role row read through Entity Framework, keyed by RUID and linked to its module by
 * MDLE_RUID. Role_LookupVM carries the same role fields without the module link.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace APPBASE.Models
{
    /// <summary>
    /// Role of a module, read by RoleDS (reached from no form).
    /// </summary>
    public class Role_info
    {
        public string MDLE_RUID { get; set; }
        public Nullable<int> RSEQNO { get; set; }
        /// <summary>
        /// Key makes RUID, not RSEQNO, the key that Entity Framework tracks and uses for Find.
        /// </summary>
        [Key]
        public string RUID { get; set; }
        public string ROLE_ID { get; set; }
        public string ROLE_CAPTION { get; set; }
        public string ROLE_LANG_ID { get; set; }
    }

    public class Role_LookupVM
    {
        public Nullable<int> RSEQNO { get; set; }
        public string RUID { get; set; }
        public string ROLE_ID { get; set; }
        public string ROLE_CAPTION { get; set; }
        public string ROLE_LANG_ID { get; set; }
    }

    public class Userrolemenu_ListVM
    {
    }
}
