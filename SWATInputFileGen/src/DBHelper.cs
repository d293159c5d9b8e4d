/*
 * Runs SQL text against a Jet OLE DB database file whose path is set through DBPath. Each call
 * opens its own connection, runs the query and closes the connection before returning.
 * GetDataTable fills a new table with all rows; GetScalar returns only the first column of the
 * first row.
 */
using System;
using OleDb;
using System.Data;

namespace SWAT_InputFileGen
{
    public class DBHelper
    {
        private string _DBPath;
        public DBHelper()
        {
        }
        public string DBPath {
            get { return _DBPath; }
            set { _DBPath = value; }
        }

        private string ConnectionString()
        {
            return String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};", DBPath);
        }

        public DataTable GetDataTable(string sql)
        {
            DataTable oRet = new DataTable();

            using (OleDbConnection conn = new OleDbConnection(this.ConnectionString()))
            {
                OleDbCommand cmd = new OleDbCommand(sql);
                OleDbDataAdapter dataAdapter = new OleDbDataAdapter(cmd);
                dataAdapter.SelectCommand.Connection = conn;
                conn.Open();
                // Rows land in oRet, which comes back empty rather than null when the query
                // matches nothing.
                dataAdapter.Fill(oRet);
                conn.Close();
            }
            return oRet;
        }

        public object GetScalar(string sql)
        {
            object oRet;

            using (OleDbConnection conn = new OleDbConnection(this.ConnectionString()))
            {
                var command = new OleDbCommand(sql);
                command.Connection = conn;
                conn.Open();
                // ExecuteScalar gives null when the query returns no rows, so callers may see null
                // as well as DBNull.
                oRet = command.ExecuteScalar();
                conn.Close();
            }
            return oRet;
        }

    }
}
