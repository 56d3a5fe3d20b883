/*
 * Answers a request with a JSON array built from the department group data of the signed-in
 * member. The member comes from SystemSignon.GetIdentity on the current context, and each
 * department in the page data list is reduced to its Id and Name before being serialized into the
 * response.
 */
using System.Linq;
using System.Web;
using System.Web.Services;
using System.Web.Script.Serialization;
using System.Text;
using AppBase.Model;
using AppBase.DataPage;
using Inter.UI;
using AppBase.Agent.Signon;
using Inter.Common.Extensions;

namespace AppBase.Ajax
{
    /// <summary>
    /// Summary description for Group
    /// </summary>
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class Group : IHttpHandler
    {
        private MemberInfo member { get { return SystemSignon.GetIdentity(HttpContext.Current); } }

        public void ProcessRequest(HttpContext context)
        {
            JavaScriptSerializer Serializer = new JavaScriptSerializer();
            StringBuilder JSONstr = new StringBuilder();
            DeptGroupPageData data = new DeptGroupPageData(member.Id, 1, 0, 0);
            
            Serializer.Serialize(data.list.Select(dept => new j<int, string>(dept.Id, dept.Name)), JSONstr);
            context.Response.Write(JSONstr.ToString());
        }
        
        public bool IsReusable
        {
            get
            {
                // Returning false tells ASP.NET not to reuse this handler instance for another
                // request.
                return false;
            }
        }
    }
}
