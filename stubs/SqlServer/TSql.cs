// Part of the SQL Server stand-in: turns the T-SQL forms that the suite's statements, its schema
// script and LINQ to SQL's queries use, and that SQLite lacks, into SQLite's, and splits a batch
// into its statements.
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    public static class TSql
    {
        const RegexOptions Options = RegexOptions.IgnoreCase | RegexOptions.CultureInvariant;
        static readonly Regex Identity = new Regex(@"\bint\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)\s+(NOT\s+NULL\s+)?PRIMARY\s+KEY", Options);
        static readonly Regex Max = new Regex(@"\(\s*max\s*\)", Options);
        static readonly Regex Bracket = new Regex(@"\[([^\]]*)\]");
        static readonly Regex Top = new Regex(@"^(\s*SELECT\s+(DISTINCT\s+)?)TOP\s*\(\s*(\d+)\s*\)", Options);

        /// <summary>The SQLite statements of a T-SQL batch, in order.</summary>
        public static List<string> Statements(string batch)
        {
            StringBuilder sql = new StringBuilder();
            List<string> statements = new List<string>();
            int start = 0;
            bool literal = false;
            for (int i = 0; i <= batch.Length; i++)
            {
                bool end = i == batch.Length;
                if (end || batch[i] == '\'' || (!literal && batch[i] == ';'))
                {
                    string part = batch.Substring(start, i - start);
                    sql.Append(literal ? part : Code(part));
                    if (end || batch[i] == ';')
                    {
                        AddStatement(statements, sql.ToString());
                        sql.Clear();
                    }
                    else
                    {
                        sql.Append('\'');
                        literal = !literal;
                    }
                    start = i + 1;
                }
            }
            return statements;
        }

        static string Code(string sql)
        {
            sql = Identity.Replace(sql, "INTEGER PRIMARY KEY AUTOINCREMENT");
            sql = Max.Replace(sql, "");
            return Bracket.Replace(sql, "\"$1\"");
        }

        /// <summary>Adds a statement unless it is empty; SELECT TOP (n) becomes LIMIT n.</summary>
        static void AddStatement(List<string> statements, string statement)
        {
            statement = statement.Trim();
            Match top = Top.Match(statement);
            if (top.Success)
                statement = top.Groups[1].Value + statement.Substring(top.Length) + " LIMIT " + top.Groups[3].Value;
            if (statement.Length > 0)
                statements.Add(statement);
        }
    }
}
