// Part of the FreeSql stand-in's SqlServer provider: carries T-SQL text (as the back end writes it for SQL Server)
// over to SQLite: N'' literals, TOP(100) PERCENT, BACKUP DATABASE, varchar(MAX), CONVERT(type, x, style), GETDATE(), DATALENGTH,
// + between strings (||), dates written in the current culture, and sysobjects/syscolumns as views.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using Microsoft.Data.Sqlite;

namespace FreeSql
{
    static class TSqlTranslator
    {
        enum K { Space, Str, Ident, Word, Num, Param, Op }

        class Tok
        {
            public K Kind;
            public string Text;
            public Tok(K kind, string text) { Kind = kind; Text = text; }
            public bool Is(string word) => (Kind == K.Word || Kind == K.Op) && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>The SQLite text for T-SQL; with parms, @names are written in as literals (WithSql, raw WHERE).</summary>
        public static string Translate(string sql) => Translate(sql, null, null);

        /// <summary>The @names that <paramref name="parms"/> holds stay parameters; their values go into <paramref name="values"/>.</summary>
        public static string Translate(string sql, object parms, IDictionary<string, object> values)
        {
            var all = Tokenize(sql);
            var t = all.Where(x => x.Kind != K.Space).ToList();
            for (int i = 0; i < t.Count; i++)
            {
                // TOP(100) PERCENT: every row, so it is dropped.
                if (t[i].Is("top") && i + 4 < t.Count && t[i + 1].Is("(") && t[i + 2].Text == "100" && t[i + 3].Is(")") && t[i + 4].Is("percent"))
                    for (int j = 0; j < 5; j++) t[i + j].Text = "";
                // varchar(MAX) and the like: SQLite's TEXT.
                if ((t[i].Is("varchar") || t[i].Is("nvarchar") || t[i].Is("char") || t[i].Is("nchar")) && i + 3 < t.Count && t[i + 1].Is("(") && t[i + 2].Is("max") && t[i + 3].Is(")"))
                {
                    t[i].Text = "TEXT";
                    for (int j = 1; j < 4; j++) t[i + j].Text = "";
                }
                // int IDENTITY(1,1) PRIMARY KEY: SQLite numbers an INTEGER PRIMARY KEY itself.
                if (t[i].Is("identity") && i + 5 < t.Count && t[i + 1].Is("(") && t[i + 3].Is(",") && t[i + 5].Is(")"))
                {
                    // The seed and step are dropped, so IDENTITY(100,5) still starts at 1 and
                    // counts by 1 here. SQLite gives a new INTEGER PRIMARY KEY the current largest
                    // value plus one, so the id of a deleted last row can come back. SQL Server's
                    // IDENTITY keeps the seed and step and does not reuse ids.
                    for (int j = 0; j < 6; j++) t[i + j].Text = "";
                    if (i > 0 && t[i - 1].Is("int")) t[i - 1].Text = "INTEGER";
                }
                // BACKUP DATABASE [db] TO DISK = file: SQLite writes a copy of the database with VACUUM INTO.
                if (t[i].Is("backup") && i + 5 < t.Count && t[i + 1].Is("database") && t[i + 3].Is("to") && t[i + 4].Is("disk") && t[i + 5].Is("="))
                {
                    // VACUUM INTO writes a SQLite database file, not a SQL Server backup. It fails
                    // when the target file already exists and is not empty, whereas SQL Server's
                    // BACKUP by default appends to an existing backup file.
                    t[i].Text = "VACUUM";
                    t[i + 1].Text = "INTO";
                    for (int j = 2; j < 6; j++) t[i + j].Text = "";
                }
                // CONVERT(type, value[, style]) calls the registered TSQL_CONVERT('type', value, style).
                if (t[i].Is("convert") && i + 1 < t.Count && t[i + 1].Is("("))
                {
                    int j = i + 2;
                    var type = new StringBuilder();
                    for (; j < t.Count && !t[j].Is(","); j++) { type.Append(t[j].Text); t[j].Text = ""; }
                    t[i].Text = "TSQL_CONVERT";
                    t[i + 2].Text = "'" + type.ToString().Replace("'", "''") + "'";
                }
                if (t[i].Kind == K.Str) t[i].Text = DateLiteral(t[i].Text);
                if (t[i].Kind == K.Param && parms != null)
                {
                    var p = parms.GetType().GetProperty(t[i].Text.Substring(1));
                    if (p != null) values[p.Name] = p.GetValue(parms);
                }
            }
            var nonEmpty = t.Where(x => x.Text != "").ToList();
            Concatenation(nonEmpty);
            return string.Concat(all.Select(x => x.Text));
        }

