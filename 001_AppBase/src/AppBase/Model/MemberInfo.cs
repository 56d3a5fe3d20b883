/*
 * Maps one row of the Member table to an object. The Table and Column attributes tie each mapped
 * property to a column name and SQL type, and every property reads and writes a private field
 * whose initializer gives a new instance its starting value. New is the IDataModel factory that
 * returns a blank instance. PassWord and Menu carry no Column attribute, unlike the other
 * properties. MemberChange updates the Name, Mobile, Email, Remark and Receiving columns by name
 * and filters on Id.
 */
using System;
using System.Data;
using System.Collections.Generic;
using Inter.Data.Mapping;
using System.Data.Common;
namespace AppBase.Model
{

	[Table("Member")]
	public class MemberInfo : IDataModel<MemberInfo>
	{
		private int _Id;
		/// <summary>
		/// Strings start empty rather than null, in line with AllowNull = false on their columns.
		/// </summary>
		private string _Name = string.Empty;

		private string _Account = string.Empty;
		private string _Email = string.Empty;
		private string _PassKey = string.Empty;
		private string _PassWord = string.Empty;
		/// <summary>
		/// The "N" format gives 32 hex digits with no hyphens, and Remove(6) keeps the first six,
		/// so each new instance starts with its own six-character hexadecimal salt.
		/// </summary>
		private string _Salt = Guid.NewGuid().ToString("N").Remove(6);
		/// <summary>
		/// Guid.Empty is the starting value until a real Guid is assigned.
		/// </summary>
		private Guid _Certify = Guid.Empty;
		private bool _Locked = false;
		/// <summary>
		/// Both times take DateTime.Now, the server's local time, when the object is created.
		/// </summary>
		private DateTime _Regtime = DateTime.Now;
		private DateTime _Logintime = DateTime.Now;
		private string _Loginip = "0.0.0.0";
		private int _Logincount = 0;
		private string _Mobile = string.Empty;
		private int _Department = 0;
		private int _Rolse = 0;
		private string _MgmtMenu = string.Empty;
		private bool _IsTable = false;
		private bool _IdiskOpen = false;
		private decimal _IdiskSize = 0;
		private string _LoginPage = "login.htm";
		private string _Source = string.Empty;
		private string _Remark = string.Empty;
		/// <summary>
		/// Receiving starts true; MemberChange step 4 writes this column.
		/// </summary>
		private bool _Receiving = true;
		private int _SendCount = 0;
        private bool _IsXXTUSER = false;
        private string _Duty = string.Empty;
        private int _Odr = 0;

        /// <summary>
        /// The list starts empty rather than null, so Menu can be added to without a null check.
        /// </summary>
        private List<int> _Menu = new List<int>();

		public MemberInfo()
		{ }

