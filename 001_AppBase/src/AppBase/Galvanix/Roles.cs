/*
 * Management page for roles, open to masters or to members holding the menu id configured under
 * "JSGL". After base validation, three handlers run in order. Option creates or updates a role
 * from posted fields. RolesMember assigns posted member ids to a role. Delete removes the role
 * named by the rolesid request value. The roles property loads the role selected by the id request
 * value, or a new RolesInfo when none matches.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using AppBase.Model;
using Inter.Data.SqlQuery;
using Inter.Data;
using System.Data;
using Inter.UI;
using Inter.Common;
using Inter.Common.Extensions;
using AppBase.Agent.Signon;
using AppBase.Accessor;
using AppBase.Config;
using System.Web;

namespace AppBase.Galvanix
{
    public class Roles : MgmtBase
    {
        private RolesInfo _roles;

        protected override bool EnableValidateOption
        {
            get
            {
                return IsMaster || CheckMenu(ValidateConfig.Instance.GetVal("JSGL"));
            }
        }

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            Option();
            RolesMember();
            Delete();
        }

        private int id
        {
            get
            {
                // Read from the request on every access; Option uses the posted Id instead.
                return Request.GetInt("id");
            }
        }

        protected RolesInfo roles
        {
            get
            {
                if (_roles == null)
                {
                    _roles = ExecRoles.Select().Where(SqlLogic.And, SqlComparison.Equals, "Id", id).FirstOrDefault();
                    if (_roles == null)
                        _roles = new RolesInfo();
                }
                return _roles;
            }
        }

        protected List<string> MenuList
        {
            get
            {
                // Menu is stored wrapped in commas. For example, ",3,7," splits into "", "3", "7",
                // "", so the list has empty strings at both ends.
                return roles.Menu.Split(',').ToList();
            }
        }

        private void Option()
        {
            if (!Request.PostBoolean("act")) return;

            int id = Request.PostInt("Id", 0);
            string name = Request.PostString("Name", string.Empty).HoldReadability(20);
            if (string.IsNullOrEmpty(name))
            {
                return;
            }
            string description = Request.PostString("Description", string.Empty).HoldReadability(100);

            string menu = Request.PostString("Menu", string.Empty);
            // Wraps the posted list so "3,7" is stored as ",3,7,"; an empty value stays empty.
            if (!string.IsNullOrEmpty(menu))
                menu = "," + menu + ",";

            RolesInfo m = new RolesInfo();
            m.Name = name;
            m.Description = description;
            m.Menu = menu;
            m.CreateTime = DateTime.Now;
            ExecuteResult result;

            // Id 0 means a new role. An existing role with the same name stops the insert quietly,
            // leaving Sucess false.
            if (id == 0)
            {
                result = ExecRoles.Count().Where(SqlLogic.And, SqlComparison.Equals, "Name", name);
                result.Realize();
                if ((int)result.Result != 0) return;

                result = ExecRoles.Append(m);
                result.Realize();
                // Success here means Append returned a non-null result.
                this.Sucess = result.Result != null;
            }

            // A positive id updates only name, description and menu, so CreateTime is left
            // unchanged; a negative id does nothing.
            if (id > 0)
            {
                result = ExecRoles.Update("Name,Description,Menu", name, description, menu)
                    .Where(SqlLogic.And, SqlComparison.Equals, "Id", id);
                result.Realize();
                this.Sucess = (int)result.Result > 0;
            }

        }

        private DataQuery<RolesInfo> _roleslist;
        protected DataQuery<RolesInfo> roleslist
        {
            get
            {
                if (_roleslist == null)
                    _roleslist = ExecRoles.Select();

                return _roleslist;
            }
        }

        private void Delete()
        {
            // Runs whenever the rolesid value is positive; it does not check act and does not
            // change Sucess.
            int rolesid = Request.GetInt("rolesid", 0);
            if (rolesid > 0)
            {
                ExecRoles.Remove().Where(SqlLogic.And, SqlComparison.Equals, "Id", rolesid).Realize();
            }
        }

        private void RolesMember()
        {
            if (!Request.PostBoolean("actrolse")) return;

            int rolseid = Request.PostInt("rolseid", 0);
            if (rolseid == 0) return;

            IEnumerable<int> Uid = Request.PostIntEnum("Uid");

            // No posted member ids means nothing is updated and Sucess stays false.
            if (Uid.Count() == 0) return;

            Execution<MemberInfo> ex = new Execution<MemberInfo>();
            // One update is issued per member id, each executed at once. Sucess becomes true after
            // the loop whatever the affected row counts were.
            foreach (var id in Uid)
            {
                ex.Update("Rolse", rolseid).Where(SqlLogic.And, SqlComparison.Equals, "Id", id).Realize();
            }
            this.Sucess = true;
        }
    }
}
