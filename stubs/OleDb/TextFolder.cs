// Stands in for Jet's text driver (Extended Properties 'text;…'): a folder's delimited files as tables, per its schema.ini.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using Mono.Data.Sqlite;

namespace OleDb
{
    internal sealed class TextFolder
    {
        private readonly string folder;
        private readonly bool header = true;
        private readonly char delimiter = ',';
        private readonly SqliteConnection db;

        internal TextFolder(string folder, string extendedProperties, SqliteConnection db)
        {
            this.folder = folder;
            this.db = db;
            foreach (string part in extendedProperties.Split(';'))
            {
                int eq = part.IndexOf('=');
                if (eq < 0) continue;
                string key = part.Substring(0, eq).Trim();
                string value = part.Substring(eq + 1).Trim();
                if (key.Equals("HDR", StringComparison.OrdinalIgnoreCase))
                    header = value.Equals("Yes", StringComparison.OrdinalIgnoreCase);
                else if (key.Equals("FMT", StringComparison.OrdinalIgnoreCase))
                    delimiter = Delimiter(value, delimiter);
            }
        }

        /// <summary>
        /// Reads the file name.ext of the folder into a table of the connection's in-memory
        /// database (read again for each statement, as Jet reads the file) and names that table;
        /// null when there is no such file.
        /// </summary>
        internal string Load(string name, string ext)
        {
            string fileName = name + "." + ext;
            string path = OleDbConnection.ResolvePath(Path.Combine(folder, fileName));
            if (!File.Exists(path)) return null;

            bool hasHeader = header;
            char delim = delimiter;
            var schemaColumns = new SortedDictionary<int, string[]>();
            // Only ColNameHeader, Format and ColN keys are read; Jet also honours keys such as
            // CharacterSet, DateTimeFormat, DecimalSymbol, TextDelimiter and MaxScanRows, and here
            // fields are always quoted with double quotes.
            foreach (KeyValuePair<string, string> setting in SchemaSection(fileName))
            {
                if (setting.Key.Equals("ColNameHeader", StringComparison.OrdinalIgnoreCase))
                    hasHeader = setting.Value.Equals("True", StringComparison.OrdinalIgnoreCase);
                else if (setting.Key.Equals("Format", StringComparison.OrdinalIgnoreCase))
                    delim = Delimiter(setting.Value, delim);
                else if (setting.Key.StartsWith("Col", StringComparison.OrdinalIgnoreCase))
                {
                    int number;
                    if (int.TryParse(setting.Key.Substring(3), out number))
                        schemaColumns[number] = ColumnSpec(setting.Value);
                }
            }

            var rows = new List<List<string>>();
            foreach (string line in File.ReadAllLines(path))
                if (line.Trim().Length > 0) rows.Add(Split(line, delim));
            List<string> headerNames = null;
            if (hasHeader && rows.Count > 0)
            {
                headerNames = rows[0];
                rows.RemoveAt(0);
            }

            var names = new List<string>();
            var types = new List<string>();
            if (schemaColumns.Count > 0)
            {
                foreach (string[] spec in schemaColumns.Values)
                {
                    bool counter;
                    names.Add(spec[0]);
                    // In schema.ini, Integer is the 2-byte integer (Short).
                    string jetType = spec[1].Equals("Integer", StringComparison.OrdinalIgnoreCase) ? "Short" : spec[1];
                    types.Add(JetSql.SqliteType(jetType, "", out counter));
                }
            }
            else
            {
                int count = headerNames != null ? headerNames.Count : 0;
                foreach (List<string> row in rows) count = Math.Max(count, row.Count);
                for (int c = 0; c < count; c++)
                {
                    names.Add(headerNames != null && c < headerNames.Count && headerNames[c].Length > 0 ? headerNames[c] : "F" + (c + 1));
                    types.Add(GuessType(rows, c));
                }
            }

            string table = name + "#" + ext;
            var create = new StringBuilder("CREATE TABLE " + JetSql.Q(table) + " (");
            var insert = new StringBuilder("INSERT INTO " + JetSql.Q(table) + " VALUES (");
            for (int c = 0; c < names.Count; c++)
            {
                if (c > 0) { create.Append(", "); insert.Append(", "); }
                create.Append(JetSql.Q(names[c])).Append(' ').Append(types[c]);
                insert.Append("@v").Append(c);
            }
            create.Append(')');
            insert.Append(')');

            using (SqliteTransaction tx = db.BeginTransaction())
            {
                using (var cmd = new SqliteCommand("DROP TABLE IF EXISTS " + JetSql.Q(table), db, tx))
                    cmd.ExecuteNonQuery();
                using (var cmd = new SqliteCommand(create.ToString(), db, tx))
                    cmd.ExecuteNonQuery();
                using (var cmd = new SqliteCommand(insert.ToString(), db, tx))
                {
                    foreach (List<string> row in rows)
                    {
                        cmd.Parameters.Clear();
                        for (int c = 0; c < names.Count; c++)
                            cmd.Parameters.Add(new SqliteParameter("@v" + c, Value(c < row.Count ? row[c] : "", types[c])));
                        cmd.ExecuteNonQuery();
                    }
                }
                tx.Commit();
            }
            return table;
        }

