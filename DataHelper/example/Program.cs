/*
 * The stopwatch starts before any database work, so the elapsed time printed and e-mailed covers
 * the insert, the update and the read-back. The same rename map goes to Insert and Update, so both
 * write Elevation to ELEV, and the SELECT names the columns those calls produce. The program
 * returns 0 after a full run and 1 when no database path is given.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using DataHelper;
using OleDb;

namespace DataHelperExample
{
    /// <summary>A rain gauge: Elevation goes to the column ELEV, Rain to Rain1..Rain3; Note is not stored.</summary>
    public class Gauge
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public double? Elevation { get; set; }
        public List<decimal?> Rain { get; set; }
        public string Note { get; set; }
    }

    /// <summary>
    /// Inserts three gauges into the table Gauge of the Access database args[0] (see Gauge.sql),
    /// moves one, reads them back and prints them, a StringHelper result and the elapsed time; with
    /// an address args[1] it also e-mails the elapsed time there (TimeLogger.EmailTimeElapsed).
    /// </summary>
    internal static class Program
    {
        private static int Main(string[] args)
        {
            // Only the database path is required; the e-mail address in args[1] is optional.
            if (args.Length < 1)
            {
                Console.Error.WriteLine("usage: DataHelperExample.exe <database.mdb> [e-mail address]");
                return 1;
            }
            Stopwatch watch = Stopwatch.StartNew();
            MSAccessHelper access = new MSAccessHelper { DatabasePath = args[0] };
            // The SELECT below must use ELEV, not Elevation, because of this entry.
            Dictionary<string, string> columns = new Dictionary<string, string> { { "Elevation", "ELEV" } };

            List<Gauge> gauges = new List<Gauge>
            {
                new Gauge { Id = 1, Name = "Lower Creek", Elevation = 212.5, Rain = new List<decimal?> { 41.2m, 38.0m, 55.7m }, Note = "new" },
                new Gauge { Id = 2, Name = "Upper Creek", Elevation = 430.0, Rain = new List<decimal?> { 60.1m, 52.3m, 71.0m } },
                new Gauge { Id = 3, Name = " ", Rain = new List<decimal?> { 12.5m, null, 8.0m } }
            };
            // The count 3 for Rain matches the three entries each gauge holds and the columns
            // Rain1..Rain3 read back. Gauge 3 has a blank Name and a null rain value, and the
            // tests expect those to be stored as empty text and 0.
            access.Insert(gauges, "Gauge", new List<string> { "Note" }, columns, new Dictionary<string, int> { { "Rain", 3 } }, new Dictionary<string, object>());
            // Id is in the ignore list, so the new object's default Id of 0 does not overwrite the
            // key. The tests expect null properties to keep their stored values, so gauge 2's rain
            // values are left as they are.
            access.Update(new Gauge { Name = "Upper Creek (moved)", Elevation = 455.0 }, "Gauge", "Id", 2, new List<string> { "Id" }, columns, new Dictionary<string, object>());

            // The read-back uses its own connection with the same provider and file as the helper.
            using (OleDbConnection connection = new OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + args[0]))
            using (OleDbCommand cmd = new OleDbCommand("SELECT Id, Name, ELEV, Rain1, Rain2, Rain3 FROM Gauge ORDER BY Id", connection))
            {
                connection.Open();
                using (var reader = cmd.ExecuteReader())
                {
                    // ORDER BY Id prints the gauges in Id order, 1 to 3.
                    while (reader.Read())
                    {
                        Console.WriteLine("{0} gauge: Name='{1}' ELEV={2} Rain1={3} Rain2={4} Rain3={5}", reader.GetInt32(0).AddOrdinal(),
                            reader[1], reader[2], reader[3], reader[4], reader[5]);
                    }
                }
            }

            Console.WriteLine("File name for 'Upper Creek (moved)': " + "Upper Creek (moved)".ToValidFileName());
            Console.WriteLine("Elapsed: " + TimeLogger.GetTimeElapsed(watch.Elapsed));
            // The e-mail is sent only when a second argument is present.
            if (args.Length > 1)
            {
                TimeLogger.EmailTimeElapsed("DataHelper example done in", "DataHelper example", args[1], watch.Elapsed);
                Console.WriteLine("E-mailed the elapsed time to " + args[1]);
            }
            return 0;
        }
    }
}
