/*
 * Entity for the ORG01DEP table: a department code, name and AKTIF flag on top of the CRUD key and
 * audit columns, plus DTA_STS, which DepartmentCRUD sets to the operation name.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.SqlClient;
using APPBASE.Helpers;
using Microsoft.CSharp;


namespace APPBASE.Models
{
    #region TABLE & VIEW CL_DEPARTMENT 

    [Table("ORG01DEP")]//<--- Nama Tabel
    public class Department : CRUD
    {
        #region BASE FIELDS
        public string DTA_STS { get; set; }
        #endregion


        #region CUSTOM FIELDS ORG01DEP
        public string KODEDEPARTEMEN { get; set; }
        public string NAMADEPARTEMEN { get; set; }
        public string AKTIF { get; set; }
        #endregion
    }

    #endregion
}
