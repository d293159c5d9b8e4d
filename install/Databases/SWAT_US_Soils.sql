-- Stands in for the US STATSGO soils database SWAT_US_Soils.mdb (an SQLite file built from this text):
-- one table <state>MUIDs per state (the state's abbreviation, e.g. AL), with the map unit (MUID, as
-- "AL001"), its sequence numbers, soil names and S5IDs; 005 checks the soil codes of the STATSGO
-- choices against it. A few map units of one state.
CREATE TABLE ALMUIDs (
    OBJECTID INTEGER PRIMARY KEY,
    MUID TEXT(5) COLLATE NOCASE,
    SEQN INTEGER,
    SNAM TEXT(30) COLLATE NOCASE,
    S5ID TEXT(6) COLLATE NOCASE,
    CMPPCT INTEGER
);
INSERT INTO ALMUIDs (OBJECTID, MUID, SEQN, SNAM, S5ID, CMPPCT) VALUES
    (1, 'AL001', 1, 'ALSOILA', 'AL0001', 60),
    (2, 'AL001', 2, 'ALSOILB', 'AL0002', 40),
    (3, 'AL002', 1, 'ALSOILC', 'AL0003', 100),
    (4, 'AL003', 1, 'ALSOILD', 'AL0004', 70),
    (5, 'AL003', 2, 'ALSOILA', 'AL0001', 30);
