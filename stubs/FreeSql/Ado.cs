// Stand-in for FreeSql's IAdo (IFreeSql.Ado): runs SQL written for SQL Server on the SQLite database, carried over
// by TSqlTranslator; IF [NOT] EXISTS (...) and ALTER TABLE ... ADD DEFAULT ... FOR [c] are worked out here.
// SQL written for MySQL (DataType.MySql) goes as it is to the MySQL server.
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace FreeSql
{
    class AdoImpl : IAdo
    {
        readonly DbContext _ctx;
        public AdoImpl(DbContext ctx) { _ctx = ctx; }

        public DataType DataType => _ctx.DataType;

        public int ExecuteNonQuery(string cmdText, object parms = null)
        {
            using (var c = _ctx.OpenConnection()) return (int)Run(c, cmdText, parms, false);
        }

        public object ExecuteScalar(string cmdText, object parms = null)
        {
            using (var c = _ctx.OpenConnection()) return Run(c, cmdText, parms, true);
        }

        static readonly Regex IfExists = new Regex(@"^\s*IF\s+(NOT\s+)?EXISTS\s*\(", RegexOptions.IgnoreCase);
        static readonly Regex AddDefault = new Regex(@"^\s*ALTER\s+TABLE\s+(\[[^\]]+\]|\S+)\s+ADD\s+DEFAULT\s*(\(.*\))\s*FOR\s*\[?([^\]\s;]+)\]?\s*;?\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);

        object Run(DbConnection c, string sql, object parms, bool scalar)
        {
            if (DataType == DataType.MySql) return Command(c, sql, parms, scalar);
            var m = IfExists.Match(sql);
            if (m.Success)
            {
                int close = TSqlTranslator.MatchingParen(sql, m.Length - 1);
                var test = sql.Substring(m.Length - 1, close - m.Length + 2);
                bool exists = Convert.ToInt64(Command(c, "SELECT EXISTS" + test, parms, true)) != 0;
                // When the IF test does not pass, nothing runs and ExecuteNonQuery gives 0 here,
                // whereas SqlClient's ExecuteNonQuery gives -1 when no INSERT, UPDATE or DELETE
                // runs.
                return exists == (m.Groups[1].Length == 0) ? Run(c, sql.Substring(close + 1), parms, scalar) : (scalar ? null : (object)0);
            }
            var d = AddDefault.Match(sql);
            if (d.Success) return SetColumnDefault(c, d.Groups[1].Value.Trim('[', ']'), d.Groups[3].Value, TSqlTranslator.Translate(d.Groups[2].Value));
            return Command(c, sql, parms, scalar);
        }

        object Command(DbConnection c, string sql, object parms, bool scalar)
        {
            if (c is SqliteConnection s && Regex.IsMatch(sql, @"\bsys(objects|columns)\b", RegexOptions.IgnoreCase)) TSqlTranslator.SystemViews(s);
            using (var cmd = c.CreateCommand())
            {
                cmd.CommandText = DataType == DataType.MySql ? sql : TSqlTranslator.Translate(sql);
                if (parms != null)
                    foreach (var p in parms.GetType().GetProperties())
                    {
                        var dp = cmd.CreateParameter();
                        dp.ParameterName = "@" + p.Name;
                        dp.Value = p.GetValue(parms) ?? DBNull.Value;
                        cmd.Parameters.Add(dp);
                    }
                _ctx.BeforeCommand(cmd);
                return scalar ? cmd.ExecuteScalar() : cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// SQLite cannot add a default to a column of a table; its CREATE TABLE text is changed instead, which SQLite
        /// allows for defaults since they do not change the stored rows.
        /// </summary>
        object SetColumnDefault(DbConnection c, string table, string column, string value)
        {
            var create = (string)Command(c, "SELECT sql FROM sqlite_master WHERE type='table' AND name=@t", new { t = table }, true);
            if (create == null) throw new InvalidOperationException($"no table {table}");
            int open = create.IndexOf('('), close = TSqlTranslator.MatchingParen(create, open);
            var defs = TSqlTranslator.SplitTopLevel(create.Substring(open + 1, close - open - 1));
            int i = defs.FindIndex(x => string.Equals(x.Trim().Split(' ', '\t', '\r', '\n')[0].Trim('[', ']', '"', '`'), column, StringComparison.OrdinalIgnoreCase));
            if (i < 0) throw new InvalidOperationException($"no column {column} in {table}");
            // SQL Server's ADD DEFAULT creates a named default constraint. Here only the column
            // text in CREATE TABLE changes, so no constraint object exists for a later DROP
            // CONSTRAINT to find.
            defs[i] = Regex.Replace(defs[i], @"\s+DEFAULT\s+(\([^)]*\)|'[^']*'|\S+)", "", RegexOptions.IgnoreCase).TrimEnd() + " DEFAULT " + value;
            var newSql = create.Substring(0, open + 1) + string.Join(",", defs) + create.Substring(close);
            long version = (long)Command(c, "PRAGMA schema_version", null, true);
            Command(c, "PRAGMA writable_schema=ON", null, false);
            Command(c, "UPDATE sqlite_master SET sql=@s WHERE type='table' AND name=@t", new { s = newSql, t = table }, false);
            Command(c, $"PRAGMA schema_version={version + 1}", null, false);
            Command(c, "PRAGMA writable_schema=OFF", null, false);
            // Gives 0, whereas SqlClient's ExecuteNonQuery gives -1 for an ALTER TABLE statement.
            return 0;
        }
    }
}
