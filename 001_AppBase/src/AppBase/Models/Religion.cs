/*
 * Entity for table MST01LOV_RLGN: a value id, a name and two nullable sequence numbers, plus the
 * CRUD key and audit columns.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;

namespace APPBASE.Models
{
    [Table("MST01LOV_RLGN")]

    public class Religion : CRUD
    {
        public string DTA_STS { get; set; }
        public Nullable<int> LOV_SEQ1 { get; set; }
        public Nullable<int> LOV_SEQ2 { get; set; }
        public string LOV_ID { get; set; }
        public string LOV_NM { get; set; }
    }
}
