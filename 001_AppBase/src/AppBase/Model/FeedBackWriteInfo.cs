/*
 * Maps one row of the FeedBackWrite table for the Inter.Data mapping layer. Each property's Column
 * attribute names the column, its SQL type and whether null is allowed. New gives the mapper a
 * fresh instance to fill. Id is the primary key and is not marked database-generated, and the
 * class does not create a value for it, so callers set it before insert.
 */
using System;
using Inter.Data.Mapping;
using System.Data;

namespace AppBase.Model
{
    [Table("FeedBackWrite")]
    public class FeedBackWriteInfo : IDataModel<FeedBackWriteInfo>
    {
        private Guid _Id;
        private Guid _Fid;
        private int _Mid = 0;
        private string _Content = string.Empty;
        /// <summary>
        /// Takes the time the object is created, not the time the row is written.
        /// </summary>
        private DateTime _CreateTime = DateTime.Now;
        /// <summary>
        /// New rows start with Recycle false, stored in a Bit column.
        /// </summary>
        private bool _Recycle = false;

        public FeedBackWriteInfo()
        {

        }

        public FeedBackWriteInfo New()
        {
            return new FeedBackWriteInfo();
        }

        [Column("Id", IsPrimaryKey = true, DbType = SqlDbType.UniqueIdentifier, AllowNull = false)]
        public Guid Id
        {
            get { return _Id; }
            set { _Id = value; }
        }

        [Column("Fid", DbType = SqlDbType.UniqueIdentifier, AllowNull = false)]
        public Guid Fid
        {
            get { return _Fid; }
            set { _Fid = value; }
        }

        /// <summary>
        /// An int column that defaults to 0 on new objects.
        /// </summary>
        [Column("Mid", DbType = SqlDbType.Int, AllowNull = false)]
        public int Mid
        {
            get { return _Mid; }
            set { _Mid = value; }
        }

        [Column("Content", DbType = SqlDbType.NVarChar, AllowNull = false)]
        public string Content
        {
            get { return _Content; }
            set { _Content = value; }
        }

        [Column("CreateTime", DbType = SqlDbType.DateTime, AllowNull = false)]
        public DateTime CreateTime
        {
            get { return _CreateTime; }
            set { _CreateTime = value; }
        }

        [Column("Recycle", DbType = SqlDbType.Bit, AllowNull = false)]
        public bool Recycle
        {
            get { return _Recycle; }
            set { _Recycle = value; }
        }
    }
}
