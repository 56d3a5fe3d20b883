/*
 * Answers an AJAX query on whether the account name in the "acc" query value is already taken,
 * writing a JSON-serialized h<bool> to the response. Names known to BaseSetConfig count as taken
 * without a database query; otherwise the member table is counted for an exact Account match.
 */
namespace AppBase.Ajax
{
    using System.Web;
    using System.Text;
    using System.Web.Script.Serialization;
    using AppBase.Config;
    using Inter.Common;
    using Inter.Data.SqlQuery;
    using AppBase.Model;

    /// <summary>
    /// AccountCheck 的摘要说明
    /// </summary>
    [System.Web.Services.WebService(Namespace = "http://tempuri.org/")]
    [System.Web.Services.WebServiceBindingAttribute(ConformsTo = System.Web.Services.WsiProfiles.BasicProfile1_1)]
    public class AccountCheck : IHttpHandler
    {
        public void ProcessRequest(HttpContext context)
        {
            string account = context.Request.GetString("acc");
            JavaScriptSerializer jss = new JavaScriptSerializer();
            StringBuilder stb = new StringBuilder();
            bool exist = BaseSetConfig.Instance.AccountExist(account);
            if (!exist)
            {
                Execution<MemberInfo> exsec = new Execution<MemberInfo>();
                ExecuteResult exer = exsec.Count().Where(SqlLogic.And, SqlComparison.Equal, "Account", account);
                exer.Realize();
                // Any count above zero marks the name as taken.
                exist = (int)exer.Result > 0;
            }
            h<bool> result = new h<bool>(exist);
            jss.Serialize(result, stb);
            context.Response.Write(stb.ToString());
        }

        public bool IsReusable
        {
            get
            {
                // false: ASP.NET creates a new handler instance for each request.
                return false;
            }
        }
    }
}
