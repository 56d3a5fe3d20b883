// Stands in for Inter.Data.SqlQuery of the Inter framework: queries over the models mapped by
// Inter.Data.Mapping, built as SQL Server statements with parameters and run through SqlClient
// on the connection of Inter.Data.DbConfig.
//   Execution<T>   Select() -> DataQuery<T>; Count(), Update(fields, values), Append(model), Remove() -> ExecuteResult
//   DataQuery<T>   conditions, order and TOP; enumerating it runs the SELECT
//   ExecuteResult  conditions, then Realize() runs the statement and sets Result
// Conditions join what stands before them: each one given with SqlLogic.Or/And makes
// "(earlier conditions) OR/AND condition"; the first one's logic is not used.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Inter.Data.Mapping;

namespace Inter.Data.SqlQuery
{
    public enum SqlLogic { None, And, AndAlso, Or }

    public enum SqlComparison { Equal, Equals, NotEqual, GreaterThan }

    public enum SortType { Asc, Desc, Ascending = Asc, ASC = Asc, DESC = Desc }

    /// <summary>The WHERE clause of one statement and its parameters.</summary>
    internal sealed class Conditions
    {
        readonly ModelMap map;
        string where = string.Empty;
        internal readonly List<SqlParameter> Parameters = new List<SqlParameter>();

        internal Conditions(ModelMap map) { this.map = map; }

        internal ModelMap Map { get { return map; } }

        internal string Parameter(object value)
        {
            string name = "@p" + Parameters.Count;
            Parameters.Add(new SqlParameter(name, value ?? DBNull.Value));
            return name;
        }

        void Add(SqlLogic logic, string condition)
        {
            if (where.Length == 0) where = condition;
            else where = "(" + where + ") " + (logic == SqlLogic.Or ? "OR" : "AND") + " " + condition;
        }

        static string Operator(SqlComparison comparison)
        {
            switch (comparison)
            {
                case SqlComparison.NotEqual: return "<>";
                case SqlComparison.GreaterThan: return ">";
                default: return "=";
            }
        }

        internal void Compare(SqlLogic logic, SqlComparison comparison, string field, object value)
        {
            ColumnMap c = map.Get(field);
            object v = c.ToColumnValue(value);
            if (v is DBNull)
                Add(logic, ModelMap.Quote(c.Name) + (comparison == SqlComparison.NotEqual ? " IS NOT NULL" : " IS NULL"));
            else
                Add(logic, ModelMap.Quote(c.Name) + " " + Operator(comparison) + " " + Parameter(v));
        }

        internal void In(SqlLogic logic, string field, object[] values)
        {
            ColumnMap c = map.Get(field);
            var names = new List<string>();
            foreach (object v in Flatten(values))
                names.Add(Parameter(c.ToColumnValue(v)));
            Add(logic, names.Count == 0 ? "1 = 0" : ModelMap.Quote(c.Name) + " IN (" + string.Join(", ", names) + ")");
        }

        static IEnumerable<object> Flatten(IEnumerable values)
        {
            foreach (object v in values)
            {
                if (v is IEnumerable && !(v is string))
                    foreach (object w in Flatten((IEnumerable)v)) yield return w;
                else yield return v;
            }
        }

        internal void Like(SqlLogic logic, string field, object value, bool not)
        {
            ColumnMap c = map.Get(field);
            Add(logic, ModelMap.Quote(c.Name) + (not ? " NOT LIKE " : " LIKE ") + Parameter("%" + EscapeLike(Convert.ToString(value)) + "%"));
        }

        static string EscapeLike(string s)
        {
            return s.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]");
        }

        /// <summary>
        /// A full-text condition ("word" AND "word" ..., as QueryHelper builds it) over one column,
        /// or over every text column when field is null: each word must stand in one of them.
        /// </summary>
        internal void Contains(SqlLogic logic, string field, string condition)
        {
            if (string.IsNullOrEmpty(condition)) return;
            IEnumerable<ColumnMap> cols = field == null
                ? map.Columns.Where(c => c.Property.PropertyType == typeof(string))
                : new[] { map.Get(field) };
            var terms = new List<string>();
            string joiner = " AND ";
            foreach (Match m in Regex.Matches(condition, "\"((?:[^\"]|\"\")*)\"|\\b(AND|OR)\\b", RegexOptions.IgnoreCase))
            {
                if (m.Groups[2].Success) { joiner = " " + m.Groups[2].Value.ToUpperInvariant() + " "; continue; }
                string word = m.Groups[1].Value.Replace("\"\"", "\"");
                string p = Parameter("%" + EscapeLike(word) + "%");
                terms.Add("(" + string.Join(" OR ", cols.Select(c => ModelMap.Quote(c.Name) + " LIKE " + p)) + ")");
            }
            if (terms.Count > 0) Add(logic, "(" + string.Join(joiner, terms) + ")");
        }

        internal string Where { get { return where.Length == 0 ? string.Empty : " WHERE " + where; } }

