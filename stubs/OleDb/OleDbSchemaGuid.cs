// Stands in for System.Data.OleDb.OleDbSchemaGuid: the schema rowsets the parts ask for.
using System;

namespace OleDb
{
    public static class OleDbSchemaGuid
    {
        public static readonly Guid Tables = new Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d");
    }
}
