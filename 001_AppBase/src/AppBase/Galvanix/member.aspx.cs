/*
 * Page code for managing members and browsing departments, both as a tree and as one level at a
 * time. OnInit first runs Option, which inserts or updates a member from posted form fields, then
 * Delete, which removes a member named in the query string. Only after that are the lazily cached
 * properties (memberinfo, deptlist, memberlist, roleslist) and the HTML-building methods used by
 * the markup. Department navigation turns on deptmentid: the "dpid" query value, or the current
 * member's department, or 0 for a master user. Passwords are stored as MD5(MD5(password) + salt)
 * with a per-member random salt.
 */
namespace AppBase.Galvanix
{
    using System;
    using System.Linq;
    using System.Web;
    using Inter.Data.SqlQuery;
    using Inter.Common.Extensions;
    using Inter.Common;
    using Inter.Data.Mapping;
    using System.Web.Script.Serialization;
    using System.Collections.Generic;
    using AppBase.Config;
    using AppBase.Model;
    using AppBase.Agent;

    public class Member : MgmtBase
    {
        #region 常规处理
        protected override bool EnableValidateOption
        {
            // Access is granted to master users or to holders of the menu keyed by the RYLB config
            // value.
            get { return IsMaster || CheckMenu(ValidateConfig.Instance.GetVal("RYLB")); }
        }
        protected int deptid
        {
            get { return Request.GetInt("did", 0); }
        }
        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            // Writes must happen before rendering so the cached lists built later reflect the
            // change.
            Option();
            Delete();
        }

        private int id { get { return Request.GetInt("id"); } }

        #endregion

        #region Member操作

        #region 基本属性

        private MemberInfo _member = null;
        protected MemberInfo memberinfo
        {
            get
            {
                if (_member == null)
                {
                    // Loaded by the "id" query value and cached for the request; a missing row
                    // yields an empty MemberInfo so the markup can bind without null checks.
                    _member = ExecMember.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", id).FirstOrDefault();
                    if (_member == null)
                        _member = new MemberInfo();
                }
                return _member;
            }
        }

        private DepartmentInfo _membdept = null;
        protected DepartmentInfo membdept
        {
            get
            {
                if (_membdept == null)
                    _membdept = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", memberinfo.Department).FirstOrDefault();
                return _membdept;
            }
        }

        #endregion

        #region 方法

        private void Option()
        {
            // Runs only on a post whose "act" field reads as true.
            if (!Request.PostBoolean("act"))
                return;
            int id = Request.PostInt("Id", 0);
            // Characters outside [\w_-] are stripped, with 32 passed as a limit; an account that
            // ends up empty aborts the whole operation.
            string account = Request.PostString("Account", string.Empty).Filter(@"[^\w_\-]", string.Empty, 32);
            if (string.IsNullOrEmpty(account))
                return;
            // An omitted PassKey field falls back to "000000".
            string passkey = Request.PostString("PassKey", "000000");
            string email = Request.PostString("Email").Filter(@"[^\w_\.\-@]", string.Empty, 100);
            string name = Request.PostString("Name").Holdcn(8);
            string mobile = Request.PostString("Mobile").Filter(@"[^\d]", string.Empty, 11);
            int department = Request.PostInt("Department");
            DepartmentInfo dept = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", department).FirstOrDefault();
            int roles = Request.PostInt("Rolse");
            string mgmtmenu = Request.PostString("MgmtMenu");
            // A new 6-character salt is made on every post but stored only for new members;
            // updates reuse the member's existing salt.
            string slat = RandomCode.Create(6, RandomCode.mixchar);

            #region 添加

            if (id == 0)
            {
                MemberInfo minfo = new MemberInfo();
                minfo.Account = account;
                // Double MD5: hash the password, append the salt, hash again. For password p and
                // salt s the stored value is MD5(MD5(p) + s).
                minfo.PassKey = Encryptor.Md5Hash(Encryptor.Md5Hash(passkey, Encryptor.Md5Option.Bit32) + slat, Encryptor.Md5Option.Bit32);
                minfo.Salt = slat;
                minfo.Name = string.IsNullOrEmpty(name) ? "匿名人" : name;
                minfo.Email = email;
                minfo.Mobile = mobile;
                minfo.Department = department;
                minfo.Rolse = roles;
                // Wrapping the list as ",3,7," lets a menu id be matched as ",id," without hitting
                // partial numbers.
                if (!string.IsNullOrEmpty(mgmtmenu))
                    mgmtmenu = "," + mgmtmenu + ",";
                minfo.MgmtMenu = mgmtmenu;
                // Login page comes from the department if it is set, otherwise "login.htm".
                minfo.LoginPage = dept == null ? "login.htm" : (string.IsNullOrEmpty(dept.LoginPage) ? "login.htm" : dept.LoginPage);
                ExecuteResult exr = ExecMember.Count().Where(SqlLogic.And, SqlComparison.Equal, "Account", account);
                exr.Realize();
                // Any existing row with this account stops the insert silently, with Sucess left
                // unset.
                if ((int)exr.Result != 0)
                    return;
                exr = ExecMember.Append(minfo);
                exr.Realize();
                Sucess = exr.Result == null ? false : true;
            }

            #endregion

            #region 修改

            if (id > 0)
            {
                Response.Write("4");
                ExecuteResult exr = ExecMember.Count().Where(SqlLogic.And, SqlComparison.Equal, "Account", account);
                exr.Realize();
                // The update goes ahead when zero or one rows hold the account, so a member may
                // keep its own name; two or more stops it.
                if ((int)exr.Result > 1)
                    return;
                MemberInfo minfo = ExecMember.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", id).FirstOrDefault();
                if (minfo == null)
                    return;
                // The password is rehashed with the member's stored salt only when ChangePassword
                // is posted; otherwise PassKey is left out of the column list.
                if (Request.PostBoolean("ChangePassword"))
                    exr = ExecMember.Update("PassKey,Department,Rolse,MgmtMenu,Email,Name,Mobile",
                        Encryptor.Md5Hash(Encryptor.Md5Hash(passkey, Encryptor.Md5Option.Bit32) + minfo.Salt, Encryptor.Md5Option.Bit32),
                        department, roles, mgmtmenu, email, name, mobile)
                        .Where(SqlLogic.And, SqlComparison.Equal, "Id", id);
                else
                    exr = ExecMember.Update("Department,Rolse,MgmtMenu,Email,Name,Mobile",
                        department, roles, mgmtmenu, email, name, mobile)
                        .Where(SqlLogic.And, SqlComparison.Equal, "Id", id);
                exr.Realize();
                // Success means at least one row was affected.
                Sucess = (int)exr.Result > 0;
            }

            #endregion
        }

