/*
 * Maps rows of the MST01LOV_CNTRY table to an entity holding two status strings, two optional
 * sequence numbers and an id–name pair.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace APPBASE.Models
{
    [Table("MST01LOV_CNTRY")]
    public class Country :CRUD
    {


        public string DTA_STS { get; set; }

        public string BP_STS { get; set; }


        public Nullable<int> LOV_SEQ1 { get; set; }


        public Nullable<int> LOV_SEQ2 { get; set; }

        public string LOV_ID { get; set; }

        public string LOV_NM { get; set; }


    }
}
