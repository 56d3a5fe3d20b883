/*
 * Carries the same six string fields as Department_DetailVM, one instance per row of a department
 * list, with no behaviour of its own.
 */
using System.ComponentModel.DataAnnotations;
using AutoMapper;


namespace APPBASE.Models
{
    public class Department_ListVM
    {
        public string RUID { set; get; }
        public string DTA_STS { set; get; }
        public string LOV_ID { set; get; }
        public string LOV_NM { set; get; }
        public string ISUSEDBY_RES { set; get; }
        public string ISUSEDBY_AUDIT { set; get; }
    }
    
}
