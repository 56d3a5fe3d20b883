/*
 * A web service that imports departments and members, linked by their Source values.
 * WriteDepartment finds the parent whose Source equals the given source and derives ParentId,
 * Depth and AllParentId from it. It then stores the new department with the caller's id as its
 * Source. WriteMember resolves its department the same way, salts and hashes the password, rejects
 * duplicate accounts and appends the member.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using AppBase.Model;
using Inter.Data.SqlQuery;
using Inter.Common;

namespace AppBase.Service
{
    /// <summary>
    /// LoadOaData 的摘要说明
    /// </summary>
    [WebService(Namespace = "http://tempuri.org/")]
    [SoapDocumentService(RoutingStyle = SoapServiceRoutingStyle.RequestElement)]
    [ToolboxItem(false)]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class LoadOaData : System.Web.Services.WebService
    {
        /// <summary>
        /// Cached for this service instance, whereas ExecMember creates a new Execution on every
        /// access.
        /// </summary>
        Execution<DepartmentInfo> _ExecDepartment = null;
        private Execution<DepartmentInfo> ExecDepartment
        {
            get
            {
                if (_ExecDepartment == null)
                    _ExecDepartment = new Execution<DepartmentInfo> ();
                return _ExecDepartment;
            }
        }

        private Execution<MemberInfo> ExecMember
        {
            get
            {
                return new Execution<MemberInfo>();
            }
        }

        [WebMethod]
        public bool WriteDepartment(string nm, string id, string source)
        {
            var parent = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Source", source).FirstOrDefault();
            DepartmentInfo dept = new DepartmentInfo();
            // An empty name is rejected before anything is written, although the parent lookup has
            // already run.
            if (string.IsNullOrEmpty(nm)) return false;
            // With no matching parent, the department becomes a root with ParentId 0 and Depth 1.
            dept.Name = nm; dept.ParentId = parent == null ? 0 : parent.Id;
            // AllParentId extends the parent's chain. For example, parent Id 7 with AllParentId
            // "1,3" gives "1,3,7", and a parent with an empty chain gives "7".
            dept.Depth = parent == null ? 1 : parent.Depth + 1; dept.AllParentId = parent == null ? string.Empty : string.IsNullOrEmpty(parent.AllParentId) ? parent.Id.ToString() : parent.AllParentId + "," + parent.Id.ToString();
            dept.Description = nm; dept.Source = id;
            var excr = ExecDepartment.Append(dept);
            excr.Realize();
            // Returns true whenever Append returned a non-null object, whatever Realize did.
            return excr == null ? false : true;
        }

        [WebMethod]
        public bool WriteMember(string account, string passkey, string name, string email, string mobile, string deptsource, string remark,int isXXTUSER,string usersource, string duty)
        {
            // A six-character salt is drawn from RandomCode.mixchar. PassKey stores Md5Hash of the
            // password followed by that salt, and the salt is saved alongside it.
            string salt = Inter.Common.RandomCode.Create(6, Inter.Common.RandomCode.mixchar);
            MemberInfo member = new MemberInfo();
            member.Account = account; member.PassKey = Encryptor.Md5Hash(passkey + salt, Encryptor.Md5Option.Cypher);
            member.Salt = salt; member.Name = string.IsNullOrEmpty(name)? "匿名人":name; member.Email = email;
            // An unknown deptsource gives Department 0 through GetDeptId.
            member.Mobile = mobile; member.Department = GetDeptId(deptsource);
            // Every imported member gets Rolse 3 and login.htm as its LoginPage.
            member.Rolse = 3; member.LoginPage = "login.htm"; member.Remark = remark; member.Source = usersource; member.Duty = duty;
            // Only the value 1 marks the member as IsXXTUSER; any other number gives false.
            member.IsXXTUSER = isXXTUSER==1?true:false;
            // Any existing row with the same Account makes the method return false without
            // writing.
            var excc = ExecMember.Count().Where(SqlLogic.And, SqlComparison.Equal, "Account", account);
            excc.Realize();
            if ((int)excc.Result > 0) return false;
            var excr = ExecMember.Append(member);
            excr.Realize();
            // True when the append produced a non-null Result.
            return excr.Result == null ? false : true;
        }
        
        /// <summary>
        /// Returns the Id of the first department whose Source equals source, or 0 when none
        /// matches.
        /// </summary>
        private int GetDeptId(string source)
        {
            var dept = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Source", source).FirstOrDefault();
            return dept == null ? 0 : dept.Id;
        }
    }
}
