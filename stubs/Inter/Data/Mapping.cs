// Stands in for Inter.Data.Mapping of the Inter framework: the attributes that map a model class
// to its table and columns, and the model interface. ModelMap reads them for the query builder.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;

namespace Inter.Data.Mapping
{
    /// <summary>Table of a model class.</summary>
    [AttributeUsage(AttributeTargets.Class, Inherited = true)]
    public sealed class TableAttribute : Attribute
    {
        public TableAttribute(string name) { Name = name; }

        public string Name { get; private set; }
    }

    /// <summary>Column of a model property.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public sealed class ColumnAttribute : Attribute
    {
        public ColumnAttribute(string name) { Name = name; AllowNull = true; }

        public string Name { get; private set; }
        public bool IsDbGenerated { get; set; }
        public bool IsPrimaryKey { get; set; }
        public SqlDbType DbType { get; set; }
        public bool AllowNull { get; set; }
        public int Length { get; set; }
    }

    /// <summary>A mapped model that makes new instances of itself.</summary>
    public interface IDataModel<T>
    {
        T New();
    }

    /// <summary>A mapped column: its attribute and the property that holds it.</summary>
    public sealed class ColumnMap
    {
        internal ColumnMap(PropertyInfo property, ColumnAttribute column)
        {
            Property = property;
            Column = column;
        }

        public PropertyInfo Property { get; private set; }
        public ColumnAttribute Column { get; private set; }
        public string Name { get { return Column.Name; } }

        /// <summary>A value for this column in the property's own type (strings, numbers, Guids, enums).</summary>
        public object ToColumnValue(object value)
        {
            if (value == null || value is DBNull) return DBNull.Value;
            Type t = Nullable.GetUnderlyingType(Property.PropertyType) ?? Property.PropertyType;
            if (t.IsInstanceOfType(value)) return t.IsEnum ? Convert.ChangeType(value, Enum.GetUnderlyingType(t)) : value;
            try
            {
                if (t == typeof(Guid)) return new Guid(value.ToString());
                if (t.IsEnum) return Convert.ChangeType(value, Enum.GetUnderlyingType(t));
                if (t == typeof(bool) && value is string)
                {
                    string s = ((string)value).Trim();
                    if (s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase) || s.Equals("on", StringComparison.OrdinalIgnoreCase)) return true;
                    if (s == "0" || s.Length == 0 || s.Equals("false", StringComparison.OrdinalIgnoreCase) || s.Equals("off", StringComparison.OrdinalIgnoreCase)) return false;
                }
                return Convert.ChangeType(value, t, System.Globalization.CultureInfo.InvariantCulture);
            }
            catch (FormatException) { return value; }
            catch (InvalidCastException) { return value; }
        }

        /// <summary>Sets the property from a value read from the database.</summary>
        public void SetFromReader(object model, object value)
        {
            if (value == null || value is DBNull) return;
            Type t = Nullable.GetUnderlyingType(Property.PropertyType) ?? Property.PropertyType;
            object v;
            if (t.IsInstanceOfType(value)) v = value;
            else if (t == typeof(Guid)) v = value is byte[] ? new Guid((byte[])value) : new Guid(value.ToString());
            else if (t.IsEnum) v = Enum.ToObject(t, Convert.ChangeType(value, Enum.GetUnderlyingType(t)));
            else v = Convert.ChangeType(value, t, System.Globalization.CultureInfo.InvariantCulture);
            Property.SetValue(model, v, null);
        }
    }

    /// <summary>The table and columns of a model type, read once from its attributes.</summary>
    public sealed class ModelMap
    {
        static readonly Dictionary<Type, ModelMap> maps = new Dictionary<Type, ModelMap>();

        ModelMap(Type type)
        {
            var table = (TableAttribute)Attribute.GetCustomAttribute(type, typeof(TableAttribute));
            if (table == null) throw new InvalidOperationException(type.FullName + " has no Table attribute.");
            Table = table.Name;
            Columns = (from p in type.GetProperties(BindingFlags.Public | BindingFlags.Instance)
                       let c = (ColumnAttribute)Attribute.GetCustomAttribute(p, typeof(ColumnAttribute))
                       where c != null
                       select new ColumnMap(p, c)).ToList();
        }

        public static ModelMap Of(Type type)
        {
            lock (maps)
            {
                ModelMap m;
                if (!maps.TryGetValue(type, out m)) maps[type] = m = new ModelMap(type);
                return m;
            }
        }

        public string Table { get; private set; }
        public IList<ColumnMap> Columns { get; private set; }

        /// <summary>The column that a name given by the code stands for: its column name or its property name, in any case.</summary>
        public ColumnMap Find(string name)
        {
            string n = name.Trim();
            return Columns.FirstOrDefault(c => c.Name.Equals(n, StringComparison.OrdinalIgnoreCase))
                ?? Columns.FirstOrDefault(c => c.Property.Name.Equals(n, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>The column of a name, or an error naming the table when there is none.</summary>
        public ColumnMap Get(string name)
        {
            ColumnMap c = Find(name);
            if (c == null) throw new ArgumentException("Table " + Table + " has no column " + name + ".");
            return c;
        }

        public static string Quote(string name)
        {
            return "[" + name.Replace("]", "]]") + "]";
        }
    }
}
