/*
 * Changes the display order (the Odr column) of department rows for a signed-in caller and answers
 * with the boolean outcome serialized by JavaScriptSerializer. ProcessRequest picks one of two
 * paths from the query string. With a pid, it rewrites Odr for every department that
 * DepartMentPageData lists for that parent, using a comma-separated val. Otherwise it moves the
 * single department dptid up or down by one. Without a signed-in member no row is touched and
 * false is returned.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.SessionState;
using AppBase.Agent.Signon;
using System.Text;
using System.Web.Script.Serialization;
using System.Web.Services;
using Inter.Common.Extensions;
using AppBase.Model;
using Inter.Data.SqlQuery;
using AppBase.DataPage;

namespace AppBase.Ajax
{
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class DeptOdrOption : IHttpHandler
    {

        private MemberInfo member
        {
            get
            {
                return SystemSignon.GetIdentity(HttpContext.Current);
            }
        }
        public void ProcessRequest(HttpContext context)
        {
            // -1 means no pid was sent; any other value, including 0, selects the bulk path.
            int pid = context.Request.GetInt("pid", -1);
            string val = context.Request.GetString("val");
            int depid = context.Request.GetInt("dptid");
            bool add = context.Request.GetBoolean("add");

            JavaScriptSerializer serializer = new JavaScriptSerializer();
            StringBuilder sb = new StringBuilder();
            bool ret = false;
            if (member != null)
            {
                if (pid != -1)
                    ret = odrall(pid, val);
                else
                    ret = option(depid, add);
            }
            d<bool> data = new d<bool>(ret);
            serializer.Serialize(data, sb);
            context.Response.Write(sb.ToString());

        }
        private bool option(int depid, bool add)
        {
            Execution<DepartmentInfo> ex = new Execution<DepartmentInfo>();
            var dept = ex.Select()
                .Where(SqlLogic.And, SqlComparison.Equal, "Id", depid)
                .Take(1).FirstOrDefault();
            // The new Odr is derived from the value just selected and never drops below 0: Odr 3
            // with add true writes 4, Odr 3 with add false writes 2, and Odr 0 with add false
            // stays 0.
            if (dept != null)
                ex.Update("Odr", add ? dept.Odr + 1 : (dept.Odr > 0 ? dept.Odr - 1 : 0))
                    .Where(SqlLogic.And, SqlComparison.Equal, "Id", depid)
                    .Realize();
            return true;
        }
        private bool odrall(int pid, string val)
        {
            Execution<DepartmentInfo> ex = new Execution<DepartmentInfo>();
            var arr = val.Split(',');
            string ac = string.Empty;
            var p = new DepartMentPageData(pid, 1, 0, 0);
            int i = 0;
            foreach (var dept in p.list)
            {
                // Values pair with departments by position in list order; with val "5,2" and three
                // departments, the third department is set to "0".
                ac = arr.Length > i ? arr[i] : "0";
                ex.Update("Odr", ac)
                   .Where(SqlLogic.And, SqlComparison.Equal, "Id", dept.Id)
                   .Realize();
                i++;
            }
            return true;
        }

        /// <summary>
        /// Returning false keeps ASP.NET from reusing one handler instance across requests.
        /// </summary>
        public bool IsReusable
        {
            get
            {
                return false;
            }
        }
    }
}
