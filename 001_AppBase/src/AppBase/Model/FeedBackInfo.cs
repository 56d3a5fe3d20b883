/*
 * Data model mapped to the FeedBack table. Each property's Column attribute gives the column name,
 * SQL type and nullability, with Id as the uniqueidentifier primary key. New() supplies fresh
 * instances for the generic IDataModel contract. The field initializers give every string column a
 * non-null default, matching AllowNull = false.
 */
using System;
using Inter.Data.Mapping;
using System.Data;

namespace AppBase.Model
{
    [Table("FeedBack")]
    public class FeedBackInfo : IDataModel<FeedBackInfo>
    {

        public FeedBackInfo()
		{}

		public FeedBackInfo New()
		{
			return new FeedBackInfo();
		}


		#region Properties

		/// <summary>
		/// Nothing here assigns the Id, so a new record holds Guid.Empty until a caller sets it.
		/// </summary>
		private Guid _Id;
		/// <summary>
		/// ID
		/// </summary>
		[Column("Id", DbType = SqlDbType.UniqueIdentifier, AllowNull = false, IsPrimaryKey = true)]
		public Guid Id
		{
			get { return _Id; }
			set { _Id = value; }
		}


		/// <summary>
		/// DepartMentFeedBacksPageData matches this value against the ids of a department's
		/// members.
		/// </summary>
		private int _Mid = 0;
		/// <summary>
		/// Mid
		/// </summary>
		[Column("Mid", DbType = SqlDbType.Int, AllowNull = false)]
		public int Mid
		{
			get { return _Mid; }
			set { _Mid = value; }
		}


		/// <summary>
		/// Mapped with length 20, so the column holds titles of up to 20 characters.
		/// </summary>
		private string _Title = string.Empty;
		/// <summary>
		/// 标题
		/// </summary>
		[Column("Title", DbType = SqlDbType.NVarChar, Length = 20, AllowNull = false)]
		public string Title
		{
			get { return _Title; }
			set { _Title = value; }
		}


		private string _Content = string.Empty;
		/// <summary>
		/// 内容
		/// </summary>
		[Column("Content", DbType = SqlDbType.NVarChar, AllowNull = false)]
		public string Content
		{
			get { return _Content; }
			set { _Content = value; }
		}


		/// <summary>
		/// Defaults to the server's local time at construction; the page data sorts on this column,
		/// newest first.
		/// </summary>
		private DateTime _CreateTime = DateTime.Now;
		/// <summary>
		/// 创建时间
		/// </summary>
		[Column("CreateTime", DbType = SqlDbType.DateTime, AllowNull = false)]
		public DateTime CreateTime
		{
			get { return _CreateTime; }
			set { _CreateTime = value; }
		}


		private int _BackCount = 0;
		/// <summary>
		/// BackCount
		/// </summary>
		[Column("BackCount", DbType = SqlDbType.Int, AllowNull = false)]
		public int BackCount
		{
			get { return _BackCount; }
			set { _BackCount = value; }
		}


		/// <summary>
		/// Starts as a single comma. Entries wrapped in commas, as in ",5,12,", let
		/// DepartMentFeedBacksPageData match one id by searching for ",12,".
		/// </summary>
		private string _WbMid = @",";
		/// <summary>
		/// WbMid
		/// </summary>
		[Column("WbMid", DbType = SqlDbType.VarChar, AllowNull = false)]
		public string WbMid
		{
			get { return _WbMid; }
			set { _WbMid = value; }
		}


		private bool _Recycle = false;
		/// <summary>
		/// 回收站
		/// </summary>
		[Column("Recycle", DbType = SqlDbType.Bit, AllowNull = false)]
		public bool Recycle
		{
			get { return _Recycle; }
			set { _Recycle = value; }
		}


		#endregion

    }
}
