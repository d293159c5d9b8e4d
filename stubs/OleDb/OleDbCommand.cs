// Stands in for System.Data.OleDb.OleDbCommand: runs the Jet SQL the parts write on SQLite.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Text;
using Mono.Data.Sqlite;

namespace OleDb
{
    public sealed class OleDbCommand : DbCommand
    {
        private OleDbConnection connection;
        private string commandText = "";
        private int commandTimeout = 30;
        private readonly OleDbParameterCollection parameters = new OleDbParameterCollection();

        public OleDbCommand()
        {
        }

        public OleDbCommand(string cmdText)
        {
            CommandText = cmdText;
        }

        public OleDbCommand(string cmdText, OleDbConnection connection)
        {
            CommandText = cmdText;
            this.connection = connection;
        }

        public override string CommandText
        {
            get { return commandText; }
            set { commandText = value ?? ""; }
        }

        public override int CommandTimeout
        {
            get { return commandTimeout; }
            // Any value is accepted here, while OleDbCommand throws an ArgumentException when the
            // timeout is negative.
            set { commandTimeout = value; }
        }

        public override CommandType CommandType
        {
            // This always reports Text and ignores any assignment, while OleDbCommand stores the
            // value and also supports StoredProcedure and TableDirect.
            get { return CommandType.Text; }
            set { }
        }

        public override bool DesignTimeVisible { get; set; }

        public override UpdateRowSource UpdatedRowSource { get; set; }

        public new OleDbConnection Connection
        {
            get { return connection; }
            set { connection = value; }
        }

        protected override DbConnection DbConnection
        {
            get { return connection; }
            set { connection = (OleDbConnection)value; }
        }

        public new OleDbParameterCollection Parameters
        {
            get { return parameters; }
        }

        protected override DbParameterCollection DbParameterCollection
        {
            get { return parameters; }
        }

        protected override DbTransaction DbTransaction
        {
            // The transaction here is always null and an assigned one is dropped, while
            // OleDbCommand keeps and returns the transaction it is given.
            get { return null; }
            set { }
        }

        /// <summary>
        /// Cancel does nothing in this stub, while OleDbCommand asks the provider to stop the
        /// running command.
        /// </summary>
        public override void Cancel()
        {
        }

        /// <summary>
        /// Prepare does nothing in this stub, while OleDbCommand prepares the statement on the data
        /// source before it runs.
        /// </summary>
        public override void Prepare()
        {
        }

        protected override DbParameter CreateDbParameter()
        {
            return new OleDbParameter();
        }

        public override int ExecuteNonQuery()
        {
            JetPlan plan = Plan();
            try
            {
                switch (plan.Kind)
                {
                    case PlanKind.SelectInto: return InDatabase(plan.FromFile, () => SelectInto(plan), JetSql.FromName);
                    case PlanKind.InsertIn: return InDatabase(plan.InFile, () => Run(plan.Sql));
                    case PlanKind.AlterColumn: AlterColumn(plan); return -1;
                    case PlanKind.AddCounter: AddCounter(plan); return -1;
                }
                // Rows affected for INSERT, UPDATE and DELETE; -1 for other statements.
                int rows = Run(plan.Sql);
                string verb = plan.Sql.Split(' ', '\t', '\r', '\n')[0].ToUpperInvariant();
                return verb == "INSERT" || verb == "UPDATE" || verb == "DELETE" ? rows : -1;
            }
            catch (SqliteException ex)
            {
                throw new OleDbException(ex.Message, ex);
            }
        }

        public override object ExecuteScalar()
        {
            using (DbDataReader r = ExecuteDbDataReader(CommandBehavior.Default))
                return r.Read() ? r.GetValue(0) : null;
        }

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior)
        {
            JetPlan plan = Plan();
            SqliteCommand cmd = Sqlite(plan.Sql);
            try
            {
                return new OleDbDataReader(cmd.ExecuteReader(behavior), cmd);
            }
            catch (SqliteException ex)
            {
                cmd.Dispose();
                throw new OleDbException(ex.Message, ex);
            }
        }

