/*
 * Shared base for the mapped entities. RUID is the string key and RSEQNO is filled by the
 * database. setFIELD_HEADER restamps the ADTRL_ audit columns before each save.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using APPBASE.Helpers;

namespace APPBASE.Models
{
    public class CRUD
    {
        #region HEADER FIELDS
        [Key]
        public string RUID { get; set; }
        /// <summary>
        /// This is an identity column, so Entity Framework leaves it out of inserts and reads the
        /// generated value back after SaveChanges.
        /// </summary>
        [DatabaseGeneratedAttribute(DatabaseGeneratedOption.Identity)]
        public Nullable<int> RSEQNO { get; set; }
        public string ADTRL_WKS { get; set; }
        public string ADTRL_IP { get; set; }
        public string ADTRL_USR { get; set; }
        public string ADTRL_PRG { get; set; }
        public Nullable<System.DateTime> ADTRL_DT { get; set; }

        public void setFIELD_HEADER(string psCRUD_Option)
        {
            this.ADTRL_WKS = null;
            this.ADTRL_IP = hlpGeneral.ClientSystemInfo.getClientIPAddress();
            this.ADTRL_USR = "";
            this.ADTRL_PRG = null;
            this.ADTRL_DT = hlpGeneral.ClientSystemInfo.getAppDateTime();
            // Only the exact, case-sensitive "CREATE" option issues a new GUID key. "UPDATE" or
            // any other text keeps the existing RUID and RSEQNO.
            if (psCRUD_Option == "CREATE") {
                RSEQNO = 0;
                RUID = Guid.NewGuid().ToString();
            }
        }
        public string setDTA_STS(string psCRUD_Option)
        {
            return psCRUD_Option;
        }

        #endregion
    }
}
