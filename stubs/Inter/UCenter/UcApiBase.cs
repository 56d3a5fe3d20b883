// Stands in for Inter.UCenter / Inter.UCenter.Api of the Inter framework: the endpoint that a
// user centre (single sign-on service) calls to sign a user in or out here or to change a
// password. Plain stand-in: the call names its action and values in the query string
// (action=synlogin&username=..., action=synlogout, action=updatepw&username=...&password=...)
// and is taken only with code equal to the key in the appSettings entry "UcKey"; without that
// key every call is refused. The answer is the number of the ApiReturn.
using System;
using System.Configuration;
using System.Web;
using Inter.UCenter.Api;

namespace Inter.UCenter
{
    public enum ApiReturn { Success = 1, Failed = -1 }
}

namespace Inter.UCenter.Api
{
    public abstract class UcApiBase : IHttpHandler
    {
        public abstract ApiReturn SynLogin(string account);

        public abstract ApiReturn SynLogout();

        public abstract ApiReturn UpdatePw(string userName, string passWord);

        public void ProcessRequest(HttpContext context)
        {
            HttpRequest q = context.Request;
            string key = ConfigurationManager.AppSettings["UcKey"];
            ApiReturn result = ApiReturn.Failed;
            if (!string.IsNullOrEmpty(key) && key == q.QueryString["code"])
            {
                switch ((q.QueryString["action"] ?? string.Empty).ToLowerInvariant())
                {
                    case "synlogin": result = SynLogin(q.QueryString["username"]); break;
                    case "synlogout": result = SynLogout(); break;
                    case "updatepw": result = UpdatePw(q.QueryString["username"], q.QueryString["password"]); break;
                }
            }
            context.Response.Write(((int)result).ToString());
        }

        public bool IsReusable { get { return false; } }
    }
}