        private JetPlan Plan()
        {
            if (connection == null)
                throw new InvalidOperationException("ExecuteNonQuery: Connection property has not been initialized.");
            if (connection.State != ConnectionState.Open)
                throw new InvalidOperationException("ExecuteNonQuery requires an open and available Connection. The connection's current state is closed.");
            return JetSql.Translate(commandText, connection.TextTables);
        }

        /// <summary>An SQLite command for sql with this command's parameters bound as @p1, @p2, ….</summary>
        private SqliteCommand Sqlite(string sql)
        {
            var cmd = new SqliteCommand(sql, connection.Sqlite);
            cmd.CommandTimeout = commandTimeout;
            for (int i = 0; i < parameters.Count; i++)
                cmd.Parameters.Add(new SqliteParameter("@p" + (i + 1), BindValue(parameters[i].Value)));
            return cmd;
        }

        private int Run(string sql)
        {
            using (SqliteCommand cmd = Sqlite(sql))
                return cmd.ExecuteNonQuery();
        }

        private static object BindValue(object value)
        {
            if (value == null) return DBNull.Value;
            if (value is bool) return (bool)value ? -1 : 0;   // Jet's True is -1
            if (value is decimal) return (double)(decimal)value;
            if (value is char) return value.ToString();
            return value;
        }

