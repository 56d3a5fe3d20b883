/*
 * Management page for adding an application platform, open to masters or to members holding the
 * menu id configured under "YYPT". After base init, Insert acts only on a post with act true and a
 * non-empty name after HoldReadability(20). It saves an optional uploaded logo. If the login page
 * is not yet registered, it appends a new PlatFormItem to SignonConfig, saves and resets that
 * config, and sets Sucess.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Inter.Data.Mapping;

using AppBase.Model;
using Inter.Data.SqlQuery;
using Inter.UI;
using Inter.Common;
using Inter.Common.Extensions;
using Inter.IO;
using System.Web.SessionState;
using AppBase.Agent.Signon;

using AppBase.Config;

namespace AppBase.Galvanix
{
    public class PlatForm : MgmtBase
    {
        protected override bool EnableValidateOption
        {
            get
            {
                return IsMaster || CheckMenu(ValidateConfig.Instance.GetVal("YYPT"));
            }
        }

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            // Runs after base.OnInit, so a refused request is already redirected before anything
            // is inserted.
            Insert();
        }

        private void Insert()
        {
            if (!Request.PostBoolean("act"))
            {
                return;
            }
            string name = Request.PostString("name").HoldReadability(20);
            // An empty name stops here with no upload and no config change.
            if (string.IsNullOrEmpty(name))
            {
                return;
            }
            Inter.IO.LoadedFile file;
            string logo = string.Empty;
            string loginpage = Request.PostString("loginpage").HoldReadability();
            string startpage = Request.PostString("startpage").HoldReadability();
            bool shared = Request.PostBoolean("shared");
            bool open = Request.PostBoolean("open");
            string des = Request.PostString("description");

            // Only the listed MIME types are accepted; on an upload error the logo stays empty and
            // the platform is still added.
            using (file = Inter.IO.LoadedFile.FromUpload("logo", 0, FileMime.Bmp, FileMime.Gif, FileMime.Jpeg, FileMime.Mpeg, FileMime.Png))
            {
                if (!file.IsError)
                {
                    // A random file name with the upload's extension, under "@Image/", keeps one
                    // upload from overwriting another by name.
                    logo = "@Image/" + file.RandomName + file.Extension;
                    file.Save(logo, true);
                }
            }

            // The check uses the work path plus the posted page, but the item stores the posted
            // page alone. If the page is already registered, nothing is added and Sucess stays
            // false.
            if (!SignonConfig.Instance.CheckLoginPage(SignonParams.workpath + loginpage))
            {
                PlatFormItem item = new PlatFormItem();
                item.Name = name;
                item.Logo = logo;
                item.LoginPage = loginpage;
                item.StartPage = startpage;
                item.Shared = shared;
                item.Open = open;
                item.Description = des;
                item.CreateTime = DateTime.Now;

                SignonConfig.Instance.sysmgmt.Item.Add(item);
                SignonConfig.Instance.Save();
                SignonConfig.Instance.Reset();
                // Set only after Save and Reset both return.
                this.Sucess = true;
            }
        }
    }
}