        /// <summary>A date and time written in the current culture (as SQL Server would read it) is stored as yyyy-MM-dd HH:mm:ss.</summary>
        static string DateLiteral(string literal)
        {
            var s = literal.Substring(1, literal.Length - 2);
            if (s.Length < 8 || s.Length > 40 || !char.IsDigit(s[0]) || s.Contains("''")) return literal;
            var c = CultureInfo.CurrentCulture.DateTimeFormat;
            if (DateTime.TryParseExact(s, new[] { c.ShortDatePattern + " " + c.LongTimePattern, c.ShortDatePattern + " " + c.ShortTimePattern, c.ShortDatePattern }, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out var d)
                && !DateTime.TryParseExact(s, new[] { "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF" }, CultureInfo.InvariantCulture, DateTimeStyles.None, out _))
                return "'" + d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "'";
            return literal;
        }

        static List<Tok> Tokenize(string sql)
        {
            var r = new List<Tok>();
            int i = 0, n = sql.Length;
            while (i < n)
            {
                char ch = sql[i];
                int s = i;
                if (char.IsWhiteSpace(ch)) { while (i < n && char.IsWhiteSpace(sql[i])) i++; r.Add(new Tok(K.Space, sql.Substring(s, i - s))); }
                else if (ch == '-' && i + 1 < n && sql[i + 1] == '-') { while (i < n && sql[i] != '\n') i++; r.Add(new Tok(K.Space, sql.Substring(s, i - s))); }
                else if ((ch == 'N' || ch == 'n') && i + 1 < n && sql[i + 1] == '\'') { i++; r.Add(new Tok(K.Space, "")); }
                else if (ch == '\'')
                {
                    i++;
                    while (i < n && !(sql[i] == '\'' && (i + 1 >= n || sql[i + 1] != '\''))) i += sql[i] == '\'' ? 2 : 1;
                    i = Math.Min(i + 1, n);
                    r.Add(new Tok(K.Str, sql.Substring(s, i - s)));
                }
                else if (ch == '[' || ch == '"' || ch == '`')
                {
                    char end = ch == '[' ? ']' : ch;
                    i = sql.IndexOf(end, i + 1);
                    i = i < 0 ? n : i + 1;
                    r.Add(new Tok(K.Ident, sql.Substring(s, i - s)));
                }
                else if (ch == '@') { i++; while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_')) i++; r.Add(new Tok(K.Param, sql.Substring(s, i - s))); }
                else if (char.IsDigit(ch)) { while (i < n && (char.IsDigit(sql[i]) || sql[i] == '.')) i++; r.Add(new Tok(K.Num, sql.Substring(s, i - s))); }
                else if (char.IsLetter(ch) || ch == '_' || ch == '#') { while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '#' || sql[i] == '$')) i++; r.Add(new Tok(K.Word, sql.Substring(s, i - s))); }
                else if (i + 1 < n && new[] { "<>", "<=", ">=", "!=", "||" }.Contains(sql.Substring(i, 2))) { i += 2; r.Add(new Tok(K.Op, sql.Substring(s, 2))); }
                else { i++; r.Add(new Tok(K.Op, ch.ToString())); }
            }
            return r;
        }