        #endregion

        #region 部门基本属性

        protected int deptmentid
        {
            get
            {
                // -1 marks "no dpid given": master users then get 0 and others get their own
                // department id.
                int did = Request.GetInt("dpid", -1);
                if (did == -1)
                {
                    if (IsMaster)
                        return 0;
                    did = memberdept.Id;
                }
                return did;
            }
        }

        protected DepartmentInfo deptinfo
        {
            get
            {
                // This is not cached, so each access (GetPath reads it several times) runs a fresh
                // query; an unmatched id yields an empty DepartmentInfo.
                DepartmentInfo deptinfo = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", deptmentid).FirstOrDefault();
                if (deptinfo == null)
                    deptinfo = new DepartmentInfo();
                return deptinfo;
            }
        }

        #endregion

        #region 部门方法

        /// <summary>
        /// Builds a breadcrumb by formatting each ancestor from the comma-separated AllParentId and
        /// then the current department with temp ({0} = Id, {1} = HTML-encoded Name), joined by
        /// gap. Ancestors come out in ascending Id order. For example, "1,4" with current id 9 and
        /// gap " &gt; " gives t(1) &gt; t(4) &gt; t(9).
        /// </summary>
        protected string GetPath(string temp, string gap)
        {
            string path = string.Empty;
            if (!string.IsNullOrEmpty(deptinfo.AllParentId))
            {
                DataQuery<DepartmentInfo> en = ExecDepartment.Select();
                en.In(SqlLogic.Or, "Id", deptinfo.AllParentId.Split(new char[] { ',' }));
                en.OrderBy(SortType.Asc, "Id");
                foreach (DepartmentInfo model in en)
                    path += (string.IsNullOrEmpty(path) ? string.Empty : gap) + string.Format(temp, model.Id, HttpUtility.HtmlEncode(model.Name));
            }
            path += (string.IsNullOrEmpty(path) ? string.Empty : gap) + string.Format(temp, deptinfo.Id, HttpUtility.HtmlEncode(deptinfo.Name));
            return path;
        }

