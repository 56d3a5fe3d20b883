/*
 * Entity Framework maps this entity to the SSP01AKUN table. It adds six string columns to whatever
 * the CRUD base supplies, and the class is partial so other declarations can extend it.
 */
namespace APPBASE.Models
{
    using System.Data.Entity;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    
    [Table("SSP01AKUN")]
    public partial class Akun : CRUD
    {
        public string DTA_STS { get; set; }

        public string KODE_AKUN { get; set; }

        public string AKUN_PAJAK { get; set; }
    
        public string KODE_SETORAN { get; set; }

        public string JENIS_SETORAN { get; set; }

        public string KETERANGAN { get; set; }
        
    }
}