        /// <summary>
        /// T-SQL joins strings with +, SQLite with ||: a chain of operands joined by + becomes || when one of them is
        /// a string (a literal, a CAST or CONVERT to text, a CASE that gives strings, or a parenthesised string).
        /// </summary>
        static void Concatenation(List<Tok> t)
        {
            var done = new HashSet<int>();
            for (int k = 0; k < t.Count; k++)
            {
                if (!t[k].Is("+") || done.Contains(k) || k == 0 || !IsOperandEnd(t[k - 1])) continue;
                var ops = new List<int>();
                var operands = new List<(int s, int e)> { (OperandStart(t, k - 1), k - 1) };
                int op = k;
                while (op < t.Count && t[op].Is("+") && op + 1 < t.Count)
                {
                    int e = OperandEnd(t, op + 1);
                    if (e < 0) break;
                    ops.Add(op);
                    operands.Add((op + 1, e));
                    op = e + 1;
                }
                ops.ForEach(x => done.Add(x));
                if (operands.Any(o => IsString(t, o.s, o.e)))
                    ops.ForEach(x => t[x].Text = "||");
            }
        }

        static bool IsOperandEnd(Tok x) => x.Kind != K.Op || x.Text == ")";

        static int OperandEnd(List<Tok> t, int i)
        {
            if (i >= t.Count) return -1;
            if (t[i].Is("case")) return MatchCase(t, i);
            if (t[i].Is("(")) return Match(t, i, 1);
            if (t[i].Kind == K.Word || t[i].Kind == K.Ident)
            {
                while (i + 2 < t.Count && t[i + 1].Is(".") && (t[i + 2].Kind == K.Word || t[i + 2].Kind == K.Ident)) i += 2;
                if (i + 1 < t.Count && t[i + 1].Is("(")) return Match(t, i + 1, 1);
                return i;
            }
            return t[i].Kind == K.Op ? -1 : i;
        }

        static int OperandStart(List<Tok> t, int j)
        {
            if (t[j].Is("end")) return MatchCaseBack(t, j);
            if (t[j].Is(")"))
            {
                j = Match(t, j, -1);
                if (j > 0 && (t[j - 1].Kind == K.Word || t[j - 1].Kind == K.Ident)) j--;
            }
            while (j >= 2 && t[j - 1].Is(".") && (t[j - 2].Kind == K.Word || t[j - 2].Kind == K.Ident)) j -= 2;
            return j;
        }

        static bool IsString(List<Tok> t, int s, int e)
        {
            if (t[s].Kind == K.Str) return true;
            if (t[s].Is("TSQL_CONVERT")) return true;
            if (t[s].Is("cast"))
            {
                for (int i = e - 1; i > s; i--)
                    if (t[i].Is("as")) return new[] { "varchar", "nvarchar", "char", "nchar", "text" }.Any(x => t[i + 1].Is(x));
                return false;
            }
            if (t[s].Is("(")) return IsString(t, s + 1, OperandEnd(t, s + 1));
            if (t[s].Is("case"))
            {
                int depth = 0;
                for (int i = s + 1; i < e; i++)
                {
                    if (t[i].Is("case")) depth++;
                    else if (t[i].Is("end")) depth--;
                    else if (depth == 0 && (t[i].Is("then") || t[i].Is("else")))
                    {
                        int oe = OperandEnd(t, i + 1);
                        if (oe >= 0 && IsString(t, i + 1, oe)) return true;
                    }
                }
            }
            return false;
        }

        static int Match(List<Tok> t, int i, int dir)
        {
            int depth = 0;
            for (; i >= 0 && i < t.Count; i += dir)
            {
                if (t[i].Is("(")) depth += dir;
                else if (t[i].Is(")")) depth -= dir;
                if (depth == 0) return i;
            }
            return dir > 0 ? t.Count - 1 : 0;
        }

        static int MatchCase(List<Tok> t, int i)
        {
            int depth = 0;
            for (; i < t.Count; i++)
            {
                if (t[i].Is("case")) depth++;
                else if (t[i].Is("end") && --depth == 0) return i;
            }
            return t.Count - 1;
        }

        static int MatchCaseBack(List<Tok> t, int j)
        {
            int depth = 0;
            for (; j >= 0; j--)
            {
                if (t[j].Is("end")) depth++;
                else if (t[j].Is("case") && --depth == 0) return j;
            }
            return 0;
        }

