/*
 * Maps one row of the SendMessage table: sender account, port number, destination mobile and
 * content, plus a Guid Eid. Id is marked IsDbGenerated, so the database supplies it. Eid gets a
 * new Guid for each object from its initializer. Text columns declare their lengths: 15, 20, 12
 * and 500.
 */
using System;
using Inter.Data.Mapping;
using System.Data;

namespace AppBase.Model
{
    [Table("SendMessage")]
    public class SendMessageInfo : IDataModel<SendMessageInfo>
    {
        private int _id;
        /// <summary>
        /// Account, port and content start with fixed values that apply whenever a caller does not
        /// set them.
        /// </summary>
        private string _corpaccount = "CORP_ACCOUNT";
        private string _spnumber = "10600000000";
        private string _mobile = string.Empty;
        private string _content = "信息无效您可以忽略。";
        /// <summary>
        /// Each object, including those from New, starts with its own Eid, so separately created
        /// messages differ unless a caller overwrites it.
        /// </summary>
        private Guid _Eid = Guid.NewGuid();

        public SendMessageInfo()
        {

        }

        public SendMessageInfo New()
        {
            return new SendMessageInfo();
        }

        /// <summary>
        /// The column name is lowercase "id" even though the property is Id.
        /// </summary>
        [Column("id", IsPrimaryKey = true, IsDbGenerated = true, DbType = SqlDbType.Int, AllowNull = false)]
        public int Id
        {
            get { return _id; }
            set { _id = value; }
        }

        /// <summary>
        /// 发送帐号
        /// </summary>
        [Column("corpaccount", DbType = SqlDbType.VarChar, Length = 15, AllowNull = false)]
        public string Corpaccount
        {
            get { return _corpaccount; }
            set { _corpaccount = value; }
        }

        /// <summary>
        /// 端口号
        /// </summary>
        [Column("spnumber", DbType = SqlDbType.VarChar, Length = 20, AllowNull = true)]
        public string Spnumber
        {
            get { return _spnumber; }
            set { _spnumber = value; }
        }

        /// <summary>
        /// 目的手机
        /// </summary>
        [Column("mobile", DbType = SqlDbType.VarChar, Length = 12, AllowNull = false)]
        public string Mobile
        {
            // Declared as VarChar of length 12 and not null; it starts as an empty string.
            get { return _mobile; }
            set { _mobile = value; }
        }

        /// <summary>
        /// 输入字定义的内容
        /// </summary>
        [Column("content", DbType = SqlDbType.VarChar, Length = 500, AllowNull = true)]
        public string Content
        {
            get { return _content; }
            set { _content = value; }
        }

        [Column("Eid", DbType = SqlDbType.UniqueIdentifier, AllowNull = false)]
        public Guid Eid
        {
            get { return _Eid; }
            set { _Eid = value; }
        }
    }
}
