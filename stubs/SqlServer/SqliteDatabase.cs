// Part of the SQL Server stand-in: one session's connection to the SQLite file that holds the
// database. It runs the statements of a batch and gives each result with SQL Server column types,
// taken from the columns' declared types in the schema script (or from the values).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    /// <summary>
    /// Runs each statement of a batch on one SQLite connection, after TSql turns it into SQLite's
    /// form, and hands back its rows with SQL Server types. A declared column type is mapped by its
    /// name, while an expression's type is guessed from the values it returned. Create builds a new
    /// file from the schema script, batch by batch, split at GO lines.
    /// </summary>
    public enum SqlType { TinyInt, SmallInt, Int, BigInt, Bit, Float, DateTime, NVarChar, NVarCharMax, VarBinary }

    /// <summary>A result set (Types set) or the count of rows that a statement changed.</summary>
    public class Result
    {
        public string[] Names;
        public SqlType[] Types;
        public List<object[]> Rows = new List<object[]>();
        public int RecordsAffected;
    }

    public class SqliteDatabase : IDisposable
    {
        const string DateFormat = "yyyy-MM-dd HH:mm:ss.fff";
        readonly SqliteConnection m_Connection;

        public SqliteDatabase(string file)
        {
            m_Connection = new SqliteConnection("Data Source=" + file);
            m_Connection.Open();
        }

        /// <summary>Creates the database file from the schema script beside this program, unless the file is there.</summary>
        public static void Create(string file)
        {
            if (File.Exists(file))
                return;
            string schema = Path.Combine(Path.GetDirectoryName(typeof(SqliteDatabase).Assembly.Location), "DALIBuildings.sql");
            using (SqliteDatabase db = new SqliteDatabase(file))
            {
                string script = "PRAGMA journal_mode=WAL;" + File.ReadAllText(schema);
                foreach (string batch in Regex.Split(script, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                    foreach (Result result in db.Execute(batch, null))
                    {
                    }
            }
        }

        /// <summary>Runs a T-SQL batch; each statement's result comes as it is run.</summary>
        public IEnumerable<Result> Execute(string batch, IDictionary<string, object> parameters)
        {
            foreach (string statement in TSql.Statements(batch))
            {
                using (SqliteCommand cmd = m_Connection.CreateCommand())
                {
                    cmd.CommandText = statement;
                    if (parameters != null)
                        foreach (KeyValuePair<string, object> p in parameters)
                            cmd.Parameters.AddWithValue(p.Key, ToSqlite(p.Value));
                    using (SqliteDataReader reader = cmd.ExecuteReader())
                        yield return Read(reader);
                }
            }
        }

        static object ToSqlite(object value)
        {
            if (value == null)
                return DBNull.Value;
            // SQLite has no bool or date type, so bools go in as 1 or 0 and dates as text in
            // DateFormat. FromSqlite turns them back by the declared column type.
            if (value is bool)
                return (bool)value ? 1 : 0;
            if (value is DateTime)
                return ((DateTime)value).ToString(DateFormat, CultureInfo.InvariantCulture);
            return value;
        }

        static Result Read(SqliteDataReader reader)
        {
            Result result = new Result();
            int n = reader.FieldCount;
            if (n == 0)
            {
                result.RecordsAffected = reader.RecordsAffected;
                return result;
            }
            result.Names = new string[n];
            string[] declared = new string[n];
            for (int i = 0; i < n; i++)
            {
                result.Names[i] = reader.GetName(i);
                declared[i] = reader.GetDataTypeName(i);
            }
            while (reader.Read())
            {
                object[] row = new object[n];
                reader.GetValues(row);
                result.Rows.Add(row);
            }
            result.Types = new SqlType[n];
            for (int i = 0; i < n; i++)
            {
                result.Types[i] = TypeOf(declared[i], result.Rows, i);
                foreach (object[] row in result.Rows)
                    row[i] = row[i] is DBNull ? null : FromSqlite(row[i], result.Types[i]);
            }
            return result;
        }

        /// <summary>The SQL Server type of a declared column type; an expression's type comes from its values.</summary>
        static SqlType TypeOf(string declared, List<object[]> rows, int column)
        {
            string type = declared.ToLowerInvariant();
            int paren = type.IndexOf('(');
            if (paren >= 0)
                type = type.Substring(0, paren).Trim();
            switch (type)
            {
                case "bit": return SqlType.Bit;
                case "tinyint": return SqlType.TinyInt;
                case "smallint": return SqlType.SmallInt;
                case "int": return SqlType.Int;
                case "bigint": return SqlType.BigInt;
                case "datetime": return SqlType.DateTime;
                case "float":
                case "real": return SqlType.Float;
            }
            // Unlike SQL Server, which knows an expression's type before it returns any row, an
            // expression column with no rows or only nulls comes out as Int here.
            bool text = type.Contains("char") || type.Contains("text"), real = false, big = false, binary = false;
            int longest = 0;
            foreach (object[] row in rows)
            {
                object value = row[column];
                text |= value is string;
                real |= value is double;
                binary |= value is byte[];
                big |= value is long && ((long)value < int.MinValue || (long)value > int.MaxValue);
                if (value is string)
                    longest = Math.Max(longest, ((string)value).Length);
            }
            if (text)
                return longest > 4000 ? SqlType.NVarCharMax : SqlType.NVarChar;
            if (binary)
                return SqlType.VarBinary;
            return real ? SqlType.Float : big ? SqlType.BigInt : SqlType.Int;
        }

        static object FromSqlite(object value, SqlType type)
        {
            switch (type)
            {
                case SqlType.Bit: return Convert.ToInt64(value, CultureInfo.InvariantCulture) != 0;
                case SqlType.Float: return Convert.ToDouble(value, CultureInfo.InvariantCulture);
                case SqlType.DateTime: return DateTime.Parse(Convert.ToString(value, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
                case SqlType.NVarChar:
                case SqlType.NVarCharMax: return Convert.ToString(value, CultureInfo.InvariantCulture);
                case SqlType.VarBinary: return value;
                default: return Convert.ToInt64(value, CultureInfo.InvariantCulture);
            }
        }

        public void Dispose()
        {
            m_Connection.Dispose();
        }
    }
}
