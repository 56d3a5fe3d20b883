/*
 * Changes the signed-on member's password from a posted form holding the old password, the new
 * password and a repeat. The stored key is the lower-case MD5 hex of the lower-case MD5 hex of the
 * password joined with the member's salt. The old password is checked against that key before the
 * new one is written in the same form. Failures leave a message in err, and success sets Sucess.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using AppBase.Agent.Signon;
using Inter.Common.Extensions;
using Inter.Common.Converter;
using Inter.Common;

using AppBase;
using AppBase.Model;
using Inter.Data.SqlQuery;

namespace AppBase.Galvanix
{
    /// <summary>
    /// 个人密码修改
    /// </summary>
    public class ChangePassWord : MgmtBase
    {
        protected override bool EnableValidateOption
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// The password change runs before the base class's OnInit.
        /// </summary>
        protected override void OnInit(EventArgs e)
        {
            ChangePwd();
            base.OnInit(e);
        }

        protected string password
        {
            get
            {
                return Request.PostString("pwd");
            }
        }

        protected string newpwd
        {
            get
            {
                return Request.PostString("npwd");
            }
        }

        protected string rnewpwd
        {
            get
            {
                return Request.PostString("rnpwd");
            }
        }

        protected string err = string.Empty;
        private void ChangePwd()
        {
            // Only posts with a true "act" value are processed. The rules are checked in order
            // (old password, then emptiness, then match), and processing stops at the first one
            // that fails.
            if (!Request.PostBoolean("act")) return;
            string md5pwd = Encryptor.Md5Hash(Encryptor.Md5Hash(password, Encryptor.Md5Option.EncodeToLower) 
                + member.Salt, Encryptor.Md5Option.EncodeToLower);
            if(!md5pwd.Equals(member.PassKey))
            {
                err = "原始密码输入不正确。";
                return;
            }
            if (string.IsNullOrEmpty(newpwd) || string.IsNullOrEmpty(rnewpwd))
            {
                err = "输入的密码为空。";
                return;
            }
            if (!newpwd.Equals(rnewpwd))
            {
                err = "两次输入的密码不一致。";
                return;
            }
            ExecMember.Update("PassKey", Encryptor.Md5Hash(
                Encryptor.Md5Hash(newpwd, Encryptor.Md5Option.EncodeToLower) + member.Salt,
                Encryptor.Md5Option.EncodeToLower)).Where("Id",
                    member.Id).Realize();
            Sucess = true;
        }

        /// <summary>
        /// Builds a query string of SHA1 hashes of the fixed text "changepw", the member's account
        /// and the posted new password. It therefore only carries the new password on the request
        /// that posted it.
        /// </summary>
        protected string xxturl()
        {
            return "optype=" + Encryptor.HashPassword("changepw", Encryptor.HashType.SHA1) +
                    "&acc=" + Encryptor.HashPassword(member.Account, Encryptor.HashType.SHA1) +
                    "&pwd=" + Encryptor.HashPassword(newpwd, Encryptor.HashType.SHA1);
        }

        private void ChangeUserPassWord(MemberInfo mi, string pwd)
        {
        }
    }
}
