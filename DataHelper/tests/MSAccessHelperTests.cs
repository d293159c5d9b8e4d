/*
 * Each test gets its own empty Access file in the temp folder, with an Item table whose extra
 * columns (Label, Score1, Score2) receive renamed and list properties. The constructor creates the
 * file and table, and Dispose deletes the file, so no test sees another test's rows.
 * MSAccessHelper writes the rows, and Rows reads them back over a separate connection, so each
 * assertion checks what was actually stored.
 */
using System;
using System.Collections.Generic;
using System.IO;
using OleDb;
using Xunit;

namespace DataHelper.Tests
{
    /// <summary>MSAccessHelper's inserts and updates into a table of an Access database (an SQLite file here).</summary>
    public class MSAccessHelperTests : IDisposable
    {
        /// <summary>
        /// Id, Name and Size match same-named columns, so they need no rename.
        /// </summary>
        public class Item
        {
            public int Id { get; set; }
            public string Name { get; set; }
            public decimal? Size { get; set; }
        }

        /// <summary>
        /// Score is a list, and the tests pass a count to spread it over Score1, Score2 and so on.
        /// </summary>
        public class Scored : Item
        {
            public List<decimal?> Score { get; set; }
        }

        /// <summary>
        /// A list of text, used to check that text entries end up as numbers in the DOUBLE columns.
        /// </summary>
        public class Labelled : Item
        {
            public List<string> Score { get; set; }
        }

        /// <summary>
        /// The "N" format gives 32 hex digits without hyphens, so each test instance gets its own
        /// file name.
        /// </summary>
        private readonly string m_Db = Path.Combine(Path.GetTempPath(), "datahelper_" + Guid.NewGuid().ToString("N") + ".mdb");
        private readonly MSAccessHelper m_Access;

        public MSAccessHelperTests()
        {
            File.WriteAllBytes(m_Db, new byte[0]);
            // Size and the Score columns are DOUBLE, so decimal values read back as double: 1.5m
            // returns as 1.5.
            using (OleDbConnection cn = Open())
            using (OleDbCommand cmd = new OleDbCommand("CREATE TABLE Item (Id INTEGER, Name TEXT(50), Size DOUBLE, Label TEXT(50), Score1 DOUBLE, Score2 DOUBLE)", cn))
            {
                cmd.ExecuteNonQuery();
            }
            m_Access = new MSAccessHelper { DatabasePath = m_Db };
        }

        public void Dispose()
        {
            File.Delete(m_Db);
        }

        private OleDbConnection Open()
        {
            OleDbConnection cn = new OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + m_Db);
            cn.Open();
            return cn;
        }

        /// <summary>
        /// Each row's values are in the SQL's column order; empty columns come back as
        /// DBNull.Value.
        /// </summary>
        private List<object[]> Rows(string sql)
        {
            List<object[]> rows = new List<object[]>();
            using (OleDbConnection cn = Open())
            using (OleDbCommand cmd = new OleDbCommand(sql, cn))
            using (var reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    object[] row = new object[reader.FieldCount];
                    reader.GetValues(row);
                    rows.Add(row);
                }
            }
            return rows;
        }

        [Fact]
        public void InsertsItemsAndUpdatesOneByKey()
        {
            m_Access.Insert(new List<Item> { new Item { Id = 1, Name = "A", Size = 1.5m }, new Item { Id = 2, Name = "B", Size = 2.5m } }, "Item");
            // A null property (Size) keeps its stored value.
            m_Access.Update(new Item { Name = "B2" }, "Item", "Id", 2, new List<string> { "Id" }, new Dictionary<string, string>(), new Dictionary<string, object>());

            // Row 2 keeps Size 2.5 because the updating Item left Size null, and it keeps Id 2
            // because Id was ignored.
            Assert.Equal(new[] { new object[] { 1, "A", 1.5 }, new object[] { 2, "B2", 2.5 } }, Rows("SELECT Id, Name, Size FROM Item ORDER BY Id"));
        }

        [Fact]
        public void IgnoredFieldsAreLeftOutAndRenamedColumnsTakeTheValue()
        {
            Dictionary<string, string> renamed = new Dictionary<string, string> { { "Name", "Label" } };
            // Size is ignored and Name is renamed to Label, so the row holds Id 1, DBNull in Name
            // and Size, and "A" in Label.
            m_Access.Insert(new Item { Id = 1, Name = "A", Size = 3m }, "Item", new List<string> { "Size" }, renamed);
            Assert.Equal(new[] { new object[] { 1, DBNull.Value, DBNull.Value, "A" } }, Rows("SELECT Id, Name, Size, Label FROM Item"));

            // Size stays DBNull even though 9 is set, because it is in the ignore list; Name "B"
            // goes to Label again.
            m_Access.Update(new Item { Name = "B", Size = 9m }, "Item", "Id", 1, new List<string> { "Id", "Size" }, renamed, new Dictionary<string, object>());
            Assert.Equal(new[] { new object[] { 1, DBNull.Value, DBNull.Value, "B" } }, Rows("SELECT Id, Name, Size, Label FROM Item"));
        }

        [Fact]
        public void ListPropertyFillsColumnsNumbered1ToTheCount()
        {
            // Score has three entries but a count of 2, so only 4 and 5 are stored, in Score1 and
            // Score2, and 6 is dropped.
            m_Access.Insert(new List<Scored> { new Scored { Id = 1, Score = new List<decimal?> { 4m, 5m, 6m } } }, "Item",
                new List<string> { "Name", "Size" }, new Dictionary<string, string>(), new Dictionary<string, int> { { "Score", 2 } }, new Dictionary<string, object>());

            Assert.Equal(new[] { new object[] { 1, 4.0, 5.0 } }, Rows("SELECT Id, Score1, Score2 FROM Item"));
        }

        [Fact]
        public void BlankValuesBecomeZeroOrEmptyText()
        {
            // Nothing is ignored here, so the null Size is written too.
            m_Access.Insert(new List<Scored> { new Scored { Id = 1, Name = " ", Score = new List<decimal?> { null, 5m } } }, "Item",
                new List<string>(), new Dictionary<string, string>(), new Dictionary<string, int> { { "Score", 2 } }, new Dictionary<string, object>());

            // The blank Name " " becomes "", the null Size becomes 0.0, the null first score
            // becomes 0.0, and 5m becomes 5.0.
            Assert.Equal(new[] { new object[] { 1, "", 0.0, 0.0, 5.0 } }, Rows("SELECT Id, Name, Size, Score1, Score2 FROM Item"));

            // A list of text takes its blank entry as 0 as well.
            m_Access.Insert(new List<Labelled> { new Labelled { Id = 2, Score = new List<string> { " ", "7" } } }, "Item",
                new List<string> { "Name", "Size" }, new Dictionary<string, string>(), new Dictionary<string, int> { { "Score", 2 } }, new Dictionary<string, object>());
            // The blank text entry becomes 0.0 and "7" becomes 7.0; the WHERE clause skips the row
            // from the first insert.
            Assert.Equal(new[] { new object[] { 2, 0.0, 7.0 } }, Rows("SELECT Id, Score1, Score2 FROM Item WHERE Id = 2"));
        }
    }
}
