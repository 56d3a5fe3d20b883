/*
 * Handles the sign-on messages of the UCenter API base class against the member table. A
 * synchronized login signs in the member whose account matches, a logout clears the current
 * sign-on, and a password update stores a new salted hash. All database calls go through one
 * lazily created Execution of MemberInfo.
 */
using System;
using System.Linq;
using Inter.Common;
using Inter.Common.Extensions;
using Inter.Data.SqlQuery;
using Inter.UCenter;
using Inter.UCenter.Api;
using AppBase.Agent.Signon;
using AppBase.Model;
using System.Data;
using System.Web;
using Inter.Common.Configuration;
using System.Web.Services;
using System.Web.Script.Serialization;

namespace AppBase.Ajax
{
    /// <summary>
    /// UC消息处理
    /// </summary>
    public class UCenterAPI
        : UcApiBase
    {
        private Execution<MemberInfo> _exec;
        private Execution<MemberInfo> Exec
        {
            get
            {
                if (_exec == null)
                    _exec = new Execution<MemberInfo>();
                return _exec;
            }
        }

        public override ApiReturn SynLogin(string account)
        {
            var ctx = HttpContext.Current;
            var member = Exec.Select().Where(SqlLogic.AndAlso, SqlComparison.Equal, "account", account)
                .Take(1).FirstOrDefault();
            if (member != null)
            {
                // Only a member found by account is signed in; an unknown account changes nothing
                // and reports Failed.
                SystemSignon.SetScriptCertify(HttpContext.Current, member, DateTime.MinValue);
                return ApiReturn.Success;
            }
            return ApiReturn.Failed;
        }

        public override ApiReturn SynLogout()
        {
            SystemSignon.ResetCertify(HttpContext.Current);
            return ApiReturn.Success;
        }

        public override ApiReturn UpdatePw(string userName, string passWord)
        {
            // A fresh six-character salt is made on each update, and PassKey becomes
            // MD5(MD5(password) + salt), written in the same statement as that salt so the two
            // stay paired.
            String U_P_SALT = RandomCode.Create(6, RandomCode.mixchar);
            var result = Exec.Update("PassKey,Salt"
                , Encryptor.Md5Hash(Encryptor.Md5Hash(passWord, Encryptor.Md5Option.NET_P) + U_P_SALT, Encryptor.Md5Option.NET_P)
                , U_P_SALT)
                .Where(SqlLogic.AndAlso, SqlComparison.Equal, "Account", userName);
            result.Realize();
            // Success needs exactly one updated row; zero rows, or several rows sharing the
            // account, give Failed.
            return ((int)result.Result == 1 ? ApiReturn.Success : ApiReturn.Failed);
        }
    }
}
