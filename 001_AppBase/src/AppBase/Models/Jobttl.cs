/*
 * Entity mapped to the MST01LOV_JOBTTL table. It takes its shared members from CRUD and adds two
 * status strings, two nullable sequence numbers and an ID and name pair.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace APPBASE.Models
{
    [TableAttribute("MST01LOV_JOBTTL")]
    public class Jobttl : CRUD
    {
        public string DTA_STS { get; set; }
        public string BP_STS { get; set; }
        public Nullable<int> LOV_SEQ1 { get; set; }
        public Nullable<int> LOV_SEQ2 { get; set; }
        public string LOV_ID { get; set; }
        public string LOV_NM { get; set; }
    }
}
