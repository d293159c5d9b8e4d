// Stands in for System.Data.OleDb.OleDbCommandBuilder: the parts only declare variables of it.
namespace OleDb
{
    public sealed class OleDbCommandBuilder
    {
    }
}
