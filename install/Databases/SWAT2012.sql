-- Stands in for the parameter database SWAT2012.mdb (an SQLite file built from this text): the tables the parts read.
-- Types: INTEGER = Long, TEXT(n) = Text, YESNO = Yes/No; text compares without case, as in Access.

-- Time-series types, copied into a new project's database (002 New Project); the attributes are
-- the ones the time-series type form (007 frmTSTypeData) asks for.
CREATE TABLE TSType (
    OBJECTID INTEGER PRIMARY KEY,
    TSTypeID INTEGER,
    Variable TEXT(50) COLLATE NOCASE,
    IsRegular YESNO,
    DataType TEXT(20) COLLATE NOCASE,
    Interval TEXT(20) COLLATE NOCASE,
    Origin TEXT(20) COLLATE NOCASE
);
INSERT INTO TSType (OBJECTID, TSTypeID, Variable, IsRegular, DataType, Interval, Origin) VALUES
    (1, 1, 'Amount of Precipitation', -1, 'Incremental', '1 Day', 'Recorded'),
    (2, 2, 'Daily Maximum Temperature', -1, 'Maximum', '1 Day', 'Recorded'),
    (3, 3, 'Daily Minimum Temperature', -1, 'Minimum', '1 Day', 'Recorded'),
    (4, 4, 'Daily Solar Radiation', -1, 'Cumulative', '1 Day', 'Recorded'),
    (5, 5, 'Daily Relative Humidity', -1, 'Average', '1 Day', 'Recorded'),
    (6, 6, 'Daily Average Wind Speed', -1, 'Average', '1 Day', 'Recorded');

-- USGS land use/land cover codes with the SWAT land use each stands for (005's land use lookup,
-- "LULC USGS Table": the code in column 1, the land use in column 2).
CREATE TABLE usgs (
    OBJECTID INTEGER PRIMARY KEY,
    LUCODE INTEGER,
    LANDUSE TEXT(4) COLLATE NOCASE
);
INSERT INTO usgs (OBJECTID, LUCODE, LANDUSE) VALUES
    (1, 11, 'URBN'),
    (2, 21, 'AGRL'),
    (3, 22, 'PAST'),
    (4, 41, 'FRST'),
    (5, 52, 'WATR');
