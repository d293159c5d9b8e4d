// Stands in for System.Data.OleDb.OleDbException: the error a database statement or open raises.
using System;
using System.Data.Common;

namespace OleDb
{
    [Serializable]
    public sealed class OleDbException : DbException
    {
        internal OleDbException(string message, Exception innerException = null) : base(message, innerException)
        {
        }
    }
}
