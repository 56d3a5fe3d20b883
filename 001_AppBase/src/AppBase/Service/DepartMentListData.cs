/*
 * Web service that returns the child departments of a parent as one delimited string. The caller's
 * REMOTE_ADDR is read once when the service object is built. GetData answers only when
 * ServiceConfig accepts that address, and then lists the children as id|name pairs joined by
 * commas.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.Services;
using System.Collections.Generic;

using Inter.Common.Extensions;
using Inter.Data.SqlQuery;
using Inter.UI;
using AppBase.Model;
using AppBase.Config;

namespace AppBase.Service
{
    /// <summary>
    /// Summary description for DepartMentListData
    /// </summary>
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    [System.ComponentModel.ToolboxItem(false)]
    [System.Web.Services.Protocols.SoapDocumentService(RoutingStyle = System.Web.Services.Protocols.SoapServiceRoutingStyle.RequestElement)]
    public class DepartMentListData
        : System.Web.Services.WebService
    {
        private Execution<DepartmentInfo> _ExecDepartment;
        private Execution<DepartmentInfo> ExecDepartment
        {
            get
            {
                if (_ExecDepartment == null)
                    _ExecDepartment = new Execution<DepartmentInfo>();
                return _ExecDepartment;
            }
        }
        //服务访问限制
        string CustomerIP = string.Empty;
        public DepartMentListData()
        {
            // The client address is taken in the constructor, so it reflects the request that
            // created this instance.
            CustomerIP = GetCustomerIP();
        }

        /// <summary>
        /// 获取客户端IP地址
        /// </summary>
        public string GetCustomerIP()
        {

            //使用连接的实际来源地址，不采用客户端可自行设置的代理请求头
            return System.Web.HttpContext.Current.Request.ServerVariables["REMOTE_ADDR"].ToString();

        }

        [WebMethod]
        public string GetData(int pid)
        {
            Dictionary<int, string> dic = new Dictionary<int, string>();
            StringBuilder dataStr = new StringBuilder();
            //服务访问
            if (!ServiceConfig.Instance.isip(CustomerIP))
            {
                // A rejected address gets an empty string, the same answer as a parent with no
                // children.
                return string.Empty;
            }
            // A negative id is turned positive, so -5 queries parent 5. The query below also skips
            // departments whose Id is 1 or lower.
            pid = Math.Abs(pid);
            //部门资源
            var info = ExecDepartment.Select().Where(SqlLogic.AndAlso, SqlComparison.Equal, "ParentId", pid).And(SqlComparison.GreaterThan, "Id", 1);
            // Each child appends "id|name,", and the trailing comma is cut after the loop, so
            // children 3 "A" and 4 "B" give "3|A,4|B".
            foreach (DepartmentInfo inf in info)
            {
                dataStr.Append(inf.Id.ToString() + "|" + inf.Name + ",");
            }
            string get = dataStr.ToString();
            // The length check keeps Remove from failing when no child matched.
            if (get.Length > 0)
                get = get.Remove(get.Length - 1);
            return get;
        }
    }
}
