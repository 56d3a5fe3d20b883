/*
 * Generates C# model class source for a SQL Server table from its information_schema columns. On
 * init, if the posted act flag is true, it wraps the generated class in the posted namespace. It
 * can also write the result to a folder under the application's physical path. modelClass holds
 * the source text, and FileSavePath holds a status message for the page. GetTableName supplies the
 * table choices as HTML option elements.
 */
using System;
using System.Web;
using System.Text;
using AppBase.Config;
using Inter.Common.Extensions;
using System.Data.SqlClient;
using Inter.Data;
using System.IO;

namespace AppBase.ClassHelper
{
    /// <summary>
    /// sql 语句转 class语句
    /// </summary>
    public class ClassCreate : PlatBase
    {
        /// <summary>
        /// The header ends with "namespace " so that the posted namespace name can be appended
        /// directly after it.
        /// </summary>
        string Using = @"using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using Inter.Data.Mapping;

namespace ";
        protected string modelClass = string.Empty;
        protected string FileSavePath = string.Empty;
        protected string savepath = string.Empty;
        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            modelClass = CreateFile();
        }
        private string CreateFile()
        {
            // Without the act flag, modelClass stays empty and no database query runs.
            if (!Request.PostBoolean("act")) return string.Empty;

            string spacename = Request.PostString("nms");
            savepath = Request.PostString("path");
            string tabnm = Request.PostString("tabnm");
            string classcont = CreateClass(tabnm);

            // This default message stands unless a save path is given; it is then replaced by the
            // saved-path or failure message.
            FileSavePath = "请创建类名称为：“  " + tabnm + "Info.cs  ”的类库，拷贝下面的代码，粘贴。";
            StringBuilder file = new StringBuilder();
            file.Append(Using);
            file.Append(spacename + "\r\n{\r\n");
            file.Append(classcont);
            file.Append("\r\n}");
            if (!string.IsNullOrEmpty(savepath))
            {
                try
                {
                    // The path resolves relative to the application root and must still start with
                    // that root. For example, "Models" under root D:\site\ gives D:\site\Models\
                    // and passes, while "..\x" resolves outside and throws. The catch turns any
                    // failure here into the "no access" message.
                    string folder = Path.GetFullPath(Path.Combine(Request.PhysicalApplicationPath, savepath));
                    if (!(folder + Path.DirectorySeparatorChar).StartsWith(Request.PhysicalApplicationPath, StringComparison.Ordinal)) throw new UnauthorizedAccessException();
                    if (!Directory.Exists(folder)) Directory.CreateDirectory(folder);
                    // Path.GetFileName keeps only the last segment, so directory parts inside the
                    // table name do not change the target folder.
                    string filepath = Path.Combine(folder, Path.GetFileName(tabnm + "Info.cs"));
                    File.WriteAllText(filepath, file.ToString());
                    FileSavePath = "文件已经被保存，路径：" + filepath + "　请打开项目文件，添加现有项目。";
                }
                catch { FileSavePath = "文件没有保存，" + savepath + "　该路径没有访问权限，请创建类名称为：“  " + tabnm + "Info.cs  ”的类库，拷贝下面的代码，粘贴。"; }
            }
            return file.ToString();
        }

        protected string GetTableName()
        {
            StringBuilder option = new StringBuilder();
            SqlConnection conn = new SqlConnection(DbConfig.Instance.connstr);
            conn.Open();
            SqlCommand command;
            // The catalog is a fixed literal inserted by string.Format, so the list only shows
            // tables of that one database.
            string sql = "select distinct(Table_Name) from information_schema.columns where table_catalog = '{0}'";
            command = new SqlCommand(string.Format(sql, "PlatFormV1.0"), conn);
            SqlDataReader reader = command.ExecuteReader();
            while (reader.Read())
            {
                option.AppendFormat("<option value=\"{0}\">{0}</option>\r\n", reader.GetSqlValue(0).ToString());
            }
            reader.Close();
            conn.Close();
            return option.ToString();
        }
        /// <summary>
        /// Emits a Table attribute, a class implementing IDataModel with a constructor and New(),
        /// then one backing field, Column attribute and property for each column row.
        /// </summary>
        private string CreateClass(string tabnm)
        {
            StringBuilder cls = new StringBuilder();
            cls.Append("	[Table(\"" + tabnm + "\")]\r\n");
            cls.Append("	public class " + tabnm + "Info :IDataModel<" + tabnm + "Info>\r\n");
            cls.Append("	{\r\n");

            cls.Append("		public " + tabnm + "Info() { }\r\n");
            cls.Append("		public " + tabnm + "Info New() { return new " + tabnm + "Info(); }\r\n\r\n");

            SqlConnection conn = new SqlConnection(DbConfig.Instance.connstr);
            conn.Open();
            SqlCommand command;
            string sql = "select * from information_schema.columns where table_name = @tabnm";
            command = new SqlCommand(sql, conn);
            // A null table name becomes an empty parameter; no columns match, and the class is
            // produced with no properties.
            command.Parameters.AddWithValue("@tabnm", tabnm ?? string.Empty);
            SqlDataReader reader = command.ExecuteReader();
            // The first row the reader returns is marked IsPrimaryKey. If its type is "int", it
            // also gets IsDbGenerated.
            int opt = 0;
            while (reader.Read())
            {
                // Ordinals 3 and 7 of information_schema.columns are COLUMN_NAME and DATA_TYPE.
                string name = reader.GetSqlValue(3).ToString();
                string type = reader.GetSqlValue(7).ToString();
                cls.Append("		private " + CshapTypeCovent(type) + " _" + name + ";\r\n");
                if (opt == 0)
                {
                    cls.Append("		[Column(\"" + name + "\",AllowNull=false,DbType = " + TypeCovent(type) + "," + (type.Equals("int") ? "IsDbGenerated = true," : "") + "IsPrimaryKey=true)]\r\n");
                }
                else
                {
                    cls.Append("		[Column(\"" + name + "\", AllowNull = false, DbType = " + TypeCovent(type) + ")]\r\n");
                }
                cls.Append("		public " + CshapTypeCovent(type) + " " + name + "\r\n		{\r\n");
                cls.Append("			get { return this._" + name + "; }\r\n");
                cls.Append("			set { this._" + name + " = value; }\r\n");
                cls.Append("		}\r\n\r\n");
                opt++;
            }
            reader.Close();
            conn.Close();
            cls.Append("	}\r\n");
            return cls.ToString();
        }

        /// <summary>
        /// Only six SQL type names are mapped; anything else, such as "bigint", falls back to
        /// SqlDbType.NVarChar.
        /// </summary>
        private string TypeCovent(string sql)
        {
            switch (sql)
            {
                case "int": return "SqlDbType.Int";
                case "varchar": return "SqlDbType.VarChar";
                case "nvarchar": return "SqlDbType.NVarChar";
                case "decimal": return "SqlDbType.Decimal";
                case "bit": return "SqlDbType.Bit";
                case "datetime": return "SqlDbType.DateTime";
            }
            return "SqlDbType.NVarChar";
        }

        /// <summary>
        /// Same six names as TypeCovent, with string as the fallback, so a "datetime2" column
        /// becomes a string property.
        /// </summary>
        private string CshapTypeCovent(string sql)
        {
            switch (sql)
            {
                case "int": return "int";
                case "varchar": return "string";
                case "nvarchar": return "string";
                case "decimal": return "decimal";
                case "bit": return "bool";
                case "datetime": return "DateTime";
            }
            return "string";
        }
    }
}