        internal SqlCommand Command(SqlConnection conn, string sql)
        {
            var cmd = new SqlCommand(sql, conn);
            foreach (SqlParameter p in Parameters) cmd.Parameters.Add(new SqlParameter(p.ParameterName, p.Value));
            return cmd;
        }
    }

    internal static class Db
    {
        internal static SqlConnection Open()
        {
            var conn = new SqlConnection(DbConfig.Instance.connstr);
            conn.Open();
            return conn;
        }

        internal static string ColumnList(ModelMap map)
        {
            return string.Join(", ", map.Columns.Select(c => ModelMap.Quote(c.Name)));
        }
    }

    /// <summary>A SELECT over a mapped model; enumerating it runs the query.</summary>
    public class DataQuery<T> : IEnumerable<T> where T : class, IDataModel<T>, new()
    {
        readonly Conditions conditions = new Conditions(ModelMap.Of(typeof(T)));
        readonly List<string> order = new List<string>();
        int take;

        public DataQuery<T> Where(SqlLogic logic, SqlComparison comparison, string field, object value)
        {
            conditions.Compare(logic, comparison, field, value);
            return this;
        }

        public DataQuery<T> Where(string field, object value)
        {
            return Where(SqlLogic.And, SqlComparison.Equal, field, value);
        }

        public DataQuery<T> And(SqlComparison comparison, string field, object value)
        {
            return Where(SqlLogic.And, comparison, field, value);
        }

        public DataQuery<T> Or(SqlComparison comparison, string field, object value)
        {
            return Where(SqlLogic.Or, comparison, field, value);
        }

        public DataQuery<T> In(SqlLogic logic, string field, params object[] values)
        {
            conditions.In(logic, field, values);
            return this;
        }

        public DataQuery<T> Like(SqlLogic logic, string field, object value)
        {
            conditions.Like(logic, field, value, false);
            return this;
        }

        public DataQuery<T> NotLike(SqlLogic logic, string field, object value)
        {
            conditions.Like(logic, field, value, true);
            return this;
        }

        public DataQuery<T> Contains(SqlLogic logic, string field, string condition)
        {
            conditions.Contains(logic, field, condition);
            return this;
        }

        public DataQuery<T> OrderBy(SortType sort, params string[] fields)
        {
            foreach (string f in fields)
                order.Add(ModelMap.Quote(conditions.Map.Get(f).Name) + (sort == SortType.Desc ? " DESC" : " ASC"));
            return this;
        }

        public DataQuery<T> Asc(string field) { return OrderBy(SortType.Asc, field); }

        public DataQuery<T> Desc(string field) { return OrderBy(SortType.Desc, field); }

        public DataQuery<T> Take(int count)
        {
            take = count;
            return this;
        }

        /// <summary>The first row the query selects (SELECT TOP 1), or null.</summary>
        public T FirstOrDefault()
        {
            int all = take;
            take = 1;
            try
            {
                foreach (T model in this) return model;
                return null;
            }
            finally { take = all; }
        }

        string OrderClause
        {
            get
            {
                if (order.Count > 0) return string.Join(", ", order);
                ColumnMap key = conditions.Map.Columns.FirstOrDefault(c => c.Column.IsPrimaryKey) ?? conditions.Map.Columns[0];
                return ModelMap.Quote(key.Name);
            }
        }

        /// <summary>Number of rows the conditions select.</summary>
        internal int CountRows()
        {
            using (SqlConnection conn = Db.Open())
            using (SqlCommand cmd = conditions.Command(conn, "SELECT COUNT(*) FROM " + ModelMap.Quote(conditions.Map.Table) + conditions.Where))
                return Convert.ToInt32(cmd.ExecuteScalar());
        }

        /// <summary>Rows of one page (pageIndex from 1), in the query's order.</summary>
        internal List<T> Page(int pageIndex, int pageSize)
        {
            ModelMap map = conditions.Map;
            string cols = Db.ColumnList(map);
            int first = (Math.Max(pageIndex, 1) - 1) * pageSize + 1;
            string sql = "SELECT " + cols + " FROM (SELECT " + cols + ", ROW_NUMBER() OVER (ORDER BY " + OrderClause + ") AS [RowNo] FROM "
                + ModelMap.Quote(map.Table) + conditions.Where + ") AS [Paged] WHERE [RowNo] BETWEEN " + first + " AND " + (first + pageSize - 1)
                + " ORDER BY [RowNo]";
            return Read(sql);
        }

        List<T> Read(string sql)
        {
            ModelMap map = conditions.Map;
            var list = new List<T>();
            using (SqlConnection conn = Db.Open())
            using (SqlCommand cmd = conditions.Command(conn, sql))
            using (SqlDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    T model = new T().New();
                    for (int i = 0; i < map.Columns.Count; i++)
                        map.Columns[i].SetFromReader(model, reader.GetValue(i));
                    list.Add(model);
                }
            }
            return list;
        }

        public IEnumerator<T> GetEnumerator()
        {
            ModelMap map = conditions.Map;
            string sql = "SELECT " + (take > 0 ? "TOP " + take + " " : string.Empty) + Db.ColumnList(map) + " FROM " + ModelMap.Quote(map.Table)
                + conditions.Where + (order.Count > 0 ? " ORDER BY " + string.Join(", ", order) : string.Empty);
            return Read(sql).GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>A COUNT, UPDATE, INSERT or DELETE over a mapped model, run by Realize().</summary>
    public class ExecuteResult
    {
        internal enum Kind { Count, Update, Append, Remove }

        readonly Kind kind;
        readonly Conditions conditions;
        readonly string head;
        readonly Func<SqlConnection, SqlCommand, object> run;

        internal ExecuteResult(Kind kind, ModelMap map, Func<Conditions, string> head, Func<SqlConnection, SqlCommand, object> run)
        {
            this.kind = kind;
            conditions = new Conditions(map);
            this.head = head(conditions);
            this.run = run;
        }

        /// <summary>COUNT: the number of rows; UPDATE, DELETE: the rows changed; INSERT: the new identity, or the rows inserted.</summary>
        public object Result { get; private set; }

        public ExecuteResult Where(SqlLogic logic, SqlComparison comparison, string field, object value)
        {
            if (kind == Kind.Append) throw new InvalidOperationException("An insert takes no conditions.");
            conditions.Compare(logic, comparison, field, value);
            return this;
        }

        public ExecuteResult Where(string field, object value)
        {
            return Where(SqlLogic.And, SqlComparison.Equal, field, value);
        }

        public ExecuteResult And(SqlComparison comparison, string field, object value)
        {
            return Where(SqlLogic.And, comparison, field, value);
        }

        public ExecuteResult Or(SqlComparison comparison, string field, object value)
        {
            return Where(SqlLogic.Or, comparison, field, value);
        }

        public void Realize()
        {
            using (SqlConnection conn = Db.Open())
            using (SqlCommand cmd = conditions.Command(conn, head + conditions.Where))
            {
                Result = run(conn, cmd);
            }
        }
    }

    /// <summary>Statements over the table of a mapped model.</summary>
    public class Execution<T> where T : class, IDataModel<T>, new()
    {
        readonly ModelMap map = ModelMap.Of(typeof(T));

        public DataQuery<T> Select()
        {
            return new DataQuery<T>();
        }

        public ExecuteResult Count()
        {
            return new ExecuteResult(ExecuteResult.Kind.Count, map, c => "SELECT COUNT(*) FROM " + ModelMap.Quote(map.Table),
                (conn, cmd) => Convert.ToInt32(cmd.ExecuteScalar()));
        }

        /// <summary>UPDATE of the fields (names separated by commas) to the values, in the same order.</summary>
        public ExecuteResult Update(string fields, params object[] values)
        {
            string[] names = fields.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
            if (names.Length != values.Length)
                throw new ArgumentException("Update of " + names.Length + " fields with " + values.Length + " values.");
            return new ExecuteResult(ExecuteResult.Kind.Update, map, c =>
            {
                var set = new List<string>();
                for (int i = 0; i < names.Length; i++)
                {
                    ColumnMap col = map.Get(names[i]);
                    set.Add(ModelMap.Quote(col.Name) + " = " + c.Parameter(col.ToColumnValue(values[i])));
                }
                return "UPDATE " + ModelMap.Quote(map.Table) + " SET " + string.Join(", ", set);
            }, (conn, cmd) => cmd.ExecuteNonQuery());
        }

        /// <summary>INSERT of a model; a generated key is read back into the model.</summary>
        public ExecuteResult Append(T model)
        {
            ColumnMap identity = map.Columns.FirstOrDefault(c => c.Column.IsDbGenerated);
            return new ExecuteResult(ExecuteResult.Kind.Append, map, c =>
            {
                var cols = map.Columns.Where(col => !col.Column.IsDbGenerated).ToList();
                string sql = "INSERT INTO " + ModelMap.Quote(map.Table) + " (" + string.Join(", ", cols.Select(col => ModelMap.Quote(col.Name)))
                    + ") VALUES (" + string.Join(", ", cols.Select(col => c.Parameter(col.ToColumnValue(col.Property.GetValue(model, null))))) + ")";
                return identity == null ? sql : sql + "; SELECT SCOPE_IDENTITY()";
            }, (conn, cmd) =>
            {
                if (identity == null) return cmd.ExecuteNonQuery();
                object id = cmd.ExecuteScalar();
                identity.SetFromReader(model, id);
                return identity.Property.GetValue(model, null);
            });
        }

        public ExecuteResult Remove()
        {
            return new ExecuteResult(ExecuteResult.Kind.Remove, map, c => "DELETE FROM " + ModelMap.Quote(map.Table),
                (conn, cmd) => cmd.ExecuteNonQuery());
        }
    }

    public static class QueryHelper
    {
        /// <summary>
        /// A full-text search condition from the words of a key: "w1" AND "w2" ... (OR when
        /// anyWord), as DataQuery.Contains takes it.
        /// </summary>
        public static string BuildFullTextCondition(string key, bool anyWord)
        {
            if (string.IsNullOrEmpty(key)) return string.Empty;
            var words = key.Split(new[] { ' ', '\t', '\u3000', ',', '，' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(w => "\"" + w.Replace("\"", "\"\"") + "\"");
            return string.Join(anyWord ? " OR " : " AND ", words);
        }
    }
}