        /// <summary>Runs action with the database of an IN '&lt;file&gt;' clause attached.</summary>
        private int InDatabase(string file, Func<int> action, string name = JetSql.AttachName)
        {
            if (file == null) return action();
            string path = OleDbConnection.ResolvePath(file);
            if (!System.IO.File.Exists(path))
                throw new OleDbException("Could not find file '" + file + "'.");
            SqliteConnection c = connection.Sqlite;
            using (var attach = new SqliteCommand("ATTACH DATABASE @file AS " + name, c))
            {
                attach.Parameters.Add(new SqliteParameter("@file", path));
                attach.ExecuteNonQuery();
            }
            try
            {
                return action();
            }
            finally
            {
                using (var detach = new SqliteCommand("DETACH DATABASE " + name, c))
                    detach.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// SELECT … INTO t [IN '&lt;file&gt;'] FROM …: makes t with the columns and types of the
        /// result (text columns compare without case, as in Jet) and fills it.
        /// </summary>
        private int SelectInto(JetPlan plan)
        {
            return InDatabase(plan.InFile, () =>
            {
                string target = (plan.InFile != null ? JetSql.AttachName + "." : "") + JetSql.Q(plan.Table);
                var create = new StringBuilder("CREATE TABLE " + target + " (");
                using (SqliteCommand cmd = Sqlite(plan.Sql))
                using (SqliteDataReader r = cmd.ExecuteReader())
                {
                    bool row = r.Read();
                    for (int i = 0; i < r.FieldCount; i++)
                    {
                        string type = r.GetDataTypeName(i);
                        Type clr = JetSql.ClrType(type);
                        if (clr == null && row && !r.IsDBNull(i))
                        {
                            object v = r.GetValue(i);
                            if (v is long || v is int) { type = "INTEGER"; clr = typeof(int); }
                            else if (v is double) { type = "DOUBLE"; clr = typeof(double); }
                            else if (v is string) { type = "TEXT"; clr = typeof(string); }
                        }
                        if (clr == null) type = "";
                        if (i > 0) create.Append(", ");
                        create.Append(JetSql.Q(r.GetName(i))).Append(' ').Append(type);
                        if (clr == typeof(string)) create.Append(" COLLATE NOCASE");
                    }
                }
                create.Append(')');
                Run(create.ToString());
                return Run("INSERT INTO " + target + " " + plan.Sql);
            });
        }

        private struct ColumnInfo
        {
            public string Name, Type, Default;
            public bool NotNull;
            public int Key;
        }

        /// <summary>
        /// ALTER TABLE t ALTER COLUMN c type: SQLite cannot change a column, so the table is made
        /// anew with the new type and its rows, indexes and triggers.
        /// </summary>
        private void AlterColumn(JetPlan plan)
        {
            SqliteConnection c = connection.Sqlite;
            var columns = new List<ColumnInfo>();
            using (var cmd = new SqliteCommand("PRAGMA table_info(" + JetSql.Q(plan.Table) + ")", c))
            using (SqliteDataReader r = cmd.ExecuteReader())
            {
                while (r.Read())
                {
                    var col = new ColumnInfo
                    {
                        Name = Convert.ToString(r["name"]),
                        Type = Convert.ToString(r["type"]),
                        NotNull = Convert.ToInt64(r["notnull"]) != 0,
                        Default = r["dflt_value"] is DBNull ? null : Convert.ToString(r["dflt_value"]),
                        Key = Convert.ToInt32(r["pk"])
                    };
                    if (col.Name.Equals(plan.Column, StringComparison.OrdinalIgnoreCase)) col.Type = plan.ColumnType;
                    else if (JetSql.ClrType(col.Type) == typeof(string)) col.Type += " COLLATE NOCASE";
                    columns.Add(col);
                }
            }
            if (columns.Count == 0)
                throw new OleDbException("The Microsoft Jet database engine cannot find the input table or query '" + plan.Table + "'.");
            if (!columns.Exists(x => x.Name.Equals(plan.Column, StringComparison.OrdinalIgnoreCase)))
                throw new OleDbException("Field '" + plan.Column + "' does not exist in table '" + plan.Table + "'.");

            var others = new List<string>();
            using (var cmd = new SqliteCommand("SELECT sql FROM sqlite_master WHERE tbl_name = @t AND type IN ('index', 'trigger') AND sql IS NOT NULL", c))
            {
                cmd.Parameters.Add(new SqliteParameter("@t", plan.Table));
                using (SqliteDataReader r = cmd.ExecuteReader())
                    while (r.Read()) others.Add(r.GetString(0));
            }

            string temp = plan.Table + "__altered";
            var create = new StringBuilder("CREATE TABLE " + JetSql.Q(temp) + " (");
            var names = new StringBuilder();
            var keys = new List<string>();
            foreach (ColumnInfo col in columns)
            {
                if (names.Length > 0) { create.Append(", "); names.Append(", "); }
                create.Append(JetSql.Q(col.Name)).Append(' ').Append(col.Type);
                if (col.NotNull) create.Append(" NOT NULL");
                if (col.Default != null) create.Append(" DEFAULT ").Append(col.Default);
                names.Append(JetSql.Q(col.Name));
                if (col.Key > 0) keys.Add(JetSql.Q(col.Name));
            }
            if (keys.Count > 0) create.Append(", PRIMARY KEY (").Append(string.Join(", ", keys)).Append(')');
            create.Append(')');

            using (SqliteTransaction tx = c.BeginTransaction())
            {
                var steps = new List<string>
                {
                    create.ToString(),
                    "INSERT INTO " + JetSql.Q(temp) + " (" + names + ") SELECT " + names + " FROM " + JetSql.Q(plan.Table),
                    "DROP TABLE " + JetSql.Q(plan.Table),
                    "ALTER TABLE " + JetSql.Q(temp) + " RENAME TO " + JetSql.Q(plan.Table)
                };
                steps.AddRange(others);
                foreach (string step in steps)
                    using (var cmd = new SqliteCommand(step, c, tx))
                        cmd.ExecuteNonQuery();
                tx.Commit();
            }
        }

        /// <summary>
        /// ALTER TABLE t ADD COLUMN c COUNTER/AUTOINCREMENT: as in Jet, the rows there are numbered
        /// 1, 2, … and each new row gets the next number.
        /// </summary>
        private void AddCounter(JetPlan plan)
        {
            string t = JetSql.Q(plan.Table), col = JetSql.Q(plan.Column);
            Run("ALTER TABLE " + t + " ADD COLUMN " + col + " COUNTER");
            Run("UPDATE " + t + " SET " + col + " = n.rn FROM (SELECT rowid AS r, row_number() OVER (ORDER BY rowid) AS rn FROM " + t + ") AS n WHERE n.r = " + t + ".rowid");
            Run("CREATE TRIGGER " + JetSql.Q(plan.Table + "_" + plan.Column + "_counter") + " AFTER INSERT ON " + t
                + " WHEN NEW." + col + " IS NULL BEGIN UPDATE " + t + " SET " + col + " = (SELECT IFNULL(MAX(" + col + "), 0) + 1 FROM " + t
                + ") WHERE rowid = NEW.rowid; END");
        }
    }
}
