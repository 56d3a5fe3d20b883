/*
 * Turns a menu entry's show flag on or off from the posted id and show values and reports success
 * as JSON. It calls MenuAccessor.Reset only when the update reports a positive result.
 */
using System.Linq;
using System.Web;
using System.Web.Services;
using System.Web.SessionState;
using Inter.Common.Extensions;
using System.Text;
using System.Web.Script.Serialization;
using Inter.Data.SqlQuery;
using AppBase.Model;
using AppBase.Agent.Signon;

namespace AppBase.Ajax
{
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class MenuShowState : IHttpHandler
    {

        public void ProcessRequest(HttpContext context)
        {
            JavaScriptSerializer serializer = new JavaScriptSerializer();
            StringBuilder sb = new StringBuilder();
            int id = context.Request.PostInt("id");
            bool show = context.Request.PostBoolean("show", false);
            Execution<MenuInfo> ex = new Execution<MenuInfo>();
            ExecuteResult er = ex.Update("show", show)
                .Where(SqlLogic.And, SqlComparison.Equal, "Id", id);
            er.Realize();
            // Result is read only after Realize and is cast to int; an id that matches no row is
            // expected to give 0, which makes ret false and skips Reset.
            bool ret = (int)er.Result > 0;
            if (ret) AppBase.Accessor.MenuAccessor.Reset();
            i<bool> data = new i<bool>(ret);
            serializer.Serialize(data, sb);
            context.Response.Write(sb.ToString());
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
