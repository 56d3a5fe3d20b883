/*
 * Base for management pages. Before base init runs, it asks the subclass whether the request is
 * allowed and redirects to err.htm under the configured work path if not. It exposes values
 * computed lazily and cached for the life of the page object. These are the signed-in member from
 * SystemSignon, that member's department and top-level department, the member's platform, and one
 * Execution per model. Menu checks allow everything for accounts listed as masters in
 * BaseSetConfig; otherwise the member's Menu must contain the id.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web.SessionState;
using System.Web.UI;

using AppBase.Agent.Signon;
using AppBase.Config;
using AppBase.Model;

using Inter.Common;
using Inter.Common.Extensions;
using Inter.Data.SqlQuery;
using Inter.UI;
using Inter.Data.Mapping;
using System.Web;

namespace AppBase.Galvanix
{
    public abstract class MgmtBase : PlatBase
    {
        /// <summary>
        /// Starts false on each page object; subclasses set it after a posted action completes.
        /// </summary>
        public bool Sucess = false;

        private PlatFormItem _platform;

        private MemberInfo _member;

        private DepartmentInfo _memberdept;

        private DepartmentInfo _firstdept;

        private string _currenturl;

        private Execution<MenuInfo> _ExecMenu;

        private Execution<RolesInfo> _ExecRoles;

        private Execution<DepartmentInfo> _ExecDepartment;

        private Execution<MemberInfo> _ExecMember;

        protected abstract bool EnableValidateOption { get; }

        /// <summary>
        /// Validation comes first so a refused request is redirected before any base or subclass
        /// init work. Redirect with true ends the response, so nothing after it runs.
        /// </summary>
        protected override void OnInit(EventArgs e)
        {
            ValidateOption();
            base.OnInit(e);
        }

        private void ValidateOption()
        {
            if (!EnableValidateOption)
                context.Response.Redirect(SignonParams.workpath + "err.htm", true);
        }

        /// <summary>
        /// 获取应用平台
        /// </summary>
        protected PlatFormItem platform
        {
            get
            {
                // The platform is picked by the member's LoginPage, so reading this also loads the
                // member.
                if (_platform == null)
                    _platform = SignonConfig.Instance.GetPlatForm(member.LoginPage);
                return _platform;
            }
        }

        /// <summary>
        /// 系统目录结构
        /// </summary>
        protected SignonParams SignonParams
        {
            get { return SignonConfig.Instance.sysmgmt; }
        }

        /// <summary>
        /// 基本配置信息
        /// </summary>
        protected BaseSetConfig SetInfo
        {
            get { return BaseSetConfig.Instance; }
        }

        /// <summary>
        /// 应用平台
        /// </summary>
        protected List<PlatFormItem> PlatFormList
        {
            get
            {
                return SignonConfig.Instance.sysmgmt.Item;
            }
        }

        /// <summary>
        /// 登陆成员
        /// </summary>
        protected MemberInfo member
        {
            get
            {
                // Cached after the first non-null result, so the identity lookup runs once per
                // page object.
                if (_member == null)
                    _member = SystemSignon.GetIdentity(context);
                return _member;
            }
        }

        /// <summary>
        /// 是否管理员
        /// </summary>
        public bool IsMaster
        {
            // Not cached: each read scans the master list again.
            get { return BaseSetConfig.Instance.IsMaster(member.Account); }
        }

        /// <summary>
        /// 登陆成员部门
        /// </summary>
        protected DepartmentInfo memberdept
        {
            get
            {
                if (_memberdept == null)
                    _memberdept = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equals, "Id", member.Department).FirstOrDefault();
                // A missing department is replaced by a new DepartmentInfo with a fixed name.
                // Because it is stored, later reads return it without querying again.
                if (_memberdept == null)
                {
                    _memberdept = new DepartmentInfo();
                    _memberdept.Name = "无效部门";
                }
                return _memberdept;
            }
        }

        /// <summary>
        /// 登陆成员部门所属第一级
        /// </summary>
        protected DepartmentInfo firstdept
        {
            get
            {

                // AllParentId holds comma-separated ids. With "1,5,9", the query looks among Ids
                // 1, 5 and 9 for the one with Depth 1. When the text is empty or none matches, the
                // member's own department is used.
                if (_firstdept == null &&
                    !string.IsNullOrEmpty(memberdept.AllParentId))
                    _firstdept = ExecDepartment.Select().In(SqlLogic.None, "Id", memberdept.AllParentId.Split(',')).And(SqlComparison.Equals, "Depth", 1).FirstOrDefault();
                if (_firstdept == null)
                    _firstdept = memberdept;
                return _firstdept;
            }
        }

        /// <summary>
        /// 是否该单位中最下级
        /// </summary>
        protected bool IsLast
        {
            get
            {
                // True when no department has the member's department as its ParentId; the query
                // runs on every read.
                var m = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equals, "ParentId", memberdept.Id).FirstOrDefault();
                return m == null;
            }
        }

        /// <summary>
        /// 检查登陆成员是否有菜单权限
        /// </summary>
        /// <param name="menuid">菜单id</param>
        /// <returns></returns>
        public bool CheckMenu(int menuid)
        {
            // Masters skip the member's own menu list entirely.
            if (IsMaster)
                return true;
            return member.Menu.Contains(menuid);
        }

        /// <summary>
        /// 文件对话框类型
        /// </summary>
        public bool TableWin { get { return member.IsTable; } }

        public string PageState
        {
            // Returns an empty string when the State value is absent.
            get { return Request.GetString("State", string.Empty); }
        }

        /// <summary>
        /// 当前浏览页面完整URL
        /// </summary>
        protected string currenturl
        {
            get
            {
                // URL-encoded once so it can be passed as a value inside another URL.
                if (_currenturl == null)
                    _currenturl = Request.Url.AbsoluteUri.UrlEncode();
                return _currenturl;
            }
        }

        protected string url
        {
            get { return Request.GetString("url"); }
        }

        protected Execution<MenuInfo> ExecMenu
        {
            get
            {
                // Each Execution is created once per page object and shared by every property and
                // subclass that uses it.
                if (_ExecMenu == null)
                    _ExecMenu = new Execution<MenuInfo>();
                return _ExecMenu;
            }
        }

        protected Execution<RolesInfo> ExecRoles
        {
            get
            {
                if (_ExecRoles == null)
                    _ExecRoles = new Execution<RolesInfo>();
                return _ExecRoles;
            }
        }

        protected Execution<DepartmentInfo> ExecDepartment
        {
            get
            {
                if (_ExecDepartment == null)
                    _ExecDepartment = new Execution<DepartmentInfo>();
                return _ExecDepartment;
            }
        }

        protected Execution<MemberInfo> ExecMember
        {
            get
            {
                if (_ExecMember == null)
                    _ExecMember = new Execution<MemberInfo>();
                return _ExecMember;
            }
        }
    }
}
