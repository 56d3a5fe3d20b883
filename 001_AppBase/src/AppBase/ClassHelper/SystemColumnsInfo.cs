/*
 * Maps a row of a table named COLUMNS that describes database columns: catalog, table name, column
 * name, data type, nullability and default. The mapped column names match those of the standard
 * information schema COLUMNS view. Only TABLE_CATALOG is flagged as primary key, and all six
 * columns are declared non-null. New() hands back a fresh instance with the same defaults as the
 * constructor.
 */
using System;
using System.Data;

using Inter.Data.Mapping;
using Inter.Common.Extensions;
using AppBase.Agent.Signon;
using Inter.Common.Cache;

namespace AppBase.ClassHelper
{
    [Table("COLUMNS")]
    public class SystemColumnsInfo : IDataModel<SystemColumnsInfo>
    {
        public SystemColumnsInfo() { }

        public SystemColumnsInfo New()
        {
            return new SystemColumnsInfo();
        }

        /// <summary>
        /// 数据库名
        /// </summary>
        private string _TABLE_CATALOG;
        [Column("TABLE_CATALOG", DbType = SqlDbType.NVarChar, IsPrimaryKey = true
            , AllowNull = false, IsDbGenerated = false)]
        public string TABLE_CATALOG
        {
            get
            {
                return _TABLE_CATALOG;
            }
            set
            {
                _TABLE_CATALOG = value;
            }
        }

        private string _TabName;
        /// <summary>
        /// The property is called TabName but maps the TABLE_NAME column.
        /// </summary>
        [Column("TABLE_NAME", DbType = SqlDbType.NVarChar
            , AllowNull = false)]
        public string TabName
        {
            get
            {
                return _TabName;
            }
            set
            {
                _TabName = value;
            }
        }

        private string _Name;
        [Column("COLUMN_NAME", DbType = SqlDbType.NVarChar
            , AllowNull = false)]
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

        private string _Type;
        [Column("DATA_TYPE", DbType = SqlDbType.NVarChar
            , AllowNull = false)]
        public string Type
        {
            get
            {
                return _Type;
            }
            set
            {
                _Type = value;
            }
        }

        /// <summary>
        /// A new instance reports "YES" here until a value is assigned; the value stays a string
        /// rather than a bool.
        /// </summary>
        private string _IS_NULLABLE = "YES";
        [Column("IS_NULLABLE", DbType = SqlDbType.NVarChar
            , AllowNull = false)]
        public string IS_NULLABLE
        {
            get
            {
                return _IS_NULLABLE;
            }
            set
            {
                _IS_NULLABLE = value;
            }
        }

        private string _COLUMN_DEFAULT;
        /// <summary>
        /// Exposed as Default although the mapped column is COLUMN_DEFAULT. The field has no
        /// initializer, so a new instance holds null here.
        /// </summary>
        [Column("COLUMN_DEFAULT", DbType = SqlDbType.NVarChar
            , AllowNull = false)]
        public string Default
        {
            get
            {
                return _COLUMN_DEFAULT;
            }
            set
            {
                _COLUMN_DEFAULT = value;
            }
        }
    }
}
