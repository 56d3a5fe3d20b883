/*
 * Reads role lookup entries for one module from Role_infos, using a short-lived DBMAINContext.
 */
using System.Collections.Generic;
using System.Linq;

namespace APPBASE.Models
{
    public class RoleDS
    {
        /// <summary>
        /// Filters on MDLE_RUID == id, so the default null matches only rows whose MDLE_RUID is
        /// null. ToList runs inside the using, so results are fetched before the context is
        /// disposed. Rows come back ordered by RSEQNO.
        /// </summary>
        public List<Role_LookupVM> getDatalist(string id = null)
        {
            using (DBMAINContext appBaseContext = new DBMAINContext())
            {
                return (from tb in appBaseContext.Role_infos
                        where (tb.MDLE_RUID == id)
                        select new Role_LookupVM
                        {
                            RSEQNO = tb.RSEQNO,
                            RUID = tb.RUID,
                            ROLE_ID = tb.ROLE_ID,
                            ROLE_CAPTION = tb.ROLE_CAPTION,
                            ROLE_LANG_ID = tb.ROLE_LANG_ID
                        }).OrderBy(fld => fld.RSEQNO).ToList();
            }
        }
    }
}
