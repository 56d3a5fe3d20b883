/*
 * Answers a scripted request carrying acc, pwd and optype. Each value has %2B turned back into a
 * plus sign and is run through Encryptor with the TripleDESCrypto type under a key set just
 * beforehand. The resulting optype then selects a password change or a login for the resulting
 * account and password, and the response body written is empty in every case.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;

using Inter.Common;
using Inter.Common.Extensions;
using Inter.Data.SqlQuery;
using AppBase.Model;
using AppBase.Agent.Signon;
using AppBase.Util;

namespace AppBase.Ajax
{
    /// <summary>
    /// Summary description for member
    /// </summary>
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class MemberState : IHttpHandler
    {
        public void ProcessRequest(HttpContext context)
        {
            string acc = context.Request.GetString("acc").Replace("%2B", "+");
            string pwd = context.Request.GetString("pwd").Replace("%2B", "+");
            string optype = context.Request.GetString("optype").Replace("%2B", "+");
            // The key is assigned before the three calls below so that they all run under it.
            Encryptor.Key = "<ENCRYPTION_KEY>";
            bool state = false;
            // All three values must be non-empty; if any is missing, nothing is attempted.
            if (!string.IsNullOrEmpty(acc) && !string.IsNullOrEmpty(pwd) && !string.IsNullOrEmpty(optype))
            {
                string Acc = Encryptor.HashPassword(acc, Encryptor.HashType.TripleDESCrypto);
                string Pwd = Encryptor.HashPassword(pwd, Encryptor.HashType.TripleDESCrypto);
                string OPtype = Encryptor.HashPassword(optype, Encryptor.HashType.TripleDESCrypto);
                // The two checks are independent, so an optype matching neither does nothing.
                if (OPtype.Equals("changepw"))
                    state = ChangePassKey(Acc, Pwd);
                if (OPtype.Equals("login"))
                    state = SystemLogin(Acc, Pwd);

            }
            context.Response.Write("");
        }

        private bool SystemLogin(string acc, string pwd)
        {
            LoginState state = SystemSignon.CheckScriptLogin(HttpContext.Current, acc, pwd, DateTime.MinValue);
            return state == LoginState.Success;
        }

        private bool ChangePassKey(string acc, string pwd)
        {
            var exec = new Execution<MemberInfo>();
            var member = exec.Select().Where(SqlLogic.AndAlso, SqlComparison.Equal, "Account", acc).Take(1).FirstOrDefault();
            if (member == null)
                return false;
            // The new PassKey is hashed with the salt already stored for the member, so the Salt
            // column stays unchanged. The row is addressed by the Id found in the lookup, and
            // success means at least one row changed.
            var i = exec.Update("PassKey",
                        Encryptor.Md5Hash(Encryptor.Md5Hash(pwd, Encryptor.Md5Option.NET_P) + member.Salt, Encryptor.Md5Option.NET_P))
                .Where(SqlLogic.AndAlso, SqlComparison.Equal, "Id", member.Id);
            i.Realize();
            return (int)i.Result > 0;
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
