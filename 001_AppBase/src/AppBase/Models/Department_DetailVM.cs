/*
 * Form-side copy of a Department row without the audit columns. DepartmentCRUD maps it onto
 * Department by matching property names, so renaming a property here drops it from saves.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using APPBASE.Helpers;


namespace APPBASE.Models
{
    #region Model Detail View : CL_DEPARTMENT 

    public class Department_DetailVM
    {
        #region BASE FIELDS
        [Display(AutoGenerateField = false, AutoGenerateFilter = false)]
        public Nullable<int> RSEQNO { get; set; }

        public string RUID { get; set; }
        public string DTA_STS { get; set; }
        #endregion

        #region CUSTOM FIELDS
        public string KODEDEPARTEMEN { get; set; }
        public string NAMADEPARTEMEN { get; set; }
        public string AKTIF { get; set; }
        #endregion
    }

    #endregion
}
