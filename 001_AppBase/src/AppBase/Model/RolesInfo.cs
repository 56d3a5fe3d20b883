/*
 * Data model mapped by attributes to the Roles table, with one property per column. The mapping
 * layer creates instances through New, which IDataModel requires, and reads the Column attributes
 * for name, type, nullability and key.
 */
namespace AppBase.Model
{
    using System;
    using System.Data;
    using Inter.Data.Mapping;

    [TableAttribute("Roles")]
    public class RolesInfo : IDataModel<RolesInfo>
    {
        #region 构造

        public RolesInfo() { }

        /// <summary>
        /// Factory used by the mapping layer to make fresh rows without reflection on the
        /// constructor.
        /// </summary>
        public RolesInfo New()
        {
            return new RolesInfo();
        }
        #endregion

        #region 私有变量
        private Int32 _Id;
        private String _Name = string.Empty;
        private String _Description = string.Empty;
        /// <summary>
        /// Defaults to the time the object is built, so a new role appended without setting it
        /// records its creation moment; the strings default to empty to satisfy AllowNull = false.
        /// </summary>
        private DateTime _CreateTime = DateTime.Now;
        private String _Menu = string.Empty;
        #endregion

        #region 公开属性

        ///<summary>
        ///[Id]
        ///</summary>
        [ColumnAttribute("Id", DbType = SqlDbType.Int, IsDbGenerated = true, IsPrimaryKey = true, AllowNull = false)]
        public Int32 Id { get { return this._Id; } set { this._Id = value; } }

        ///<summary>
        ///[Name]
        ///</summary>
        [ColumnAttribute("Name", DbType = SqlDbType.NVarChar, AllowNull = false)]
        public String Name { get { return this._Name; } set { this._Name = value; } }

        ///<summary>
        ///[Description]
        ///</summary>
        [ColumnAttribute("Description", DbType = SqlDbType.NVarChar, AllowNull = false)]
        public String Description { get { return this._Description; } set { this._Description = value; } }

        ///<summary>
        ///[CreateTime]
        ///</summary>
        [ColumnAttribute("CreateTime", DbType = SqlDbType.DateTime, AllowNull = false)]
        public DateTime CreateTime { get { return this._CreateTime; } set { this._CreateTime = value; } }

        ///<summary>
        ///[Menu]
        ///</summary>
        [ColumnAttribute("Menu", DbType = SqlDbType.VarChar, AllowNull = false)]
        public String Menu { get { return this._Menu; } set { this._Menu = value; } }
        #endregion
    }
}
