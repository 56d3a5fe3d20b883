/*
 * Plain data classes with no behavior of their own. They carry login input, user list rows, user
 * detail records, a user detail with its menu list, and two table-mapped records. DataAnnotations
 * attributes supply display labels, Required validation, a password display hint and table and key
 * mapping.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations; 
using System.ComponentModel.DataAnnotations.Schema;

namespace APPBASE.Models
{
    /// <summary>
    /// Both properties are marked Required, so model validation rejects null, empty or
    /// whitespace-only values for either field.
    /// </summary>
    public class UserloginVM
    {
        [DisplayAttribute(Name = "User Name"), Required]
        public string USR_ID { get; set; }
        /// <summary>
        /// DataType.Password is only a rendering hint for masked input. No hashing or length rule
        /// is applied here.
        /// </summary>
        [DisplayAttribute(Name = "Password"), Required, DataType(DataType.Password)]
        public string USR_PSWD { get; set; }
    }

    /// <summary>
    /// Row shape for user lists. It has no password and no RUID fields for department, branch or
    /// job title, so only the display names of those links travel in a list row.
    /// </summary>
    public class User_ListVM
    {
        public string RUID { get; set; }
        public string DTA_STS { get; set; }
        public string BP_STS { get; set; }
        [Display(Name = "Status User")]
        public string BP_STS_NM { get; set; }
        public string ROLE_RUID { get; set; }
        [Display(Name = "Hak Akses")]
        public string ROLE_NM { get; set; }
        [Display(Name = "User ID")]
        public string USR_ID { get; set; }
        [Display(Name = "User Name")]
        public string USR_NM1 { get; set; }
        public string RES_RUID { get; set; }
        [Display(Name = "Nama Karyawan")]
        public string RES_NM1 { get; set; }
        [Display(Name = "Departemen")]
        public string DEPT_NM { get; set; }
        [Display(Name = "Cabang/Pusat")]
        public string BRNCH_NM { get; set; }
        [Display(Name = "Jabatan")]
        public string JOB_TITLE_NM { get; set; }
        public string IMG_SRC { get; set; }
    }

    /// <summary>
    /// Full user record. Compared with User_ListVM it adds USR_PSWD and the RUID values of
    /// department, branch and job title next to their names.
    /// </summary>
    public class User_DetailVM
    { 
        public string RUID { get; set; }
        public string DTA_STS { get; set; }
        public string BP_STS { get; set; }
        [Display(Name = "Status User")]
        public string BP_STS_NM { get; set; }
        public string ROLE_RUID { get; set; }
        [Display(Name = "Hak Akses")]
        public string ROLE_NM { get; set; }
        [Display(Name = "User ID")]
        public string USR_ID { get; set; }
        /// <summary>
        /// Unlike UserloginVM, this password carries neither Required nor the Password data type,
        /// so it gets no validation or masking hint from these attributes.
        /// </summary>
        [Display(Name = "Password")]
        public string USR_PSWD { get; set; }  
        [Display(Name = "User Name")]
        public string USR_NM1 { get; set; }  
        public string RES_RUID { get; set; }
        [Display(Name = "Nama Karyawan")]
        public string RES_NM1 { get; set; }  
        public string DEPT_RUID { get; set; }
        [Display(Name = "Departemen")]
        public string DEPT_NM { get; set; }  
        public string BRNCH_RUID { get; set; }
        [Display(Name = "Cabang/Pusat")]
        public string BRNCH_NM { get; set; }  
        public string JOB_TITLE_RUID { get; set; }
        [Display(Name = "Jabatan")]
        public string JOB_TITLE_NM { get; set; }
        public string IMG_SRC { get; set; }
    }

    public class Userrole_DetailVM : User_DetailVM
        {
        /// <summary>
        /// Nothing here initializes this list, so it stays null until a caller assigns it.
        /// </summary>
        public List<Userrolemenu_ListVM> Userrolemenu_ListVM { get; set; }
    }

    public class RoleCRUD
    {
    }

    /// <summary>
    /// The Table attribute binds these rows to VWSSP01AKUN_INFO. Key makes RUID the identifying
    /// column, so RUID values must be unique per row.
    /// </summary>
    [Table("VWSSP01AKUN_INFO")]
    public class Akun_info
    {
        public string ADTRL_WKS { get; set; }
        public string ADTRL_IP { get; set; }
        public string ADTRL_USR { get; set; }
        public string ADTRL_PRG { get; set; }
        /// <summary>
        /// ADTRL_DT and RSEQNO are nullable so that null columns can load without errors.
        /// </summary>
        public DateTime? ADTRL_DT { get; set; }
        public int? RSEQNO { get; set; }
        [Key] public string RUID { get; set; }
        public string DTA_STS { get; set; }
        public string KODE_AKUN { get; set; }
        public string AKUN_PAJAK { get; set; }
        public string KODE_SETORAN { get; set; }
        public string JENIS_SETORAN { get; set; }
        public string KETERANGAN { get; set; }
        public string SEARCH_VALUE { get; set; }
    }

    [Table("MST01LOV_SEX")]
    public class Sex : CRUD
    {
        public string DTA_STS { get; set; }
        public int? LOV_SEQ1 { get; set; }
        public int? LOV_SEQ2 { get; set; }
        public string LOV_ID { get; set; }
        public string LOV_NM { get; set; }
    }

}
