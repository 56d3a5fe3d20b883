/*
 * Changes the sort order value of members for a signed-on caller and answers with a JSON boolean.
 * A request carrying "deptid" rewrites the order of every member in that department from a
 * comma-separated list. Without it, the single member given by "mid" is moved one step up or down.
 * When no identity is found, nothing changes and false is returned.
 */
using System;
using System.Data.Common;
using System.Text;
using System.Web;
using System.Web.Services;
using System.Web.Script.Serialization;

using Inter.Common.Extensions;
using Inter.Data.SqlQuery;
using Inter.Common.Converter;
using System.Linq;

using AppBase.Agent.Signon;
using AppBase.Model;

namespace AppBase.Ajax
{
    /// <summary>
    /// MemberOdrOption 的摘要说明
    /// </summary>
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class MemberOdrOption : IHttpHandler
    {
        /// <summary>
        /// Read again from the current HttpContext on every access rather than stored.
        /// </summary>
        private MemberInfo member
        {
            get
            {
                return SystemSignon.GetIdentity(HttpContext.Current);
            }
        }

        public void ProcessRequest (HttpContext context)
        {
            int deptid = context.Request.GetInt("deptid", -1);
            string val = context.Request.GetString("val");
            int mid = context.Request.GetInt("mid");
            bool add = context.Request.GetBoolean("add");
            JavaScriptSerializer jsr = new JavaScriptSerializer();
            StringBuilder sb = new StringBuilder();
            bool result = false;
            if (member != null)
            {
                if (deptid != -1)
                    result = odrall(deptid, val);
                else
                    result = option(mid, add);
            }
            JsonData<bool> json = new JsonData<bool>(result);
            jsr.Serialize(json, sb);
            context.Response.Write(sb.ToString());
        }

        private bool option(int mid, bool add)
        {
            Execution<MemberInfo> exec = new Execution<MemberInfo>();
            MemberInfo mi = exec.Select().Where("Id", mid).Take(1).FirstOrDefault();
            if (mi != null)
            {
                // Adds one when add is true, otherwise subtracts one with a floor of 0. For
                // example, Odr 3 becomes 4 or 2, and Odr 0 with add false stays 0. True is
                // returned whether or not the member exists.
                exec.Update("Odr", add ? mi.Odr + 1 : (mi.Odr > 0 ? mi.Odr - 1 : 0))
                    .Where("Id", mid).Realize();
            }
            return true;
        }

        private bool odrall(int deptid, string val)
        {
            Execution<MemberInfo> exec = new Execution<MemberInfo>();
            string[] arrval = val.Split(',');
            string odr = string.Empty;
            DataQuery<MemberInfo> query = exec.Select();
            query.Where("Department", deptid);
            query.OrderBy(SortType.ASC, "Odr", "Id");
            int i = 0;
            // Members are visited in ascending Odr, then Id order, and the i-th list value goes to
            // the i-th member. With "5,3" and three members they get 5, 3 and 0, and surplus list
            // values are ignored. Each member is updated by its own statement.
            foreach (MemberInfo mi in query)
            {
                odr = arrval.Length > i ? arrval[i] : "0";
                exec.Update("Odr", odr).Where("Id", mi.Id).Realize();
                i++;
            }
            return true;
        }

        public bool IsReusable
        {
            get
            {
                return false;
            }
        }
    }
}