        /// <summary>Index of the parenthesis closing the one at open (strings skipped).</summary>
        public static int MatchingParen(string s, int open)
        {
            int depth = 0;
            bool str = false;
            for (int i = open; i < s.Length; i++)
            {
                if (s[i] == '\'') str = !str;
                if (str) continue;
                if (s[i] == '(') depth++;
                else if (s[i] == ')' && --depth == 0) return i;
            }
            return s.Length - 1;
        }

        public static List<string> SplitTopLevel(string s)
        {
            var r = new List<string>();
            int depth = 0, start = 0;
            bool str = false;
            for (int i = 0; i < s.Length; i++)
            {
                if (s[i] == '\'') str = !str;
                if (str) continue;
                if (s[i] == '(') depth++;
                else if (s[i] == ')') depth--;
                else if (s[i] == ',' && depth == 0) { r.Add(s.Substring(start, i - start)); start = i + 1; }
            }
            r.Add(s.Substring(start));
            return r;
        }

        /// <summary>The T-SQL functions the back end's SQL calls, on each new connection.</summary>
        public static void Register(SqliteConnection c)
        {
            // This returns text such as 2024-01-02 03:04:05.678 in local time, not a datetime
            // value as SQL Server's GETDATE does, so comparisons against it are text comparisons.
            c.CreateFunction("GETDATE", () => DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture), false);
            // This counts the UTF-8 bytes of text. SQL Server counts two bytes per character for
            // an nvarchar value, so DATALENGTH(N'abc') is 6 there and 3 here.
            c.CreateFunction("DATALENGTH", (object v) => v == null || v is DBNull ? (long?)null : v is byte[] b ? b.Length : Encoding.UTF8.GetByteCount(Convert.ToString(v, CultureInfo.InvariantCulture)), true);
            c.CreateFunction("TSQL_CONVERT", (string type, object v) => ConvertValue(type, v, null), true);
            c.CreateFunction("TSQL_CONVERT", (string type, object v, long? style) => ConvertValue(type, v, style), true);
        }

        /// <summary>CONVERT to text; style 23 is yyyy-mm-dd, 120 yyyy-mm-dd hh:mi:ss, 108 hh:mi:ss.</summary>
        static string ConvertValue(string type, object v, long? style)
        {
            if (v == null || v is DBNull) return null;
            var s = Convert.ToString(v, CultureInfo.InvariantCulture);
            // The type argument is never read. Without a style, or when the value does not parse
            // as a date, the value comes back as text, so CONVERT(int, '5') gives the text '5'
            // here where SQL Server gives the integer 5.
            if (style == null || !DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, out var d)) return s;
            switch (style)
            {
                case 23: return d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
                case 120: return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                case 108: return d.ToString("HH:mm:ss", CultureInfo.InvariantCulture);
                // Any other style returns the value unchanged, while SQL Server formats it, for
                // example style 101 as mm/dd/yyyy.
                default: return s;
            }
        }

        /// <summary>SQL Server's catalog views as far as the back end reads them: tables, columns and default constraints.</summary>
        public static void SystemViews(SqliteConnection c)
        {
            using (var cmd = c.CreateCommand())
            {
                // These views hold only id, name and xtype, and id, name and cdefault, a small
                // part of the columns SQL Server's sysobjects and syscolumns have.
                cmd.CommandText = @"CREATE TEMP VIEW IF NOT EXISTS sysobjects AS
  SELECT m.rowid AS id, m.name AS name, 'U' AS xtype FROM main.sqlite_master m WHERE m.type = 'table'
  UNION ALL SELECT m.rowid * 10000 + p.cid + 1, 'DF_' || m.name || '_' || p.name, 'D'
  FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table' AND p.dflt_value IS NOT NULL;
CREATE TEMP VIEW IF NOT EXISTS syscolumns AS
  SELECT m.rowid AS id, p.name AS name, CASE WHEN p.dflt_value IS NULL THEN 0 ELSE m.rowid * 10000 + p.cid + 1 END AS cdefault
  FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table';";
                cmd.ExecuteNonQuery();
            }
        }
    }
}
