/*
 * Maps one row of the DeparttmentGroupToDept table, holding Mid, Gid and DeptId integers and a
 * Name, with Id generated by the database as the primary key.
 */
using System.Data;
using Inter.Data.Mapping;

namespace AppBase.Model
{
    [Table("DeparttmentGroupToDept")]
    public class DeparttmentGroupToDeptInfo
        : IDataModel<DeparttmentGroupToDeptInfo>
    {
        public DeparttmentGroupToDeptInfo()
        { }

        /// <summary>
        /// New gives the generic IDataModel interface a way to create fresh instances.
        /// </summary>
        public DeparttmentGroupToDeptInfo New()
        {
            return new DeparttmentGroupToDeptInfo();
        }

        int _Id;
        [Column("Id", DbType = SqlDbType.Int, AllowNull = false, IsDbGenerated = true, IsPrimaryKey = true)]
        public int Id
        {
            get { return _Id; }
            set { _Id = value; }
        }

        int _Mid = 0;
        [Column("Mid", DbType = SqlDbType.Int, AllowNull = false)]
        public int Mid
        {
            get { return _Mid; }
            set { _Mid = value; }
        }

        int _Group = 0;
        /// <summary>
        /// The Group property is stored in the Gid column, and Department in DeptId, so the
        /// property and column names differ for these two.
        /// </summary>
        [Column("Gid", DbType = SqlDbType.Int, AllowNull = false)]
        public int Group
        {
            get { return _Group; }
            set { _Group = value; }
        }

        /// <summary>
        /// A new row is named 新分组 unless Name is set.
        /// </summary>
        string _Name = "新分组";
        [Column("Name", DbType = SqlDbType.NVarChar, AllowNull = false)]
        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        int _Department;
        [Column("DeptId", DbType = SqlDbType.Int, AllowNull = false)]
        public int Department
        {
            get { return _Department; }
            set { _Department = value; }
        }
    }
}