		/// <summary>
		/// 实现IDataModel接口实例化方法
		/// <return>返回MemberInfo实例</return>
		/// </summary>
		public MemberInfo New()
		{
			return new MemberInfo();
		}
		/// <summary>
		/// Id is generated by the database and is the primary key; the handlers select rows with an
		/// Equal match on "Id".
		/// </summary>
		[Column("Id", IsDbGenerated = true, IsPrimaryKey = true, DbType = SqlDbType.Int, AllowNull = false)]
		public int Id
		{
			get { return _Id; }
			set { _Id = value; }
		}
		[Column("Name" , DbType = SqlDbType.VarChar,AllowNull=false)]
		public string Name
		{
			get { return _Name; }
			set { _Name = value; }
		}
		[Column("Account" ,DbType = SqlDbType.VarChar ,AllowNull=false)]
		public string Account
		{
			get { return _Account; }
			set { _Account = value; }
		}
		[Column("Email", DbType = SqlDbType.VarChar, AllowNull = false)]
		public string Email
		{
			get { return _Email; }
			set { _Email = value; }
		}
		[Column("PassKey", DbType = SqlDbType.VarChar, AllowNull = false)]
		public string PassKey
		{
			get { return _PassKey; }
			set { _PassKey = value; }
		}
		/// <summary>
		/// PassWord is the only string property without a Column attribute.
		/// </summary>
		public string PassWord
		{
			get { return _PassWord; }
			set { _PassWord = value; }
		}
		[Column("Salt", DbType = SqlDbType.VarChar, AllowNull = false)]
		public string Salt
		{
			get { return _Salt; }
			set { _Salt = value; }
		}
		[Column("Certify", DbType = SqlDbType.UniqueIdentifier, AllowNull = false)]
		public Guid Certify
		{
			get { return _Certify; }
			set { _Certify = value; }
		}
		[Column("Locked" , DbType = SqlDbType.Bit,AllowNull=false)]
		public bool Locked
		{
			get { return _Locked; }
			set { _Locked = value; }
		}
		[Column("RegTime" , DbType = SqlDbType.DateTime,AllowNull=false)]
		public DateTime RegTime
		{
			get { return _Regtime; }
			set { _Regtime = value; }
		}
		[Column("LoginTime" , DbType = SqlDbType.DateTime,AllowNull=false)]
		public DateTime LoginTime
		{
			get { return _Logintime; }
			set { _Logintime = value; }
		}
		[Column("LoginIp" , DbType = SqlDbType.VarChar,AllowNull=false)]
		public string LoginIp
		{
			get { return _Loginip; }
			set { _Loginip = value; }
		}
		[Column("LoginCount" , DbType = SqlDbType.Int,AllowNull=false)]
		public int LoginCount
		{
			get { return _Logincount; }
			set { _Logincount = value; }
		}
		[Column("Mobile" , DbType = SqlDbType.VarChar,AllowNull=false)]
		public string Mobile
		{
			get { return _Mobile; }
			set { _Mobile = value; }
		}
		[Column("Department" , DbType = SqlDbType.Int,AllowNull=false)]
		public int Department
		{
			get { return _Department; }
			set { _Department = value; }
		}
		/// <summary>
		/// The spelling Rolse is used for both the property and the column name, so queries by name
		/// must use it as written.
		/// </summary>
		[Column("Rolse" , DbType = SqlDbType.Int,AllowNull=false)]
        public int Rolse
		{
			get { return _Rolse; }
			set { _Rolse = value; }
		}
		[Column("MgmtMenu" , DbType = SqlDbType.VarChar,AllowNull=false)]
		public string MgmtMenu
		{
			get { return _MgmtMenu; }
			set { _MgmtMenu = value; }
		}

		[Column("IsTable" , DbType = SqlDbType.Bit, AllowNull = false)]
		public bool IsTable
		{
			get { return _IsTable; }
			set { _IsTable = value; }
		}

        [Column("IdiskOpen", DbType = SqlDbType.Bit, AllowNull = false)]
        public bool IdiskOpen
        {
            get { return _IdiskOpen; }
            set { _IdiskOpen = value; }
        }
        /// <summary>
        /// IdiskSize is mapped as Decimal and starts at 0.
        /// </summary>
        [Column("IdiskSize", DbType = SqlDbType.Decimal, AllowNull = false)]
        public decimal IdiskSize
        {
            get { return _IdiskSize; }
            set { _IdiskSize = value; }
        }
		[Column("LoginPage" , DbType = SqlDbType.VarChar,AllowNull=false)]
		public string LoginPage
		{
			get { return _LoginPage; }
			set { _LoginPage = value; }
		}
		[Column("Source" , DbType = SqlDbType.VarChar,AllowNull=false)]
		public string Source
		{
			get { return _Source; }
			set { _Source = value; }
		}
		/// <summary>
		/// Remark and Duty use NVarChar, while the other text columns use VarChar.
		/// </summary>
		[Column("Remark" , DbType = SqlDbType.NVarChar,AllowNull=false)]
		public string Remark
		{
			get { return _Remark; }
			set { _Remark = value; }
		}
		[Column("Receiving" , DbType = SqlDbType.Bit,AllowNull=false)]
		public bool Receiving
		{
			get { return _Receiving; }
			set { _Receiving = value; }
		}
		[Column("SendCount" , DbType = SqlDbType.Int,AllowNull=false)]
		public int SendCount
		{
			get { return _SendCount; }
			set { _SendCount = value; }
		}
		[Column("IsXXTUSER" , DbType = SqlDbType.Bit,AllowNull=false)]
        public bool IsXXTUSER
		{
			get { return _IsXXTUSER; }
			set { _IsXXTUSER = value; }
        }
        /// <summary>
        /// 职务
        /// </summary>
        [Column("Duty", DbType = SqlDbType.NVarChar, AllowNull = false)]
        public string Duty
        {
            get { return _Duty; }
            set { _Duty = value; }
        }
        /// <summary>
        /// 排序
        /// </summary>
        [Column("Odr", DbType = SqlDbType.Int, AllowNull = false)]
        public int Odr
        {
            get { return _Odr; }
            set { _Odr = value; }
        }
       
        /// <summary>
        /// Menu is a list of ints with no Column attribute, so it is not declared as a column.
        /// </summary>
        public List<int> Menu
        {
            get { return _Menu; }
            set { _Menu = value; }
        }
	}

}