        /// <summary>The key=value lines of the [fileName] section of the folder's schema.ini.</summary>
        private IEnumerable<KeyValuePair<string, string>> SchemaSection(string fileName)
        {
            string ini = OleDbConnection.ResolvePath(Path.Combine(folder, "schema.ini"));
            if (!File.Exists(ini)) yield break;
            bool inSection = false;
            foreach (string raw in File.ReadAllLines(ini))
            {
                string line = raw.Trim();
                if (line.StartsWith("["))
                {
                    inSection = line.TrimStart('[').TrimEnd(']').Trim().Equals(fileName, StringComparison.OrdinalIgnoreCase);
                    continue;
                }
                int eq = line.IndexOf('=');
                if (inSection && eq > 0)
                    yield return new KeyValuePair<string, string>(line.Substring(0, eq).Trim(), line.Substring(eq + 1).Trim());
            }
        }

        /// <summary>Col1=Name Type [Width n] → {name, type}; a name may be in double quotes.</summary>
        private static string[] ColumnSpec(string value)
        {
            string name, rest;
            if (value.StartsWith("\""))
            {
                int close = value.IndexOf('"', 1);
                if (close < 0) close = value.Length;
                name = value.Substring(1, close - 1);
                rest = close + 1 < value.Length ? value.Substring(close + 1) : "";
            }
            else
            {
                string[] words = value.Split(new[] { ' ', '\t' }, 2, StringSplitOptions.RemoveEmptyEntries);
                name = words.Length > 0 ? words[0] : "";
                rest = words.Length > 1 ? words[1] : "";
            }
            string[] typeWords = rest.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
            // Any Width after the type is dropped here, while Jet uses it for fixed-length files.
            return new[] { name, typeWords.Length > 0 ? typeWords[0] : "Text" };
        }

        /// <summary>Delimiter of a FMT / Format value: CSVDelimited, TabDelimited, Delimited(x).</summary>
        private static char Delimiter(string format, char current)
        {
            if (format.Equals("TabDelimited", StringComparison.OrdinalIgnoreCase)) return '\t';
            if (format.Equals("CSVDelimited", StringComparison.OrdinalIgnoreCase)) return ',';
            if (format.StartsWith("Delimited(", StringComparison.OrdinalIgnoreCase) && format.Length > 11) return format[10];
            if (format.Equals("Delimited", StringComparison.OrdinalIgnoreCase)) return ',';
            // FixedLength is not handled: the delimiter stays as it was, whereas Jet cuts each
            // field by its column's Width.
            return current;
        }

        private static List<string> Split(string line, char delim)
        {
            var fields = new List<string>();
            int i = 0;
            while (true)
            {
                var sb = new StringBuilder();
                while (i < line.Length && line[i] == ' ') i++;
                if (i < line.Length && line[i] == '"')
                {
                    i++;
                    while (i < line.Length)
                    {
                        if (line[i] == '"')
                        {
                            if (i + 1 < line.Length && line[i + 1] == '"') { sb.Append('"'); i += 2; continue; }
                            i++;
                            break;
                        }
                        sb.Append(line[i++]);
                    }
                    while (i < line.Length && line[i] != delim) i++;
                    fields.Add(sb.ToString());
                }
                else
                {
                    while (i < line.Length && line[i] != delim) sb.Append(line[i++]);
                    fields.Add(sb.ToString().Trim());
                }
                if (i >= line.Length) break;
                i++;
            }
            return fields;
        }

        /// <summary>Without schema.ini columns, Jet reads the rows: whole numbers, numbers, else text.</summary>
        private static string GuessType(List<List<string>> rows, int c)
        {
            // Every row is scanned here, while Jet samples only the first MaxScanRows rows; Jet
            // can also guess dates and currency, which this stub never does.
            bool whole = true, number = true, any = false;
            foreach (List<string> row in rows)
            {
                if (c >= row.Count || row[c].Length == 0) continue;
                any = true;
                long l;
                double d;
                if (!long.TryParse(row[c], NumberStyles.Integer, CultureInfo.InvariantCulture, out l)) whole = false;
                if (!double.TryParse(row[c], NumberStyles.Float, CultureInfo.InvariantCulture, out d)) number = false;
            }
            if (any && whole) return "INTEGER";
            if (any && number) return "DOUBLE";
            return "TEXT COLLATE NOCASE";
        }

        /// <summary>A field as the column's type holds it; what does not fit is Null, as in Jet.</summary>
        private static object Value(string field, string sqliteType)
        {
            if (field.Length == 0) return DBNull.Value;
            Type t = JetSql.ClrType(sqliteType);
            if (t == typeof(int) || t == typeof(short) || t == typeof(byte) || t == typeof(long))
            {
                long l;
                return long.TryParse(field, NumberStyles.Integer, CultureInfo.InvariantCulture, out l) ? (object)l : DBNull.Value;
            }
            if (t == typeof(double) || t == typeof(float) || t == typeof(decimal))
            {
                double d;
                return double.TryParse(field, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? (object)d : DBNull.Value;
            }
            return field;
        }
    }
}
