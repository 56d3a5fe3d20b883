/*
 * Admin page for the department tree. OnInit runs Option first, which creates or updates a
 * department from posted fields, and then Delete, driven by the delid query value. Other members
 * render nested option lists, a breadcrumb path, a child check and the sub-department list. Access
 * is granted to masters, or to users whose menus pass CheckMenu with the configured key.
 */
using System;
using System.Linq;
using Inter.Data.SqlQuery;
using AppBase.Model;
using Inter.Common.Extensions;
using AppBase.DataPage;
using AppBase.Config;

namespace AppBase.Galvanix
{
    public class Department : MgmtBase
    {
        DepartmentInfo _dept; DepartMentPageData _deptlist;

        protected override bool EnableValidateOption
        {
            get
            {
                // Masters skip the menu check entirely.
                return this.IsMaster ? true : CheckMenu(ValidateConfig.Instance.GetVal("BMGL"));
            }
        }

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            // Create or update runs before delete, so a post and a delid in the same request are
            // both processed in that order.
            Option(); Delete();
        }
        protected int deptid { get { return Request.GetInt("did", 0); } }
        int id { get { return Request.GetInt("id"); } }
        protected DepartmentInfo dept
        {
            get
            {
                // Cached per request; an unknown id yields an empty DepartmentInfo, so the page
                // never gets null.
                if (_dept == null)
                {
                    _dept = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", id).FirstOrDefault();
                    if (_dept == null) _dept = new DepartmentInfo();
                }
                return _dept;
            }
        }
        void Option()
        {
            if (!Request.PostBoolean("act")) return;

            int pid = Request.PostInt("Id", 0);
            string name = Request.PostString("Name", string.Empty).HoldReadability(20);
            int parentid = Request.PostInt("ParentId", 0);
            string loginPage = Request.PostString("loginpage", "login.htm");

            // A name that is empty after HoldReadability ends the call without setting Sucess.
            if (string.IsNullOrEmpty(name)) return;
            string desc = Request.PostString("Description", string.Empty).HoldReadability(100);

            var parent = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", parentid).FirstOrDefault();
            // A parent that is not found, for example ParentId 0, gives a top-level department
            // with Depth 1; otherwise the depth is the parent's plus one.
            int depth = (parent == null) ? 1 : parent.Depth + 1;

            if (pid == 0)
            {
                DepartmentInfo info = new DepartmentInfo();
                info.Name = name;
                info.Description = desc;
                info.ParentId = parentid;
                info.Depth = depth;
                info.CreateTime = DateTime.Now;
                // Only top-level departments use the posted login page; children copy their
                // parent's.
                info.LoginPage = parent == null ? loginPage : parent.LoginPage;
                // Builds the ancestor id list. A parent with AllParentId "1,4" and parentid 7
                // gives "1,4,7", an empty one gives "7", and no parent gives "".
                info.AllParentId = parent == null ? "" : (
                                                              string.IsNullOrEmpty(parent.AllParentId) ?
                                                              parentid.ToString() :
                                                              (parent.AllParentId + "," + parentid)
                                                         );

                // A department with the same name under the same parent aborts the insert, and
                // Sucess is left unchanged.
                ExecuteResult exec = ExecDepartment.Count().Where(SqlLogic.And, SqlComparison.Equal, "Name", name).And(SqlComparison.Equal, "ParentId", parentid);
                exec.Realize();
                if ((int)exec.Result != 0) return;

                exec = ExecDepartment.Append(info); exec.Realize();

                this.Sucess = !(exec.Result == null);
            }
            //更新
            if (pid > 0)
            {
                // Updates write only Name, Description and Depth. ParentId, AllParentId and
                // LoginPage keep their stored values, while Depth is recomputed from the posted
                // ParentId.
                var exec = ExecDepartment.Update("Name,Description,Depth", name, desc, depth).Where(SqlLogic.And, SqlComparison.Equal, "Id", pid);
                exec.Realize(); Sucess = (int)exec.Result > 0;
            }
        }
        /// <summary>
        /// 部门选项
        /// </summary>
        /// <param name="pid"></param>
        /// <returns></returns>
        protected string GetDeptOption(int pid)
        {
            // Depth-first recursion over children of pid. Each name is HTML-encoded and prefixed
            // with Depth-1 "├─" marks; for example, Depth 3 gives "├─├─" and Depth 1 gives none.
            string dep = string.Empty;
            string shift = string.Empty;
            foreach (var i in ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "ParentId", pid))
            {
                shift = string.Empty;
                for (int j = 1; j < i.Depth; j++) shift += "├─";

                dep += string.Format("<option value=\"{0}\">{1}</option>", i.Id, (i.Depth == 1 ? "" : shift) + System.Web.HttpUtility.HtmlEncode(i.Name)) + GetDeptOption(i.Id);
            }
            return dep;
        }

        /// <summary>
        /// 部门选项
        /// </summary>
        /// <param name="pid"></param>
        /// <returns></returns>
        protected string GetAllDeptOption(int pid)
        {
            // Starts from the department whose Id equals pid, so the root itself is listed before
            // its descendants.
            string dep = string.Empty;
            string shift = string.Empty;
            foreach (var i in ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", pid))
            {
                shift = string.Empty;
                for (int j = 1; j < i.Depth; j++) shift += "├─";

                dep += string.Format("<option value=\"{0}\">{1}</option>", i.Id, (i.Depth == 1 ? "" : shift) + System.Web.HttpUtility.HtmlEncode(i.Name)) + GetDeptOption(i.Id);
            }
            return dep;
        }
        /// <summary>
        /// 部门id
        /// </summary>        
        protected int deptmentid
        {
            get
            {
                // -1 means dpid was absent. Masters then get 0; others get their own member
                // department.
                int deptid = Request.GetInt("dpid", -1);
                if (deptid == -1)
                {
                    if (IsMaster) return 0;
                    deptid = this.memberdept.Id;
                }
                return deptid;
            }
        }
        /// <summary>
        ///  当前部门 
        /// </summary>
        protected DepartmentInfo deptinfo
        {
            get
            {
                // Not cached: every access runs a new query, and GetPath reads it several times.
                var dept = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", deptmentid).FirstOrDefault();
                if (dept == null) dept = new DepartmentInfo();
                return dept;
            }
        }
        /// <summary>
        /// 部门路径
        /// </summary>
        /// <param name="temp"></param>
        /// <param name="gap"></param>
        /// <returns></returns>
        protected string GetPath(string temp, string gap)
        {
            string path = string.Empty;
            // Ancestors come back ordered by Id, not by their order in AllParentId. The current
            // department is appended last; temp receives the id as {0} and the encoded name as
            // {1}, with gap between entries.
            if (!string.IsNullOrEmpty(deptinfo.AllParentId))
            {
                foreach (var d in ExecDepartment.Select().In(SqlLogic.And, "Id", deptinfo.AllParentId.Split(',')).OrderBy(Inter.Data.SqlQuery.SortType.Ascending, "Id"))
                {
                    path += (string.IsNullOrEmpty(path) ? string.Empty : gap) + string.Format(temp, d.Id, System.Web.HttpUtility.HtmlEncode(d.Name));
                }
            }
            path += (string.IsNullOrEmpty(path) ? string.Empty : gap) + string.Format(temp, this.deptinfo.Id, System.Web.HttpUtility.HtmlEncode(this.deptinfo.Name));
            return path;
        }

        protected bool IsChild(int pid)
        {
            // True when at least one department has pid as its ParentId.
            var menu = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "ParentId", pid).FirstOrDefault();
            return !(menu == null);
        }
        /// <summary>
        /// 下级部门
        /// </summary>
        protected DepartMentPageData deptlist
        {
            get
            {
                if (_deptlist == null)
                {
                    _deptlist = new DepartMentPageData(deptmentid, 1, 0, 0);
                }
                return _deptlist;
            }
        }

        void Delete()
        {
            int did = Request.GetInt("delid", 0);
            if (did > 0)
            {
                // Deletion stops if any member still belongs to the department or if its
                // DepartMentPageData list has any entries.
                var exec = ExecMember.Count().Where(SqlLogic.And, SqlComparison.Equal, "Department", did);
                exec.Realize();
                if ((int)exec.Result > 0) return;

                DepartMentPageData list = new DepartMentPageData(did, 1, 0, 0);
                if (list.list.Count() > 0) return;

                Delete(did);
                ExecDepartment.Remove().Where(SqlLogic.And, SqlComparison.Equal, "Id", did).Realize();
            }
        }
        void Delete(int deptid)
        {
            foreach (DepartmentInfo info in this.ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "ParentId", deptid))
            {
                Delete(info.Id);
                ExecDepartment.Remove().Where(SqlLogic.And, SqlComparison.Equal, "Id", deptid).Realize();
            }
        }
    }
}