        protected bool IsChild(int pid)
        {
            // True when at least one department has pid as its ParentId.
            DepartmentInfo model = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "ParentId", pid).FirstOrDefault();
            return model == null ? false : true;
        }

        #endregion

        #region dept,member

        private DataQuery<DepartmentInfo> _deptlist = null;
        protected DataQuery<DepartmentInfo> deptlist
        {
            get
            {
                if (_deptlist == null)
                {
                    _deptlist = ExecDepartment.Select();
                    // Lists the children of deptmentid, so 0 (a master user with no dpid) lists
                    // the departments whose ParentId is 0.
                    _deptlist.Where(SqlLogic.And, SqlComparison.Equal, "ParentId", deptmentid);
                    _deptlist.OrderBy(SortType.Asc, "Odr", "Id");
                }
                return _deptlist;
            }
        }

        private DataQuery<MemberInfo> _memberlist = null;
        protected DataQuery<MemberInfo> memberlist
        {
            get
            {
                if (_memberlist == null)
                {
                    _memberlist = ExecMember.Select();
                    // Uses deptinfo.Id, which is the default Id of an empty DepartmentInfo when
                    // deptmentid matches no row.
                    _memberlist.Where(SqlLogic.And, SqlComparison.Equal, "Department", deptinfo.Id);
                    _memberlist.OrderBy(SortType.Asc, "Odr", "Id");
                }
                return _memberlist;
            }
        }

        protected List<string> MenuList
        {
            // With the stored ",3,7," form the split yields empty first and last entries: "", "3",
            // "7", "".
            get { return memberinfo.MgmtMenu.Split(',').ToList(); }
        }

        private DataQuery<RolesInfo> _roleslist = null;
        protected DataQuery<RolesInfo> roleslist
        {
            get
            {
                if (_roleslist == null)
                    _roleslist = ExecRoles.Select();
                return _roleslist;
            }
        }

        #endregion

        #region 遍历

        /// <summary>
        /// Depth-first walk from pid: each child department is formatted with temp ({0} Id, {1}
        /// indented name, {2} description, {3} depttemp applied to Id), followed by its members and
        /// then its own subtree through recursion. Indent is one pair of full-width spaces per
        /// level below 1; for example, depth 3 gives two pairs followed by "├─Name", and depth 1
        /// has no prefix.
        /// </summary>
        protected string GetMemberList(string temp, string depttemp, string membtemp, int pid)
        {
            string html = string.Empty, str;
            DataQuery<DepartmentInfo> deptlist = ExecDepartment.Select();
            deptlist.Where(SqlLogic.And, SqlComparison.Equal, "ParentId", pid);
            foreach (DepartmentInfo model in deptlist)
            {
                str = string.Empty;
                for (int i = 1; i < model.Depth; i++)
                    str += "　　";
                html += string.Format(
                    temp,
                    model.Id,
                    (model.Depth == 1 ? "" : str + "├─") + HttpUtility.HtmlEncode(model.Name),
                    HttpUtility.HtmlEncode(model.Description),
                    string.Format(depttemp, model.Id))
                    + GetMemberList(temp, membtemp, model.Id, str)
                    + GetMemberList(temp, depttemp, membtemp, model.Id);
            }
            return html;
        }

        /// <summary>
        /// Same output as GetMemberList, but it starts from the department whose Id is pid, so the
        /// root node itself heads the tree.
        /// </summary>
        protected string GetParentMemberList(string temp, string depttemp, string membtemp, int pid)
        {
            string html = string.Empty, str;
            DataQuery<DepartmentInfo> deptlist = ExecDepartment.Select();
            deptlist.Where(SqlLogic.And, SqlComparison.Equal, "Id", pid);
            foreach (DepartmentInfo model in deptlist)
            {
                str = string.Empty;
                for (int i = 1; i < model.Depth; i++)
                    str += "　　";
                html += string.Format(
                    temp,
                    model.Id,
                    (model.Depth == 1 ? "" : str + "├─") + HttpUtility.HtmlEncode(model.Name),
                    HttpUtility.HtmlEncode(model.Description),
                    string.Format(depttemp, model.Id))
                    + GetMemberList(temp, membtemp, model.Id, str)
                    + GetMemberList(temp, depttemp, membtemp, model.Id);
            }
            return html;
        }

        /// <summary>
        /// Each member row uses the department's indent plus one more unit, a bold encoded Name and
        /// the Account; {2} is Mobile and {3} is membtemp applied to the member Id.
        /// </summary>
        private string GetMemberList(string temp, string membtemp, int dept, string s)
        {
            string html = string.Empty;
            DataQuery<MemberInfo> memblist = ExecMember.Select();
            memblist.Where(SqlLogic.And, SqlComparison.Equal, "Department", dept);
            foreach (MemberInfo model in memblist)
                html += string.Format(temp, model.Id, s + "　　├─<b>" + HttpUtility.HtmlEncode(model.Name) + "</b> / " + HttpUtility.HtmlEncode(model.Account), HttpUtility.HtmlEncode(model.Mobile),
                    string.Format(membtemp, model.Id));
            return html;
        }

        #endregion

        #region 删除

        /// <summary>
        /// Set to "t" or "f" after a delete attempt and left empty when no delete was requested, so
        /// the markup can report the outcome.
        /// </summary>
        protected string Del = string.Empty;
        /// <summary>
        /// 删除
        /// </summary>
        private void Delete()
        {
            int memberid = Request.GetInt("memberid", 0);
            if (memberid > 0)
            {
                // The extra condition stops the signed-in member from deleting their own row; that
                // case affects zero rows and reports "f".
                ExecuteResult exeresult = ExecMember.Remove().Where(SqlLogic.And, SqlComparison.Equal, "Id", memberid).And(SqlComparison.NotEqual, "id", member.Id);
                exeresult.Realize();
                if ((int)exeresult.Result > 0)
                    Del = "t";
                else
                    Del = "f";
            }
        }

        #endregion

        #endregion
    }
}
