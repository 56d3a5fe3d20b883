/*
 * Returns as JSON the departments belonging to group gid. It takes them from
 * GroupDepartmentPageData, which filters on Gid and orders by Id descending, and builds a j<int,
 * string> for each entry from its Department and Name.
 */
using System.Linq;
using System.Web;
using System.Web.SessionState;
using AppBase.DataPage;
using System.Text;
using System.Web.Script.Serialization;
using AppBase.Agent.Signon;
using AppBase.Model;
using Inter.Common.Extensions;
using System.Web.Services;

namespace AppBase.Ajax
{
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class GroupDepment : IHttpHandler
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
            int gid = context.Request.GetInt("gid");
            JavaScriptSerializer serializer = new JavaScriptSerializer();
            StringBuilder sb = new StringBuilder();
            var page = new GroupDepartmentPageData(gid, 1, 0, 0);

            // Only the projection is deferred, so each j value is built while Serialize walks v.
            var v = from dept in page.list
                    select new j<int, string>(dept.Department, dept.Name);

            serializer.Serialize(v, sb);
            context.Response.Write(sb.ToString());
        }

        /// <summary>
        /// False here means ASP.NET creates a handler for each request instead of sharing one.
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
