/*
 * Maps a row of the Department table. It covers the department's place in the tree, its login and
 * business pages, message-sending counters, report source, home-page visibility and ordering.
 * Every string field starts non-null and every column is declared non-null, so a fresh instance
 * already holds a value for each column. Both DateTime fields take the time the instance was
 * built. The FeedBack handler uses a new instance for its unknown-department fallback, where Id
 * stays 0.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using Inter.Data.Mapping;

namespace AppBase.Model
{
    //部门
    [Table("Department")]
    public class DepartmentInfo : IDataModel<DepartmentInfo>
    {
        #region private fields
        /// <summary>
        /// Left at 0 on a new instance; the column is the database-generated primary key.
        /// </summary>
        private int _Id;
        private int _ParentId = 0;
        private string _Name = string.Empty;
        private string _Description = string.Empty;
        /// <summary>
        /// A new department starts at depth 1 with ParentId 0.
        /// </summary>
        private int _Depth = 1;
        /// <summary>
        /// DateTime.Now is evaluated when each instance is constructed, and a value assigned
        /// afterwards replaces it.
        /// </summary>
        private DateTime _CreateTime = DateTime.Now;
        /// <summary>
        /// The only string field with a non-empty default. This column, AllParentId, FirstPage and
        /// Source map to VarChar, while Name and Description map to NVarChar.
        /// </summary>
        private string _LoginPage = "login.htm";
        /// <summary>
        /// Holds the parent ids as a single text value rather than as numbers.
        /// </summary>
        private string _AllParentId = string.Empty;
        private int _SendCount = 0;
        /// <summary>
        /// Like CreateTime, this starts as the construction time, paired with SendCount starting at
        /// 0.
        /// </summary>
        private DateTime _SendTime = DateTime.Now;
        private string _FirstPage = string.Empty;
        private string _Source = string.Empty;
        /// <summary>
        /// True by default, so new departments are shown unless the value is cleared.
        /// </summary>
        private bool _IsShow = true;
        private int _Odr = 0;
        #endregion

        public DepartmentInfo() { }
        
        public DepartmentInfo New()
        {
            return new DepartmentInfo();
        }

        //部门标识
        [Column("Id", DbType = SqlDbType.Int,IsPrimaryKey=true, IsDbGenerated = true,
            AllowNull = false)]
        public int Id
        {
            get
            {
                return _Id;
            }
            set
            {
                _Id = value;
            }
        }
        //父级部门标识
        [Column("ParentId", DbType = SqlDbType.Int,AllowNull = false)]
        public int ParentId
        {
            get
            {
                return _ParentId;
            }
            set
            {
                _ParentId = value;
            }
        }
        //部门名称
        [Column("Name", DbType = SqlDbType.NVarChar,AllowNull = false)]
        public string Name
        {
            get
            {
                return _Name;
            }
            set
            {
                _Name = value;
            }
        }
        //部门简介
        [Column("Description", DbType = SqlDbType.NVarChar, AllowNull = false)]
        public string Description
        {
            get
            {
                return _Description;
            }
            set
            {
                _Description = value;
            }
        }
        //部门深度
        [Column("Depth", DbType = SqlDbType.Int, AllowNull = false)]
        public int Depth
        {
            get
            {
                return _Depth;
            }
            set
            {
                _Depth = value;
            }
        }
        //创建时间
        [Column("CreateTime", DbType = SqlDbType.DateTime, AllowNull = false)]
        public DateTime CreateTime
        {
            get
            {
                return _CreateTime;
            }
            set
            {
                _CreateTime = value;
            }
        }
        //部门的登录页面 
        [Column("LoginPage", DbType = SqlDbType.VarChar, AllowNull = false)]
        public string LoginPage
        {
            get
            {
                return _LoginPage;
            }
            set
            {
                _LoginPage = value;
            }
        }
        //所有顶级父栏目标识
        [Column("AllParentId", DbType = SqlDbType.VarChar, AllowNull = false)]
        public string AllParentId
        {
            get
            {
                return _AllParentId;
            }
            set
            {
                _AllParentId = value;
            }
        }
        //短信发送条数
        [Column("SendCount", DbType = SqlDbType.Int, AllowNull = false)]
        public int SendCount
        {
            get
            {
                return _SendCount;
            }
            set
            {
                _SendCount = value;
            }
        }
        //短信发送时间
        [Column("SendTime", DbType = SqlDbType.DateTime, AllowNull = false)]
        public DateTime SendTime
        {
            get
            {
                return _SendTime;
            }
            set
            {
                _SendTime = value;
            }
        }
        //业务目标页面
        [Column("FirstPage",DbType=SqlDbType.VarChar,AllowNull=false)]
        public string FirstPage
        {
            get
            {
                return _FirstPage;
            }
            set
            {
                _FirstPage = value;
            }
        }
        //报表资源
        [Column("Source", DbType = SqlDbType.VarChar, AllowNull = false)]
        public string Source
        {
            get
            {
                return _Source;
            }
            set
            {
                _Source = value;
            }
        }
        //是否首页展示
        [Column("IsShow", DbType = SqlDbType.Bit, AllowNull = false)]
        public bool IsShow
        {
            get
            {
                return _IsShow;
            }
            set
            {
                _IsShow = value;
            }
        }
        //业务排序
        [Column("Odr", DbType = SqlDbType.Int, AllowNull = false)]
        public int Odr
        {
            get
            {
                return _Odr;
            }
            set
            {
                _Odr = value;
            }
        }
    }
}
