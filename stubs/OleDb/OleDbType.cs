// Stands in for System.Data.OleDb.OleDbType: the parameter types the parts name.
namespace OleDb
{
    public enum OleDbType
    {
        Integer = 3,
        VarChar = 200
    }
}
