// Stands in for System.Data.OleDb.OleDbConnection (Jet/ACE provider): an .mdb is an SQLite file.
using System;
using System.Data;
using System.Data.Common;
using System.IO;
using Mono.Data.Sqlite;

namespace OleDb
{
    public sealed class OleDbConnection : DbConnection
    {
        private string connectionString = "";
        private SqliteConnection sqlite;
        private TextFolder textFolder;

        public OleDbConnection()
        {
        }

        public OleDbConnection(string connectionString)
        {
            ConnectionString = connectionString;
        }

        public override string ConnectionString
        {
            get { return connectionString; }
            set { connectionString = value ?? ""; }
        }

        public override string Database
        {
            get { return ""; }
        }

        /// <summary>The Data Source of the connection string, as written.</summary>
        public override string DataSource
        {
            get { return Setting("Data Source") ?? ""; }
        }

        public override string ServerVersion
        {
            // A fixed value, given even while closed; the real property reports the provider's
            // version and throws InvalidOperationException on a closed connection.
            get { return "04.00.0000"; }
        }

        public override ConnectionState State
        {
            get { return sqlite == null ? ConnectionState.Closed : ConnectionState.Open; }
        }

        public override void ChangeDatabase(string databaseName)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Opens the database file named by Data Source; a missing file fails as it does in Jet.
        /// With Extended Properties 'text;…' Data Source is a folder whose files are tables.
        /// </summary>
        public override void Open()
        {
            if (sqlite != null)
                throw new InvalidOperationException("The connection was not closed. The connection's current state is open.");
            // The Provider keyword is never read here, while the real class needs one and loads
            // that OLE DB provider.
            string source = DataSource;
            string extended = Setting("Extended Properties");
            if (extended != null && extended.Split(';')[0].Trim().Equals("text", StringComparison.OrdinalIgnoreCase))
            {
                string folder = ResolvePath(source);
                if (!Directory.Exists(folder))
                    throw new OleDbException("'" + source + "' is not a valid path.  Make sure that the path name is spelled correctly and that you are connected to the server on which the file resides.");
                var memory = new SqliteConnection("Data Source=:memory:");
                memory.Open();
                textFolder = new TextFolder(folder, extended, memory);
                sqlite = memory;
                return;
            }
            sqlite = OpenSqlite(source);
        }

        public override void Close()
        {
            if (sqlite == null) return;
            sqlite.Dispose();
            sqlite = null;
            textFolder = null;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            // Transactions are not supported in this stub; the real connection begins one through
            // the provider, and Jet supports them.
            throw new NotSupportedException();
        }

        protected override DbCommand CreateDbCommand()
        {
            return new OleDbCommand(null, this);
        }

        /// <summary>
        /// OleDbSchemaGuid.Tables: TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, TABLE_TYPE, one row per
        /// table; restrictions are {catalog, schema, table name, table type}.
        /// </summary>
        public DataTable GetOleDbSchemaTable(Guid schema, object[] restrictions)
        {
            // Only the Tables rowset is served here; the real method accepts any OleDbSchemaGuid
            // the provider supports.
            if (schema != OleDbSchemaGuid.Tables)
                throw new ArgumentException("The schema is not supported.", "schema");
            SqliteConnection c = Sqlite;
            string name = restrictions != null && restrictions.Length > 2 ? restrictions[2] as string : null;
            string type = restrictions != null && restrictions.Length > 3 ? restrictions[3] as string : null;

            // The real Tables rowset has further columns, such as TABLE_GUID, DESCRIPTION,
            // DATE_CREATED and DATE_MODIFIED, and lists views and system tables too; here every
            // row is a TABLE, and catalog and schema restrictions are ignored.
            var dt = new DataTable("Tables");
            dt.Columns.Add("TABLE_CATALOG", typeof(string));
            dt.Columns.Add("TABLE_SCHEMA", typeof(string));
            dt.Columns.Add("TABLE_NAME", typeof(string));
            dt.Columns.Add("TABLE_TYPE", typeof(string));
            if (type != null && !type.Equals("TABLE", StringComparison.OrdinalIgnoreCase)) return dt;
            using (var cmd = new SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!' ORDER BY name", c))
            using (SqliteDataReader r = cmd.ExecuteReader())
            {
                while (r.Read())
                {
                    string table = r.GetString(0);
                    if (name == null || name.Equals(table, StringComparison.OrdinalIgnoreCase))
                        dt.Rows.Add(DBNull.Value, DBNull.Value, table, "TABLE");
                }
            }
            return dt;
        }

        /// <summary>
        /// Opens the SQLite file that stands for an Access database (.mdb) at path, as this
        /// connection does (backslashes and letter case as on Windows); fails if it does not exist.
        /// </summary>
        public static SqliteConnection OpenSqlite(string path)
        {
            string file = ResolvePath(path);
            if (string.IsNullOrEmpty(file) || !File.Exists(file))
                throw new OleDbException("Could not find file '" + path + "'.");
            var builder = new DbConnectionStringBuilder();
            builder["Data Source"] = file;
            builder["Version"] = 3;
            var c = new SqliteConnection(builder.ConnectionString);
            try
            {
                c.Open();
            }
            catch (SqliteException ex)
            {
                c.Dispose();
                throw new OleDbException(ex.Message, ex);
            }
            return c;
        }

        /// <summary>
        /// A Windows path as the parts write it, for this file system: \ becomes /, and each part
        /// matches an existing entry regardless of letter case, as on Windows.
        /// </summary>
        internal static string ResolvePath(string path)
        {
            if (string.IsNullOrEmpty(path) || Path.DirectorySeparatorChar != '/') return path;
            string[] parts = path.Replace('\\', '/').Split('/');
            string current = parts[0].Length == 0 ? "/" : "";
            for (int i = 0; i < parts.Length; i++)
            {
                string part = parts[i];
                if (part.Length == 0) continue;
                string dir = current.Length == 0 ? "." : current;
                string found = null;
                if (Directory.Exists(dir))
                {
                    foreach (string entry in Directory.EnumerateFileSystemEntries(dir))
                    {
                        string entryName = Path.GetFileName(entry);
                        if (entryName == part) { found = entryName; break; }
                        if (found == null && string.Equals(entryName, part, StringComparison.OrdinalIgnoreCase)) found = entryName;
                    }
                }
                current = Path.Combine(current, found ?? part);
            }
            return current;
        }

        internal SqliteConnection Sqlite
        {
            get
            {
                if (sqlite == null)
                    throw new InvalidOperationException("The connection's current state is closed.");
                return sqlite;
            }
        }

        /// <summary>For the text driver: the in-memory table loaded from file.ext, or null.</summary>
        internal Func<string, string, string> TextTables
        {
            get
            {
                if (textFolder == null) return null;
                return textFolder.Load;
            }
        }

        private string Setting(string key)
        {
            var builder = new DbConnectionStringBuilder();
            builder.ConnectionString = connectionString;
            object value;
            return builder.TryGetValue(key, out value) ? Convert.ToString(value) : null;
        }
    }
}
