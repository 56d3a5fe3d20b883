/*
 * Maps a back-office menu record to the Menu table. Each Column attribute gives the column name,
 * its SQL type and whether it may be null, and Id is the primary key that the database generates.
 * The Entity enum is stored in a TinyInt column, which matches its byte base type. New returns a
 * fresh instance that carries the default field values.
 */
using System;
using System.Data;
using Inter.Data.Mapping;

namespace AppBase.Model
{
    /// <summary>
    /// 菜单打开方式
    /// </summary>
    public enum Entity : byte
    {
    }

    //后台菜单
    [Table("Menu")]
    public class MenuInfo : IDataModel<MenuInfo>
    {
        #region private fields
        /// <summary>
        /// Stays 0 on a new object; IsDbGenerated marks it as a value the database assigns on
        /// insert.
        /// </summary>
        private int _Id;
        private string _Name = string.Empty;
        /// <summary>
        /// Starts at 0 unless a parent is set.
        /// </summary>
        private int _ParentId = 0;
        private string _Title = string.Empty;
        private string _Href = string.Empty;
        /// <summary>
        /// A new record defaults to a 600 by 500 window and to Show true unless these are set.
        /// </summary>
        private int _Width = 600;
        private int _Height = 500;
        private bool _Show = true;
        /// <summary>
        /// Starts at the enum's zero value and is stored through the TinyInt column.
        /// </summary>
        private Entity _Entity;
        private string _Aleph = string.Empty;
        /// <summary>
        /// CreateTime and UpdateTime both default to the local time at construction, so their
        /// non-null columns get a value even when the caller sets neither.
        /// </summary>
        private DateTime _CreateTime = DateTime.Now;
        private DateTime _UpdateTime = DateTime.Now;
        private int _Odr = 0;
        #endregion

        public MenuInfo() { }

        /// <summary>
        /// Returns a new default instance that takes none of this object's values.
        /// </summary>
        public MenuInfo New()
        {
            return new MenuInfo();
        }

        //菜单标识
        [Column("Id", DbType = SqlDbType.Int, IsPrimaryKey = true, IsDbGenerated = true, AllowNull = false)]
        public int Id { get { return _Id; } set { _Id = value; } }
        //菜单名称
        [Column("Name", DbType = SqlDbType.NVarChar, AllowNull = false)]
        public string Name { get { return _Name; } set { _Name = value; } }
        //父级菜单标识
        [Column("ParentId", DbType = SqlDbType.Int, AllowNull = false)]
        public int ParentId { get { return _ParentId; } set { _ParentId = value; } }
        //菜单标题
        [Column("Title", DbType = SqlDbType.NVarChar, AllowNull = false)]
        public string Title { get { return _Title; } set { _Title = value; } }
        //链接地址
        [Column("Href", DbType = SqlDbType.VarChar, AllowNull = false)]
        public string Href { get { return _Href; } set { _Href = value; } }
        //窗口宽度
        [Column("Width", DbType = SqlDbType.Int, AllowNull = false)]
        public int Width { get { return _Width; } set { _Width = value; } }
        //窗口高度
        [Column("Height", DbType = SqlDbType.Int, AllowNull = false)]
        public int Height { get { return _Height; } set { _Height = value; } }
        //是否显示
        [Column("Show", DbType = SqlDbType.Bit, AllowNull = false)]
        public bool Show { get { return _Show; } set { _Show = value; } }
        //打开方式
        [Column("Entity", DbType = SqlDbType.TinyInt, AllowNull = false)]
        public Entity Entity { get { return _Entity; } set { _Entity = value; } }
        //名称首字母
        [Column("Aleph", DbType = SqlDbType.VarChar, AllowNull = false)]
        public string Aleph { get { return _Aleph; } set { _Aleph = value; } }
        //创建时间
        [Column("CreateTime", DbType = SqlDbType.DateTime, AllowNull = false)]
        public DateTime CreateTime { get { return _CreateTime; } set { _CreateTime = value; } }
        //更新时间
        [Column("UpdateTime", DbType = SqlDbType.DateTime, AllowNull = false)]
        public DateTime UpdateTime { get { return _UpdateTime; } set { _UpdateTime = value; } }
        //排序
        [Column("Odr", DbType = SqlDbType.Int, AllowNull = false)]
        public int Odr { get { return _Odr; } set { _Odr = value; } }
    }
}
