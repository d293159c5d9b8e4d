-- Stands in for the US SSURGO soils database SWAT_US_SSURGO_Soils.mdb (an SQLite file built from this
-- text): the table SSURGO_SOils, one row per map unit key (MUID = the SSURGO Mukey); 005 checks
-- the soil codes of the SSURGO choice against it. A few map units.
CREATE TABLE SSURGO_SOils (
    OBJECTID INTEGER PRIMARY KEY,
    MUID TEXT(16) COLLATE NOCASE,
    SEQN INTEGER,
    SNAM TEXT(30) COLLATE NOCASE
);
INSERT INTO SSURGO_SOils (OBJECTID, MUID, SEQN, SNAM) VALUES
    (1, '100001', 1, 'SSURGOA'),
    (2, '100002', 1, 'SSURGOB'),
    (3, '100003', 1, 'SSURGOC');
