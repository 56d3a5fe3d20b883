/*
 * Creates and edits menu entries from a posted form for users who pass its access check, and
 * exposes the edited entry and the top-level query to the page. A new menu is stored only when no
 * menu with the same name exists. Its generated id is then also recorded in the shared
 * ValidateConfig under the AlephToUpper form of its name. That record is how access checks such as
 * EnableValidateOption find menu ids by name. Both insert and edit end by resetting MenuAccessor
 * and setting Sucess.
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

using AppBase;
using AppBase.Model;
using Inter.Data.SqlQuery;
using AppBase.Config;
using AppBase.Accessor;
using Inter.Common;

namespace AppBase.Galvanix
{
    /// <summary>
    /// 菜单创建
    /// </summary>
    public class Menu : MgmtBase
    {
        protected override bool EnableValidateOption
        {
            get
            {
                // Masters always pass; others need CheckMenu to accept the id stored under "HTCD",
                // which GetVal turns into 0 when the entry is missing.
                return IsMaster || CheckMenu(ValidateConfig.Instance.GetVal("HTCD"));
            }
        }
        /// <summary>
        /// 管理员更新
        /// </summary>
        protected override void OnInit(EventArgs e)
        {
            // Unlike the password page, the base initialization runs before the insert.
            base.OnInit(e);
            Insert();
        }
        
        /// <summary>
        /// 请求附带过来的父栏目标识，不存在默认为-1
        /// </summary>
        protected int Pid
        {
            get
            {
                return Request.GetInt("pid", -1);
            }
        }

        /// <summary>
        /// 请求附带过来的标识,可能为0
        /// </summary>
        private int id
        {
            get
            {
                return Request.GetInt("id");
            }
        }

        private MenuInfo _menuinfo;
        protected MenuInfo menuinfo
        {
            get
            {
                // Loaded once per page instance. An unmatched id gives a blank MenuInfo, so the
                // page always has an object to read.
                if (_menuinfo == null)
                {
                    _menuinfo = ExecMenu.Select().Where("Id", id).FirstOrDefault();
                    if (_menuinfo == null) _menuinfo = new MenuInfo();
                }
                return _menuinfo;
            }
        }

        private DataQuery<MenuInfo> _data;
        public DataQuery<MenuInfo> data
        {
            get
            {
                // Built once and reused, filtered to rows whose ParentId is 0.
                if (_data == null)
                {
                    _data = ExecMenu.Select();
                    _data.Where("ParentId", 0);
                }
                return _data;
            }
        }

        /// <summary>
        /// 管理员增加菜单
        /// </summary>
        private void Insert()
        {
            if (!Request.PostBoolean("act")) return;

            // The posted Id chooses the branch below: 0 inserts, and any other value updates that
            // row. An empty Title or Name after HoldReadability ends the request quietly with
            // Sucess unset. Width and Height default to 600 and 500.
            int id = Request.PostInt("Id");
            string title = Request.PostString("Title").HoldReadability(20);
            if (string.IsNullOrEmpty(title)) return;
            string name = Request.PostString("Name").HoldReadability(20);
            if (string.IsNullOrEmpty(name)) return;
            string href = Request.PostString("Href");
            AppBase.Model.Entity entity = (AppBase.Model.Entity)Request.PostByte("Entity");
            int width = Request.PostInt("Width", 600);
            int height = Request.PostInt("Height", 500);
            int pid = Request.PostInt("Pid");

            MenuInfo mi = new MenuInfo();
            mi.Id = id;
            mi.Title = title;
            mi.Name = name;
            mi.Href = href;
            mi.Entity = entity;
            mi.Width = width;
            mi.Height = height;
            mi.ParentId = pid;
            mi.CreateTime = DateTime.Now;
            mi.UpdateTime = DateTime.Now;
            mi.Aleph = mi.Name.AlephToUpper();

            if (id == 0)
            {
                // The count by name guards against duplicates; when a match exists, the method
                // returns before MenuAccessor.Reset and Sucess. After appending, the row is read
                // back by name to learn its database-generated Id.
                ExecuteResult result = ExecMenu.Count().Where("Name", name);
                result.Realize();
                if ((int)result.Result != 0) return;
                ExecMenu.Append(mi).Realize();
                MenuInfo nmi = ExecMenu.Select().Where("Name", name).FirstOrDefault();
                if (nmi != null)
                {
                    ValidateItem item = new ValidateItem();
                    item.Name = nmi.Name.AlephToUpper();
                    item.Value = nmi.Id;
                    // Adds to the cached list, saves it to the file, then clears the cache so the
                    // next Instance read loads the saved file.
                    ValidateConfig.Instance.Add(item);
                    ValidateConfig.Instance.Save();
                    ValidateConfig.Instance.Reset();
                }
            }
            else
                ExecMenu.Update("Title,Name,Href,Width,Height,UpdateTime,ParentId",
                    title, name, href, width, height, DateTime.Now, pid)
                    .Where("Id", id).Realize();
            MenuAccessor.Reset();
            Sucess = true;
        }
    }
}
