// Stands in for the Jet SQL engine's dialect: turns the Jet SQL the parts send into SQLite SQL.
using System;
using System.Collections.Generic;
using System.Text;

namespace OleDb
{
    internal enum TokKind { Space, Word, Number, Str, Bracket, Param, Sym }

    internal sealed class Tok
    {
        public TokKind Kind;
        public string Text;

        public Tok(TokKind kind, string text)
        {
            Kind = kind;
            Text = text;
        }

        public bool Is(string word)
        {
            return Kind == TokKind.Word && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase);
        }

        public bool IsSym(string s)
        {
            return Kind == TokKind.Sym && Text == s;
        }

        public bool IsName
        {
            get { return Kind == TokKind.Word || Kind == TokKind.Bracket; }
        }
    }

    internal enum PlanKind { Plain, SelectInto, InsertIn, AlterColumn, AddCounter }

    /// <summary>What a Jet statement becomes: one SQLite statement, or a few steps the command runs.</summary>
    internal sealed class JetPlan
    {
        public PlanKind Kind = PlanKind.Plain;
        public string Sql;          // the SQLite statement (for SelectInto: the SELECT without INTO)
        public string Table;        // SelectInto: new table; AlterColumn/AddCounter: the table
        public string Column;       // AlterColumn/AddCounter: the column
        public string ColumnType;   // AlterColumn: the new SQLite column type
        public string InFile;       // SelectInto/InsertIn: the database named by IN '<file>'
        public string FromFile;     // SelectInto: the database of FROM t IN '<file>'
    }

    internal static class JetSql
    {
        /// <summary>Schema name under which the database of an IN '&lt;file&gt;' clause is attached.</summary>
        internal const string AttachName = "jetin";
        /// <summary>Schema name of the database of a FROM t IN '&lt;file&gt;' clause.</summary>
        internal const string FromName = "jetfrom";

        // ---------------------------------------------------------------- tokens

        /// <summary>
        /// Splits Jet SQL into tokens. "…" and '…' are both string literals in Jet. Each ? is a new
        /// positional parameter; each distinct @name is one, in order of first appearance (Jet binds
        /// OLE DB parameters by position). Parameter tokens become @p1, @p2, ….
        /// </summary>
        internal static List<Tok> Tokenize(string sql)
        {
            var toks = new List<Tok>();
            var named = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
            int count = 0;
            int i = 0, n = sql.Length;
            while (i < n)
            {
                char c = sql[i];
                if (char.IsWhiteSpace(c))
                {
                    int s = i;
                    while (i < n && char.IsWhiteSpace(sql[i])) i++;
                    toks.Add(new Tok(TokKind.Space, sql.Substring(s, i - s)));
                }
                else if (c == '\'' || c == '"')
                {
                    var sb = new StringBuilder();
                    i++;
                    while (i < n)
                    {
                        if (sql[i] == c)
                        {
                            if (i + 1 < n && sql[i + 1] == c) { sb.Append(c); i += 2; continue; }
                            i++;
                            break;
                        }
                        sb.Append(sql[i]);
                        i++;
                    }
                    toks.Add(new Tok(TokKind.Str, sb.ToString()));
                }
                else if (c == '[')
                {
                    int e = sql.IndexOf(']', i + 1);
                    if (e < 0) e = n;
                    toks.Add(new Tok(TokKind.Bracket, sql.Substring(i + 1, e - i - 1)));
                    i = Math.Min(e + 1, n);
                }
                else if (c == '?')
                {
                    count++;
                    toks.Add(new Tok(TokKind.Param, "@p" + count));
                    i++;
                }
                else if (c == '@' && i + 1 < n && (char.IsLetter(sql[i + 1]) || sql[i + 1] == '_'))
                {
                    int s = i + 1;
                    i++;
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_')) i++;
                    string name = sql.Substring(s, i - s);
                    int pos;
                    if (!named.TryGetValue(name, out pos))
                    {
                        pos = ++count;
                        named[name] = pos;
                    }
                    toks.Add(new Tok(TokKind.Param, "@p" + pos));
                }
                else if (char.IsLetter(c) || c == '_')
                {
                    int s = i;
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_')) i++;
                    toks.Add(new Tok(TokKind.Word, sql.Substring(s, i - s)));
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(sql[i + 1])))
                {
                    int s = i;
                    while (i < n && (char.IsDigit(sql[i]) || sql[i] == '.')) i++;
                    if (i < n && (sql[i] == 'e' || sql[i] == 'E'))
                    {
                        int j = i + 1;
                        if (j < n && (sql[j] == '+' || sql[j] == '-')) j++;
                        if (j < n && char.IsDigit(sql[j]))
                        {
                            i = j;
                            while (i < n && char.IsDigit(sql[i])) i++;
                        }
                    }
                    toks.Add(new Tok(TokKind.Number, sql.Substring(s, i - s)));
                }
                else
                {
                    string two = i + 1 < n ? sql.Substring(i, 2) : null;
                    if (two == "<>" || two == "<=" || two == ">=" || two == "!=")
                    {
                        toks.Add(new Tok(TokKind.Sym, two));
                        i += 2;
                    }
                    else
                    {
                        toks.Add(new Tok(TokKind.Sym, c.ToString()));
                        i++;
                    }
                }
            }
            return toks;
        }

        internal static string Render(List<Tok> toks, int from, int to)
        {
            var sb = new StringBuilder();
            for (int i = from; i < to; i++)
            {
                Tok t = toks[i];
                switch (t.Kind)
                {
                    case TokKind.Str: sb.Append('\'').Append(t.Text.Replace("'", "''")).Append('\''); break;
                    case TokKind.Bracket: sb.Append('[').Append(t.Text).Append(']'); break;
                    default: sb.Append(t.Text); break;
                }
            }
            return sb.ToString().Trim();
        }

        internal static string Render(List<Tok> toks)
        {
            return Render(toks, 0, toks.Count);
        }

        /// <summary>Quotes a name for SQLite.</summary>
        internal static string Q(string name)
        {
            return "\"" + name.Replace("\"", "\"\"") + "\"";
        }

        /// <summary>Indexes of the tokens that are not white space.</summary>
        private static List<int> Significant(List<Tok> toks)
        {
            var sig = new List<int>();
            for (int i = 0; i < toks.Count; i++)
                if (toks[i].Kind != TokKind.Space) sig.Add(i);
            return sig;
        }

        /// <summary>Position in sig of the first word w at parenthesis depth 0, from position start; -1 if none.</summary>
        private static int FindTop(List<Tok> toks, List<int> sig, int start, string w)
        {
            int depth = 0;
            for (int k = start; k < sig.Count; k++)
            {
                Tok t = toks[sig[k]];
                if (t.IsSym("(")) depth++;
                else if (t.IsSym(")")) depth--;
                else if (depth == 0 && t.Is(w)) return k;
            }
            return -1;
        }

        // ---------------------------------------------------------------- translation

        /// <summary>
        /// Translates one Jet statement. textTable, when given (the text driver), names the
        /// in-memory table loaded for a file reference such as ElevCsv.txt, or returns null.
        /// </summary>
        internal static JetPlan Translate(string jet, Func<string, string, string> textTable)
        {
            List<Tok> toks = Tokenize(jet ?? "");

            // A trailing ; ends the statement in Jet.
            for (int i = toks.Count - 1; i >= 0; i--)
            {
                if (toks[i].Kind == TokKind.Space) { toks.RemoveAt(i); continue; }
                if (toks[i].IsSym(";")) { toks.RemoveAt(i); continue; }
                break;
            }

            // Text driver: <file>.<ext> names a file of the folder.
            if (textTable != null)
            {
                for (int i = 0; i + 2 < toks.Count; i++)
                {
                    if (toks[i].Kind == TokKind.Word && toks[i + 1].IsSym(".") && toks[i + 2].Kind == TokKind.Word)
                    {
                        string table = textTable(toks[i].Text, toks[i + 2].Text);
                        if (table != null)
                        {
                            toks[i] = new Tok(TokKind.Bracket, table);
                            toks.RemoveRange(i + 1, 2);
                        }
                    }
                }
            }

            // LIKE needs nothing: through OLE DB, Jet takes ANSI-92 wildcards (% and _), as SQLite
            // does, and compares without case, as SQLite's LIKE does.

            var plan = new JetPlan();
            List<int> sig = Significant(toks);
            if (sig.Count == 0)
            {
                plan.Sql = "";
                return plan;
            }
            Tok first = toks[sig[0]];

            if (first.Is("DELETE") && sig.Count > 1 && toks[sig[1]].IsSym("*"))
            {
                // DELETE * FROM t
                toks.RemoveAt(sig[1]);
            }
            else if (first.Is("SELECT"))
            {
                int from = FindTop(toks, sig, 1, "FROM");
                if (from > 0 && from + 3 < sig.Count && toks[sig[from + 1]].IsName
                    && toks[sig[from + 2]].Is("IN") && toks[sig[from + 3]].Kind == TokKind.Str)
                {
                    // … FROM t IN '<file>': t of that database (before INTO's tokens go)
                    plan.FromFile = toks[sig[from + 3]].Text;
                    string table = toks[sig[from + 1]].Text;
                    toks.RemoveRange(sig[from + 2], sig[from + 3] - sig[from + 2] + 1);
                    toks[sig[from + 1]] = new Tok(TokKind.Word, FromName + "." + Q(table));
                }
                int into = FindTop(toks, sig, 1, "INTO");
                if (into > 0 && into + 1 < sig.Count && toks[sig[into + 1]].IsName)
                {
                    // SELECT … INTO t [IN '<file>'] FROM …
                    plan.Kind = PlanKind.SelectInto;
                    plan.Table = toks[sig[into + 1]].Text;
                    int last = into + 1;
                    if (into + 3 < sig.Count && toks[sig[into + 2]].Is("IN") && toks[sig[into + 3]].Kind == TokKind.Str)
                    {
                        plan.InFile = toks[sig[into + 3]].Text;
                        last = into + 3;
                    }
                    toks.RemoveRange(sig[into], sig[last] - sig[into] + 1);
                }
            }
            else if (first.Is("INSERT"))
            {
                // INSERT INTO t IN '<file>' …
                if (sig.Count > 4 && toks[sig[1]].Is("INTO") && toks[sig[2]].IsName
                    && toks[sig[3]].Is("IN") && toks[sig[4]].Kind == TokKind.Str)
                {
                    plan.Kind = PlanKind.InsertIn;
                    plan.InFile = toks[sig[4]].Text;
                    string table = toks[sig[2]].Text;
                    toks.RemoveRange(sig[3], sig[4] - sig[3] + 1);
                    toks[sig[2]] = new Tok(TokKind.Word, AttachName + "." + Q(table));
                }
            }
            else if (first.Is("UPDATE"))
            {
                TranslateUpdate(toks);
            }
            else if (first.Is("CREATE") && sig.Count > 2 && toks[sig[1]].Is("TABLE"))
            {
                TranslateCreateTable(toks, sig);
            }
            else if (first.Is("ALTER") && sig.Count > 4 && toks[sig[1]].Is("TABLE"))
            {
                if (TranslateAlterTable(toks, sig, plan)) return plan;
            }

            plan.Sql = Render(toks);
            return plan;
        }

        /// <summary>
        /// UPDATE t1 INNER JOIN t2 ON c SET … [WHERE w] becomes UPDATE t1 SET … FROM t2 WHERE (c)
        /// [AND (w)]; SET targets lose their table prefix (SET t.x = … is Jet, SET x = … SQLite).
        /// </summary>
        private static void TranslateUpdate(List<Tok> toks)
        {
            List<int> sig = Significant(toks);
            int set = FindTop(toks, sig, 1, "SET");
            if (set < 0) return;
            int where = FindTop(toks, sig, set + 1, "WHERE");
            int setEnd = where < 0 ? toks.Count : sig[where];

            // Strip the prefix of each SET target, back to front so indexes stay valid.
            var targets = new List<int>();
            int depth = 0;
            bool atStart = true;
            for (int k = set + 1; k < sig.Count && sig[k] < setEnd; k++)
            {
                Tok t = toks[sig[k]];
                if (atStart && k + 3 < sig.Count && t.IsName && toks[sig[k + 1]].IsSym(".")
                    && toks[sig[k + 2]].IsName && toks[sig[k + 3]].IsSym("="))
                    targets.Add(k);
                atStart = false;
                if (t.IsSym("(")) depth++;
                else if (t.IsSym(")")) depth--;
                else if (depth == 0 && t.IsSym(",")) atStart = true;
            }
            for (int m = targets.Count - 1; m >= 0; m--)
                toks.RemoveRange(sig[targets[m]], sig[targets[m] + 2] - sig[targets[m]]);

            sig = Significant(toks);
            set = FindTop(toks, sig, 1, "SET");
            int join = FindTop(toks, sig, 1, "JOIN");
            if (join < 0 || join > set) return;
            int on = FindTop(toks, sig, join + 1, "ON");
            if (on < 0 || on > set) return;
            where = FindTop(toks, sig, set + 1, "WHERE");
            int joinStart = toks[sig[join - 1]].Is("INNER") ? join - 1 : join;

            string head = Render(toks, 0, sig[joinStart]);
            string joined = Render(toks, sig[join] + 1, sig[on]);
            string cond = Render(toks, sig[on] + 1, sig[set]);
            string sets = Render(toks, sig[set] + 1, where < 0 ? toks.Count : sig[where]);
            string sql = head + " SET " + sets + " FROM " + joined + " WHERE (" + cond + ")";
            if (where >= 0) sql += " AND (" + Render(toks, sig[where] + 1, toks.Count) + ")";
            toks.Clear();
            toks.Add(new Tok(TokKind.Word, sql));
        }

        /// <summary>CREATE TABLE t (c type, …): each Jet column type becomes its SQLite form.</summary>
        private static void TranslateCreateTable(List<Tok> toks, List<int> sig)
        {
            int open = -1;
            for (int k = 2; k < sig.Count; k++)
                if (toks[sig[k]].IsSym("(")) { open = k; break; }
            if (open < 0) return;

            // Positions (in sig) of the type word of each column definition.
            var types = new List<int>();
            int depth = 0;
            bool atStart = true;
            for (int k = open + 1; k < sig.Count; k++)
            {
                Tok t = toks[sig[k]];
                if (atStart && depth == 0 && t.IsName && !t.Is("CONSTRAINT") && k + 1 < sig.Count
                    && toks[sig[k + 1]].Kind == TokKind.Word)
                    types.Add(k + 1);
                atStart = false;
                if (t.IsSym("(")) depth++;
                else if (t.IsSym(")")) { if (depth == 0) break; depth--; }
                else if (depth == 0 && t.IsSym(",")) atStart = true;
            }
            for (int m = types.Count - 1; m >= 0; m--)
            {
                bool counter;
                int end;
                string type = TypeAt(toks, sig, types[m], out end, out counter);
                if (counter) type = "INTEGER PRIMARY KEY AUTOINCREMENT";
                ReplaceRange(toks, sig[types[m]], sig[end], type);
            }
        }

        /// <summary>
        /// ALTER TABLE t ADD [COLUMN] c type | ALTER [COLUMN] c type | DROP [COLUMN] c |
        /// ADD CONSTRAINT n PRIMARY KEY (…). Returns true when the plan needs no SQL text.
        /// </summary>
        private static bool TranslateAlterTable(List<Tok> toks, List<int> sig, JetPlan plan)
        {
            Tok table = toks[sig[2]];
            Tok verb = toks[sig[3]];
            if (verb.Is("ADD") && toks[sig[4]].Is("CONSTRAINT"))
            {
                // A Jet table's key becomes a unique index (SQLite cannot add a key to a table).
                if (sig.Count > 7 && (toks[sig[6]].Is("PRIMARY") || toks[sig[6]].Is("UNIQUE")))
                {
                    int cols = toks[sig[6]].Is("PRIMARY") ? 8 : 7;
                    if (cols < sig.Count)
                    {
                        string sql = "CREATE UNIQUE INDEX " + Q(table.Text + "_" + toks[sig[5]].Text) + " ON "
                            + Q(table.Text) + " " + Render(toks, sig[cols], toks.Count);
                        toks.Clear();
                        toks.Add(new Tok(TokKind.Word, sql));
                    }
                }
                return false;
            }
            if (!verb.Is("ADD") && !verb.Is("ALTER")) return false;

            int col = toks[sig[4]].Is("COLUMN") ? 5 : 4;
            if (col + 1 >= sig.Count || toks[sig[col + 1]].Kind != TokKind.Word) return false;
            bool counter;
            int end;
            string type = TypeAt(toks, sig, col + 1, out end, out counter);
            if (verb.Is("ALTER"))
            {
                plan.Kind = PlanKind.AlterColumn;
                plan.Table = table.Text;
                plan.Column = toks[sig[col]].Text;
                plan.ColumnType = type;
                return true;
            }
            if (counter)
            {
                plan.Kind = PlanKind.AddCounter;
                plan.Table = table.Text;
                plan.Column = toks[sig[col]].Text;
                return true;
            }
            ReplaceRange(toks, sig[col + 1], sig[end], type);
            return false;
        }

        private static void ReplaceRange(List<Tok> toks, int from, int toInclusive, string text)
        {
            toks.RemoveRange(from, toInclusive - from + 1);
            toks.Insert(from, new Tok(TokKind.Word, text));
        }

        /// <summary>Reads a Jet type at sig position k (a word, maybe with (n[,m])); end is its last position.</summary>
        private static string TypeAt(List<Tok> toks, List<int> sig, int k, out int end, out bool counter)
        {
            string name = toks[sig[k]].Text;
            string args = "";
            end = k;
            if (k + 1 < sig.Count && toks[sig[k + 1]].IsSym("("))
            {
                int close = k + 1;
                while (close < sig.Count && !toks[sig[close]].IsSym(")")) close++;
                if (close < sig.Count)
                {
                    args = Render(toks, sig[k + 1], sig[close] + 1).Replace(" ", "");
                    end = close;
                }
            }
            return SqliteType(name, args, out counter);
        }

        // ---------------------------------------------------------------- types

        /// <summary>
        /// SQLite column type for a Jet type name (Text(n), Memo, Long, Integer, Short, Byte, Single,
        /// Double/Float, Currency, DateTime, YesNo, Counter/AutoIncrement …). Text columns compare
        /// without regard to case, as Jet does. counter is set for Counter/AutoIncrement.
        /// </summary>
        internal static string SqliteType(string jetName, string args, out bool counter)
        {
            counter = false;
            switch (jetName.ToUpperInvariant())
            {
                case "TEXT": case "CHAR": case "VARCHAR": case "CHARACTER": case "STRING":
                case "ALPHANUMERIC": case "NCHAR": case "NVARCHAR":
                    return "TEXT" + args + " COLLATE NOCASE";
                case "MEMO": case "LONGTEXT": case "LONGCHAR": case "NOTE": case "NTEXT":
                    return "LONGTEXT COLLATE NOCASE";
                case "LONG": case "INTEGER": case "INT": case "INTEGER4":
                    return "INTEGER";
                case "SHORT": case "SMALLINT": case "INTEGER2":
                    return "SMALLINT";
                case "BYTE": case "TINYINT": case "INTEGER1":
                    return "TINYINT";
                case "SINGLE": case "REAL": case "FLOAT4": case "IEEESINGLE":
                    return "SINGLE";
                case "DOUBLE": case "FLOAT": case "FLOAT8": case "IEEEDOUBLE": case "NUMBER":
                    return "DOUBLE";
                case "CURRENCY": case "MONEY":
                    return "CURRENCY";
                case "DECIMAL": case "NUMERIC": case "DEC":
                    return "DECIMAL" + args;
                case "DATETIME": case "DATE": case "TIME": case "TIMESTAMP":
                    return "DATETIME";
                case "YESNO": case "BIT": case "LOGICAL": case "LOGICAL1": case "BOOLEAN":
                    return "YESNO";
                case "COUNTER": case "AUTOINCREMENT": case "IDENTITY":
                    counter = true;
                    return "COUNTER";
                case "BINARY": case "VARBINARY": case "LONGBINARY": case "OLEOBJECT": case "GENERAL": case "IMAGE":
                    return "BLOB";
                default:
                    return jetName + args;
            }
        }

        /// <summary>
        /// .NET type of a column from the type it was declared with in the SQLite file (the SQLite
        /// names above, and the usual SQLite ones); null when the type says nothing.
        /// </summary>
        internal static Type ClrType(string declared)
        {
            if (string.IsNullOrEmpty(declared)) return null;
            int e = 0;
            while (e < declared.Length && (char.IsLetterOrDigit(declared[e]) || declared[e] == '_')) e++;
            switch (declared.Substring(0, e).ToUpperInvariant())
            {
                case "INTEGER": case "INT": case "LONG": case "INTEGER4": case "MEDIUMINT":
                case "COUNTER": case "AUTOINCREMENT":
                    return typeof(int);
                case "SMALLINT": case "SHORT": case "INTEGER2":
                    return typeof(short);
                case "TINYINT": case "BYTE": case "INTEGER1":
                    return typeof(byte);
                case "BIGINT":
                    return typeof(long);
                case "SINGLE": case "FLOAT4":
                    return typeof(float);
                case "DOUBLE": case "FLOAT": case "REAL": case "FLOAT8": case "NUMBER":
                    return typeof(double);
                case "CURRENCY": case "MONEY": case "DECIMAL": case "NUMERIC":
                    return typeof(decimal);
                case "DATETIME": case "DATE": case "TIME": case "TIMESTAMP":
                    return typeof(DateTime);
                case "YESNO": case "BIT": case "BOOLEAN": case "BOOL": case "LOGICAL":
                    return typeof(bool);
                case "TEXT": case "CHAR": case "VARCHAR": case "NVARCHAR": case "NCHAR": case "MEMO":
                case "LONGTEXT": case "LONGCHAR": case "CLOB": case "STRING": case "NOTE": case "CHARACTER":
                case "ALPHANUMERIC":
                    return typeof(string);
                case "BLOB": case "BINARY": case "VARBINARY": case "LONGBINARY": case "OLEOBJECT": case "IMAGE":
                    return typeof(byte[]);
                default:
                    return null;
            }
        }
    }
}
