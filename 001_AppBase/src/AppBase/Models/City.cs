/*
 * Entity Framework maps this entity to MST01LOV_CITY. On top of the CRUD base it holds status
 * strings, two nullable sequence numbers, and LOV_ID and LOV_NM.
 */
namespace APPBASE.Models
{
    using System.Data.Entity;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;

    [Table("MST01LOV_CITY")]
    public partial class City : CRUD
    {
        public string DTA_STS { get; set; }

        public string BP_STS { get; set; }

        public int? LOV_SEQ1 { get; set; }

        public int? LOV_SEQ2 { get; set; }

        public string LOV_ID { get; set; }

        public string LOV_NM { get; set; }

    }
}
