/*
 * Maps a row of the DepartmentGroup table: a database-generated Id, an integer Mid and a name.
 * Fresh instances start with Mid 0 and a placeholder name, so every non-null column already holds
 * a value before a row is stored.
 */
using System.Data;
using System.Data.Common;
using Inter.Data.Mapping;

namespace AppBase.Model
{
    //部门分组
    [Table("DepartmentGroup")]
    public class DepartmentGroupInfo : IDataModel<DepartmentGroupInfo>
    {
        #region private fields
        private int _Id;
        private int _Mid = 0;
        private string _Name = "新分组";
        #endregion

        public DepartmentGroupInfo() { }
        
        public DepartmentGroupInfo New()
        {
            return new DepartmentGroupInfo();
        }

        /// <summary>
        /// The Id is marked as set by the database; on a new instance the field starts at 0.
        /// </summary>
        [Column("Id", DbType = SqlDbType.Int,IsPrimaryKey=true, IsDbGenerated=true,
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

        [Column("Mid", DbType = SqlDbType.Int, AllowNull = false)]
        public int Mid
        {
            get
            {
                return _Mid;
            }
            set
            {
                _Mid = value;
            }
        }

        [Column("Name", DbType = SqlDbType.NVarChar, AllowNull = false)]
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
    }
}
