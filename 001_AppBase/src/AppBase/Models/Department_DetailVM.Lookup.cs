/*
 * Holds one department record's strings for detail display: RUID, DTA_STS, LOV_ID, LOV_NM and the
 * two ISUSEDBY_ fields, with no logic or attributes.
 */
using System.ComponentModel.DataAnnotations;
using AutoMapper;

namespace APPBASE.Models
{
    public class Department_DetailVM
    {

        public string RUID { set; get; }
        public string DTA_STS { set; get; }
        public string LOV_ID { set; get; }
        
        public string LOV_NM { set; get; }
        
        public string ISUSEDBY_RES { set; get; }
        
        public string ISUSEDBY_AUDIT { set; get; }
    }

}
