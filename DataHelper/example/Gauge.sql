-- The example's database: sqlite3 /tmp/gauges.mdb < Gauge.sql (an .mdb is an SQLite file here)
CREATE TABLE Gauge (Id INTEGER, Name TEXT(50), ELEV DOUBLE, Rain1 DOUBLE, Rain2 DOUBLE, Rain3 DOUBLE);
