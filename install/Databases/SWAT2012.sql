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

-- Weather generator stations (007 Weather Stations: each subbasin takes the nearest one), near the
-- test watershed of 008's DEM: latitude and longitude in decimal degrees, then the monthly statistics
-- that wgnrng names (NAME1..NAME12, January to December), plain values of a humid temperate climate.
CREATE TABLE userwgn (
    OBJECTID INTEGER PRIMARY KEY,
    STATION TEXT(50) COLLATE NOCASE,
    WLATITUDE DOUBLE,
    WLONGITUDE DOUBLE,
    WELEV DOUBLE,
    RAIN_YRS DOUBLE,
    TMPMX1 DOUBLE, TMPMX2 DOUBLE, TMPMX3 DOUBLE, TMPMX4 DOUBLE, TMPMX5 DOUBLE, TMPMX6 DOUBLE, TMPMX7 DOUBLE, TMPMX8 DOUBLE, TMPMX9 DOUBLE, TMPMX10 DOUBLE, TMPMX11 DOUBLE, TMPMX12 DOUBLE,
    TMPMN1 DOUBLE, TMPMN2 DOUBLE, TMPMN3 DOUBLE, TMPMN4 DOUBLE, TMPMN5 DOUBLE, TMPMN6 DOUBLE, TMPMN7 DOUBLE, TMPMN8 DOUBLE, TMPMN9 DOUBLE, TMPMN10 DOUBLE, TMPMN11 DOUBLE, TMPMN12 DOUBLE,
    TMPSTDMX1 DOUBLE, TMPSTDMX2 DOUBLE, TMPSTDMX3 DOUBLE, TMPSTDMX4 DOUBLE, TMPSTDMX5 DOUBLE, TMPSTDMX6 DOUBLE, TMPSTDMX7 DOUBLE, TMPSTDMX8 DOUBLE, TMPSTDMX9 DOUBLE, TMPSTDMX10 DOUBLE, TMPSTDMX11 DOUBLE, TMPSTDMX12 DOUBLE,
    TMPSTDMN1 DOUBLE, TMPSTDMN2 DOUBLE, TMPSTDMN3 DOUBLE, TMPSTDMN4 DOUBLE, TMPSTDMN5 DOUBLE, TMPSTDMN6 DOUBLE, TMPSTDMN7 DOUBLE, TMPSTDMN8 DOUBLE, TMPSTDMN9 DOUBLE, TMPSTDMN10 DOUBLE, TMPSTDMN11 DOUBLE, TMPSTDMN12 DOUBLE,
    PCPMM1 DOUBLE, PCPMM2 DOUBLE, PCPMM3 DOUBLE, PCPMM4 DOUBLE, PCPMM5 DOUBLE, PCPMM6 DOUBLE, PCPMM7 DOUBLE, PCPMM8 DOUBLE, PCPMM9 DOUBLE, PCPMM10 DOUBLE, PCPMM11 DOUBLE, PCPMM12 DOUBLE,
    PCPSTD1 DOUBLE, PCPSTD2 DOUBLE, PCPSTD3 DOUBLE, PCPSTD4 DOUBLE, PCPSTD5 DOUBLE, PCPSTD6 DOUBLE, PCPSTD7 DOUBLE, PCPSTD8 DOUBLE, PCPSTD9 DOUBLE, PCPSTD10 DOUBLE, PCPSTD11 DOUBLE, PCPSTD12 DOUBLE,
    PCPSKW1 DOUBLE, PCPSKW2 DOUBLE, PCPSKW3 DOUBLE, PCPSKW4 DOUBLE, PCPSKW5 DOUBLE, PCPSKW6 DOUBLE, PCPSKW7 DOUBLE, PCPSKW8 DOUBLE, PCPSKW9 DOUBLE, PCPSKW10 DOUBLE, PCPSKW11 DOUBLE, PCPSKW12 DOUBLE,
    PR_W11 DOUBLE, PR_W12 DOUBLE, PR_W13 DOUBLE, PR_W14 DOUBLE, PR_W15 DOUBLE, PR_W16 DOUBLE, PR_W17 DOUBLE, PR_W18 DOUBLE, PR_W19 DOUBLE, PR_W110 DOUBLE, PR_W111 DOUBLE, PR_W112 DOUBLE,
    PR_W21 DOUBLE, PR_W22 DOUBLE, PR_W23 DOUBLE, PR_W24 DOUBLE, PR_W25 DOUBLE, PR_W26 DOUBLE, PR_W27 DOUBLE, PR_W28 DOUBLE, PR_W29 DOUBLE, PR_W210 DOUBLE, PR_W211 DOUBLE, PR_W212 DOUBLE,
    PCPD1 DOUBLE, PCPD2 DOUBLE, PCPD3 DOUBLE, PCPD4 DOUBLE, PCPD5 DOUBLE, PCPD6 DOUBLE, PCPD7 DOUBLE, PCPD8 DOUBLE, PCPD9 DOUBLE, PCPD10 DOUBLE, PCPD11 DOUBLE, PCPD12 DOUBLE,
    RAINHHMX1 DOUBLE, RAINHHMX2 DOUBLE, RAINHHMX3 DOUBLE, RAINHHMX4 DOUBLE, RAINHHMX5 DOUBLE, RAINHHMX6 DOUBLE, RAINHHMX7 DOUBLE, RAINHHMX8 DOUBLE, RAINHHMX9 DOUBLE, RAINHHMX10 DOUBLE, RAINHHMX11 DOUBLE, RAINHHMX12 DOUBLE,
    SOLARAV1 DOUBLE, SOLARAV2 DOUBLE, SOLARAV3 DOUBLE, SOLARAV4 DOUBLE, SOLARAV5 DOUBLE, SOLARAV6 DOUBLE, SOLARAV7 DOUBLE, SOLARAV8 DOUBLE, SOLARAV9 DOUBLE, SOLARAV10 DOUBLE, SOLARAV11 DOUBLE, SOLARAV12 DOUBLE,
    DEWPT1 DOUBLE, DEWPT2 DOUBLE, DEWPT3 DOUBLE, DEWPT4 DOUBLE, DEWPT5 DOUBLE, DEWPT6 DOUBLE, DEWPT7 DOUBLE, DEWPT8 DOUBLE, DEWPT9 DOUBLE, DEWPT10 DOUBLE, DEWPT11 DOUBLE, DEWPT12 DOUBLE,
    WNDAV1 DOUBLE, WNDAV2 DOUBLE, WNDAV3 DOUBLE, WNDAV4 DOUBLE, WNDAV5 DOUBLE, WNDAV6 DOUBLE, WNDAV7 DOUBLE, WNDAV8 DOUBLE, WNDAV9 DOUBLE, WNDAV10 DOUBLE, WNDAV11 DOUBLE, WNDAV12 DOUBLE
);
INSERT INTO userwgn (OBJECTID, STATION, WLATITUDE, WLONGITUDE, WELEV, RAIN_YRS,
    TMPMX1, TMPMX2, TMPMX3, TMPMX4, TMPMX5, TMPMX6, TMPMX7, TMPMX8, TMPMX9, TMPMX10, TMPMX11, TMPMX12,
    TMPMN1, TMPMN2, TMPMN3, TMPMN4, TMPMN5, TMPMN6, TMPMN7, TMPMN8, TMPMN9, TMPMN10, TMPMN11, TMPMN12,
    TMPSTDMX1, TMPSTDMX2, TMPSTDMX3, TMPSTDMX4, TMPSTDMX5, TMPSTDMX6, TMPSTDMX7, TMPSTDMX8, TMPSTDMX9, TMPSTDMX10, TMPSTDMX11, TMPSTDMX12,
    TMPSTDMN1, TMPSTDMN2, TMPSTDMN3, TMPSTDMN4, TMPSTDMN5, TMPSTDMN6, TMPSTDMN7, TMPSTDMN8, TMPSTDMN9, TMPSTDMN10, TMPSTDMN11, TMPSTDMN12,
    PCPMM1, PCPMM2, PCPMM3, PCPMM4, PCPMM5, PCPMM6, PCPMM7, PCPMM8, PCPMM9, PCPMM10, PCPMM11, PCPMM12,
    PCPSTD1, PCPSTD2, PCPSTD3, PCPSTD4, PCPSTD5, PCPSTD6, PCPSTD7, PCPSTD8, PCPSTD9, PCPSTD10, PCPSTD11, PCPSTD12,
    PCPSKW1, PCPSKW2, PCPSKW3, PCPSKW4, PCPSKW5, PCPSKW6, PCPSKW7, PCPSKW8, PCPSKW9, PCPSKW10, PCPSKW11, PCPSKW12,
    PR_W11, PR_W12, PR_W13, PR_W14, PR_W15, PR_W16, PR_W17, PR_W18, PR_W19, PR_W110, PR_W111, PR_W112,
    PR_W21, PR_W22, PR_W23, PR_W24, PR_W25, PR_W26, PR_W27, PR_W28, PR_W29, PR_W210, PR_W211, PR_W212,
    PCPD1, PCPD2, PCPD3, PCPD4, PCPD5, PCPD6, PCPD7, PCPD8, PCPD9, PCPD10, PCPD11, PCPD12,
    RAINHHMX1, RAINHHMX2, RAINHHMX3, RAINHHMX4, RAINHHMX5, RAINHHMX6, RAINHHMX7, RAINHHMX8, RAINHHMX9, RAINHHMX10, RAINHHMX11, RAINHHMX12,
    SOLARAV1, SOLARAV2, SOLARAV3, SOLARAV4, SOLARAV5, SOLARAV6, SOLARAV7, SOLARAV8, SOLARAV9, SOLARAV10, SOLARAV11, SOLARAV12,
    DEWPT1, DEWPT2, DEWPT3, DEWPT4, DEWPT5, DEWPT6, DEWPT7, DEWPT8, DEWPT9, DEWPT10, DEWPT11, DEWPT12,
    WNDAV1, WNDAV2, WNDAV3, WNDAV4, WNDAV5, WNDAV6, WNDAV7, WNDAV8, WNDAV9, WNDAV10, WNDAV11, WNDAV12) VALUES
    (1, 'WGN_NORTH', 36.151931, -80.996665, 140, 20,
        9.5, 11.6, 16.2, 21.4, 25.4, 29.2, 31, 30.2, 26.9, 21.7, 16.3, 11,
        -2.3, -1.1, 2.7, 7, 12, 16.6, 19, 18.4, 14.6, 7.9, 3, -0.9,
        5.8, 5.9, 5.7, 4.9, 3.9, 3, 2.4, 2.5, 3.4, 4.4, 5.1, 5.7,
        5.6, 5.5, 5.2, 4.6, 3.9, 3, 2.3, 2.5, 3.7, 4.7, 5.1, 5.5,
        90.2, 82, 103.9, 88.6, 95.8, 99.3, 110.7, 96.5, 99.8, 84.1, 80.3, 81.5,
        7.4, 7, 7.9, 7.8, 8.7, 10.1, 10.9, 10.4, 11.2, 9.4, 7.8, 7.1,
        3.2, 3.1, 2.9, 3.4, 3.3, 3.6, 3.5, 3.7, 4.2, 4, 3.3, 3,
        0.2, 0.21, 0.22, 0.19, 0.22, 0.23, 0.26, 0.24, 0.18, 0.15, 0.17, 0.19,
        0.45, 0.46, 0.45, 0.43, 0.45, 0.44, 0.43, 0.44, 0.45, 0.44, 0.43, 0.45,
        9.8, 9.3, 10.5, 9.1, 10.4, 10.2, 11.3, 10.5, 8.7, 7.6, 8.4, 9.4,
        8.6, 9.4, 12.7, 14.2, 20.3, 26.7, 30.5, 28.2, 23.1, 15.5, 11.2, 9.1,
        8.9, 11.8, 15.6, 19.8, 22.2, 23.5, 22.8, 20.6, 16.8, 13.3, 9.9, 8.2,
        -4.2, -3, 0.9, 5.3, 11, 15.8, 18.4, 18, 14.6, 7.8, 2.6, -2.1,
        3.6, 3.8, 4, 3.8, 3.2, 2.9, 2.7, 2.5, 2.6, 2.9, 3.3, 3.5),
    (2, 'WGN_EAST', 36.150127, -80.991107, 135, 20,
        9.8, 11.9, 16.5, 21.7, 25.7, 29.5, 31.3, 30.5, 27.2, 22, 16.6, 11.3,
        -2, -0.8, 3, 7.3, 12.3, 16.9, 19.3, 18.7, 14.9, 8.2, 3.3, -0.6,
        5.8, 5.9, 5.7, 4.9, 3.9, 3, 2.4, 2.5, 3.4, 4.4, 5.1, 5.7,
        5.6, 5.5, 5.2, 4.6, 3.9, 3, 2.3, 2.5, 3.7, 4.7, 5.1, 5.5,
        93.8, 85.3, 108.1, 92.1, 99.6, 103.3, 115.1, 100.4, 103.8, 87.5, 83.5, 84.8,
        7.4, 7, 7.9, 7.8, 8.7, 10.1, 10.9, 10.4, 11.2, 9.4, 7.8, 7.1,
        3.2, 3.1, 2.9, 3.4, 3.3, 3.6, 3.5, 3.7, 4.2, 4, 3.3, 3,
        0.2, 0.21, 0.22, 0.19, 0.22, 0.23, 0.26, 0.24, 0.18, 0.15, 0.17, 0.19,
        0.45, 0.46, 0.45, 0.43, 0.45, 0.44, 0.43, 0.44, 0.45, 0.44, 0.43, 0.45,
        9.8, 9.3, 10.5, 9.1, 10.4, 10.2, 11.3, 10.5, 8.7, 7.6, 8.4, 9.4,
        8.6, 9.4, 12.7, 14.2, 20.3, 26.7, 30.5, 28.2, 23.1, 15.5, 11.2, 9.1,
        8.9, 11.8, 15.6, 19.8, 22.2, 23.5, 22.8, 20.6, 16.8, 13.3, 9.9, 8.2,
        -3.9, -2.7, 1.2, 5.6, 11.3, 16.1, 18.7, 18.3, 14.9, 8.1, 2.9, -1.8,
        3.6, 3.8, 4, 3.8, 3.2, 2.9, 2.7, 2.5, 2.6, 2.9, 3.3, 3.5),
    (3, 'WGN_FAR', 36.054509, -81.11103, 200, 20,
        9, 11.1, 15.7, 20.9, 24.9, 28.7, 30.5, 29.7, 26.4, 21.2, 15.8, 10.5,
        -2.8, -1.6, 2.2, 6.5, 11.5, 16.1, 18.5, 17.9, 14.1, 7.4, 2.5, -1.4,
        5.8, 5.9, 5.7, 4.9, 3.9, 3, 2.4, 2.5, 3.4, 4.4, 5.1, 5.7,
        5.6, 5.5, 5.2, 4.6, 3.9, 3, 2.3, 2.5, 3.7, 4.7, 5.1, 5.5,
        99.2, 90.2, 114.3, 97.5, 105.4, 109.2, 121.8, 106.2, 109.8, 92.5, 88.3, 89.7,
        7.4, 7, 7.9, 7.8, 8.7, 10.1, 10.9, 10.4, 11.2, 9.4, 7.8, 7.1,
        3.2, 3.1, 2.9, 3.4, 3.3, 3.6, 3.5, 3.7, 4.2, 4, 3.3, 3,
        0.2, 0.21, 0.22, 0.19, 0.22, 0.23, 0.26, 0.24, 0.18, 0.15, 0.17, 0.19,
        0.45, 0.46, 0.45, 0.43, 0.45, 0.44, 0.43, 0.44, 0.45, 0.44, 0.43, 0.45,
        9.8, 9.3, 10.5, 9.1, 10.4, 10.2, 11.3, 10.5, 8.7, 7.6, 8.4, 9.4,
        8.6, 9.4, 12.7, 14.2, 20.3, 26.7, 30.5, 28.2, 23.1, 15.5, 11.2, 9.1,
        8.9, 11.8, 15.6, 19.8, 22.2, 23.5, 22.8, 20.6, 16.8, 13.3, 9.9, 8.2,
        -4.7, -3.5, 0.4, 4.8, 10.5, 15.3, 17.9, 17.5, 14.1, 7.3, 2.1, -2.6,
        3.6, 3.8, 4, 3.8, 3.2, 2.9, 2.7, 2.5, 2.6, 2.9, 3.3, 3.5);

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

-- The lookup's NLCD 1992, NLCD 2001/2006 and Cropland Data Layer options: code, land use.
CREATE TABLE nlcd_lu (
    OBJECTID INTEGER PRIMARY KEY,
    LUCODE INTEGER,
    LANDUSE TEXT(4) COLLATE NOCASE
);
INSERT INTO nlcd_lu (OBJECTID, LUCODE, LANDUSE) VALUES
    (1, 11, 'WATR'), (2, 21, 'URBN'), (3, 41, 'FRST'), (4, 81, 'PAST'), (5, 82, 'AGRL');
CREATE TABLE nlcd2001_lu (
    OBJECTID INTEGER PRIMARY KEY,
    LUCODE INTEGER,
    LANDUSE TEXT(4) COLLATE NOCASE
);
INSERT INTO nlcd2001_lu (OBJECTID, LUCODE, LANDUSE) VALUES
    (1, 11, 'WATR'), (2, 21, 'URBN'), (3, 41, 'FRST'), (4, 81, 'PAST'), (5, 82, 'AGRL');
CREATE TABLE CDL_lu (
    OBJECTID INTEGER PRIMARY KEY,
    LUCODE INTEGER,
    LANDUSE TEXT(4) COLLATE NOCASE
);
INSERT INTO CDL_lu (OBJECTID, LUCODE, LANDUSE) VALUES
    (1, 1, 'CORN'), (2, 5, 'SOYB'), (3, 111, 'WATR'), (4, 121, 'URBN'), (5, 141, 'FRST');

-- Land covers and plants (crop) and urban land uses (urban): every land use of the lookup must be
-- one of their CPNM or URBNAME; the hand edit of a land use lists code and name (CROPNAME, URBFLNM).
CREATE TABLE crop (
    OBJECTID INTEGER PRIMARY KEY,
    ICNUM INTEGER,
    CPNM TEXT(4) COLLATE NOCASE,
    IDC INTEGER,
    CROPNAME TEXT(30) COLLATE NOCASE,
    BIO_E DOUBLE, HVSTI DOUBLE, BLAI DOUBLE, FRGRW1 DOUBLE, LAIMX1 DOUBLE, FRGRW2 DOUBLE, LAIMX2 DOUBLE, DLAI DOUBLE, CHTMX DOUBLE, RDMX DOUBLE,
    T_OPT DOUBLE, T_BASE DOUBLE, CNYLD DOUBLE, CPYLD DOUBLE, BN1 DOUBLE, BN2 DOUBLE, BN3 DOUBLE, BP1 DOUBLE, BP2 DOUBLE, BP3 DOUBLE,
    WSYF DOUBLE, USLE_C DOUBLE, GSI DOUBLE, VPDFR DOUBLE, FRGMAX DOUBLE, WAVP DOUBLE, CO2HI DOUBLE, BIOEHI DOUBLE, RSDCO_PL DOUBLE
);
-- crop.dat (PrintCrop) takes crop's columns by place: 1-3, 5-33 and 40-45 (the plant growth
-- parameters); 34-39 are the curve numbers, Manning's n and a note, added below.
INSERT INTO crop VALUES
    (1, 1, 'AGRL', 4, 'Agricultural Land-Generic', 33.5, 0.45, 3, 0.15, 0.05, 0.5, 0.95, 0.64, 1, 2, 25, 8, 0.0199, 0.0032, 0.044, 0.0164, 0.0128, 0.006, 0.0022, 0.0018, 0.25, 0.2, 0.005, 4, 0.75, 7.2, 660, 39, 0.05),
    (2, 2, 'PAST', 6, 'Pasture', 35, 0.9, 4, 0.05, 0.05, 0.49, 0.95, 0.99, 0.5, 2, 25, 12, 0.0234, 0.0033, 0.06, 0.0231, 0.0134, 0.0084, 0.0032, 0.0019, 0.9, 0.003, 0.005, 4, 0.75, 10, 660, 36, 0.05),
    (3, 3, 'FRST', 7, 'Forest-Mixed', 15, 0.76, 5, 0.05, 0.05, 0.4, 0.95, 0.99, 6, 3.5, 30, 10, 0.0015, 0.0003, 0.006, 0.002, 0.0015, 0.0007, 0.0004, 0.0003, 0.01, 0.001, 0.002, 4, 0.75, 8, 660, 16, 0.05),
    (4, 4, 'WATR', 6, 'Water', 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0),
    (5, 5, 'CORN', 4, 'Corn', 39, 0.5, 6, 0.15, 0.05, 0.5, 0.95, 0.7, 2.5, 2, 25, 8, 0.014, 0.0016, 0.047, 0.0177, 0.0138, 0.0048, 0.0018, 0.0014, 0.3, 0.2, 0.007, 4, 0.75, 7.2, 660, 45, 0.05),
    (6, 6, 'SOYB', 1, 'Soybean', 25, 0.31, 3, 0.15, 0.05, 0.5, 0.95, 0.6, 0.8, 1.7, 25, 10, 0.065, 0.0091, 0.0524, 0.0265, 0.0258, 0.0074, 0.0037, 0.0035, 0.01, 0.2, 0.007, 4, 0.75, 8, 660, 34, 0.05);
CREATE TABLE urban (
    OBJECTID INTEGER PRIMARY KEY,
    IUNUM INTEGER,
    URBNAME TEXT(4) COLLATE NOCASE,
    URBFLNM TEXT(55) COLLATE NOCASE,
    FIMP DOUBLE, FCIMP DOUBLE, CURBDEN DOUBLE, URBCOEF DOUBLE, DIRTMX DOUBLE, THALF DOUBLE, TNCONC DOUBLE, TPCONC DOUBLE, TNO3CONC DOUBLE
);
-- urban.dat (PrintUrban) takes urban's columns by place: 1-12 and 18 (URBCN2, added below after the
-- curve numbers and Manning's n, 13-17).
INSERT INTO urban VALUES
    (1, 1, 'URBN', 'Residential', 0.38, 0.3, 0.24, 0.18, 225, 0.75, 550, 223, 7.2),
    (2, 2, 'URHD', 'Residential-High Density', 0.6, 0.44, 0.24, 0.18, 225, 0.75, 550, 223, 7.2),
    (3, 3, 'UCOM', 'Commercial', 0.67, 0.62, 0.24, 0.18, 225, 0.75, 550, 223, 7.2);

-- User soils: the soils a project defines by name (005's UserSoil choice checks its soil names
-- against SNAM, and lists them to pick one for a row of the soil grid).
CREATE TABLE usersoil (
    OBJECTID INTEGER PRIMARY KEY,
    MUID TEXT(10) COLLATE NOCASE,
    SEQN INTEGER,
    SNAM TEXT(30) COLLATE NOCASE,
    S5ID TEXT(6) COLLATE NOCASE
);
INSERT INTO usersoil (OBJECTID, MUID, SEQN, SNAM, S5ID) VALUES
    (1, '1', 1, 'LOAMA', ''),
    (2, '2', 1, 'SILTB', ''),
    (3, '3', 1, 'CLAYC', '');

-- 004 Edit SWAT Input: the parameter-database editors (Databases) edit these tables; each column's
-- row in its range table (CRNAME, MIN_, MAX_, DEF) bounds the value an editor accepts. The range
-- tables of the project tables (bsn, wwq, res, pp) bound the Watershed Data, Reservoirs and Point
-- Source editors. CN2A..CN2D: curve numbers of the crop and urban land uses (SCS lookup).
ALTER TABLE crop ADD COLUMN CN2A DOUBLE;
ALTER TABLE crop ADD COLUMN CN2B DOUBLE;
ALTER TABLE crop ADD COLUMN CN2C DOUBLE;
ALTER TABLE crop ADD COLUMN CN2D DOUBLE;
ALTER TABLE urban ADD COLUMN CN2A DOUBLE;
ALTER TABLE urban ADD COLUMN CN2B DOUBLE;
ALTER TABLE urban ADD COLUMN CN2C DOUBLE;
ALTER TABLE urban ADD COLUMN CN2D DOUBLE;
-- fert.dat, pest.dat and till.dat take their tables' columns by place (1-10, 1-8, 1-4).
CREATE TABLE fert (OBJECTID INTEGER PRIMARY KEY, IFNUM INTEGER, FERTNM TEXT(8) COLLATE NOCASE, FMINN DOUBLE, FMINP DOUBLE, FORGN DOUBLE, FORGP DOUBLE, FNH3N DOUBLE, BACTPDB DOUBLE, BACTLPDB DOUBLE, BACTKDDB DOUBLE);
INSERT INTO fert VALUES (1, 1, 'Elem-N', 1, 0, 0, 0, 0, 0, 0, 0), (2, 2, 'Elem-P', 0, 1, 0, 0, 0, 0, 0, 0);
CREATE TABLE pest (OBJECTID INTEGER PRIMARY KEY, IPNUM INTEGER, PESTNAME TEXT(17) COLLATE NOCASE, SKOC DOUBLE, WOF DOUBLE, HLIFE_F DOUBLE, HLIFE_S DOUBLE, AP_EF DOUBLE, WSOL DOUBLE);
INSERT INTO pest VALUES (1, 1, 'Atrazine', 100, 0.45, 5, 60, 0.75, 33), (2, 2, 'Glyphosate', 24000, 0.6, 3, 47, 0.75, 12000);
CREATE TABLE till (OBJECTID INTEGER PRIMARY KEY, ITNUM INTEGER, TILLNM TEXT(8) COLLATE NOCASE, EFFMIX DOUBLE, DEPTIL DOUBLE);
INSERT INTO till (OBJECTID, ITNUM, TILLNM, EFFMIX, DEPTIL) VALUES (1, 1, 'ZERO', 0.05, 10);
CREATE TABLE septwq (OBJECTID INTEGER PRIMARY KEY, IST INTEGER, SPTNAME TEXT(20) COLLATE NOCASE, SPTFULLNAME TEXT(70), IDSPTTYPE INTEGER, SPTQ DOUBLE, BOD DOUBLE, TSS DOUBLE, TN DOUBLE, NH4 DOUBLE, NO3 DOUBLE, NO2 DOUBLE, ORGN DOUBLE, TP DOUBLE, PO4 DOUBLE, ORGP DOUBLE, FCOLI DOUBLE);
INSERT INTO septwq (OBJECTID, IST, SPTNAME, SPTFULLNAME, IDSPTTYPE, SPTQ, BOD, TSS, TN, NH4, NO3, NO2, ORGN, TP, PO4, ORGP, FCOLI) VALUES (1, 1, 'Generic', 'Generic type septic system', 1, 0.227, 129, 178, 60.2, 41.1, 0.4, 0, 18.7, 10.4, 5.6, 4.8, 1E7);
CREATE TABLE lid (OBJECTID INTEGER PRIMARY KEY, LID_NAME TEXT(20) COLLATE NOCASE, LID_FARAC DOUBLE);
INSERT INTO lid (OBJECTID, LID_NAME, LID_FARAC) VALUES (1, 'Green roof', 0.1);
CREATE TABLE usersoilrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO usersoilrng (CRNAME, MIN_, MAX_, DEF) VALUES ('SEQN', 1, 99, 'Sequence number');
CREATE TABLE croprng (OBJECTID INTEGER PRIMARY KEY, CNUM INTEGER, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO croprng (CNUM, CRNAME, MIN_, MAX_, DEF) VALUES (1, 'IDC', 1, 7, 'Land cover/plant classification'),
    (2, 'CN2A', 0, 100, 'Curve number, soil group A'), (3, 'CN2B', 0, 100, 'Curve number, soil group B'),
    (4, 'CN2C', 0, 100, 'Curve number, soil group C'), (5, 'CN2D', 0, 100, 'Curve number, soil group D');
CREATE TABLE urbanrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO urbanrng (CRNAME, MIN_, MAX_, DEF) VALUES ('CN2A', 0, 100, 'Curve number, soil group A'),
    ('CN2B', 0, 100, 'Curve number, soil group B'), ('CN2C', 0, 100, 'Curve number, soil group C'), ('CN2D', 0, 100, 'Curve number, soil group D');
CREATE TABLE fertrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO fertrng (CRNAME, MIN_, MAX_, DEF) VALUES ('FMINN', 0, 1, 'Fraction of mineral N'), ('FMINP', 0, 1, 'Fraction of mineral P');
CREATE TABLE pestrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO pestrng (CRNAME, MIN_, MAX_, DEF) VALUES ('SKOC', 0, 1000000, 'Soil adsorption coefficient'), ('WOF', 0, 1, 'Wash-off fraction');
CREATE TABLE tillrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO tillrng (CRNAME, MIN_, MAX_, DEF) VALUES ('EFFMIX', 0, 1, 'Mixing efficiency'), ('DEPTIL', 0, 500, 'Depth of mixing (mm)');
CREATE TABLE userwgnrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO userwgnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('WELEV', -200, 9000, 'Elevation (m)'), ('RAIN_YRS', 0, 100, 'Years of maximum half-hour rain records');
CREATE TABLE mgtscs (OBJECTID INTEGER PRIMARY KEY, CONDITION TEXT(30) COLLATE NOCASE, CONSUB INTEGER, CROP TEXT(60), COVER TEXT(60), A DOUBLE, B DOUBLE, C DOUBLE, D DOUBLE);
INSERT INTO mgtscs (CONDITION, CONSUB, CROP, COVER, A, B, C, D) VALUES ('Fallow:', NULL, 'Bare soil', NULL, 77, 86, 91, 94), ('Row crop:', NULL, 'Straight row', 'Good', 67, 78, 85, 89),
    ('Small Grain:', NULL, 'Straight row', 'Good', 63, 75, 83, 87), ('CLose-seeded:', 1, 'Straight row', 'Good', 58, 72, 81, 85), ('Pasture or Range:', NULL, 'Pasture', 'Good', 39, 61, 74, 80),
    ('Meadow:', NULL, NULL, 'Good', 30, 58, 71, 78), ('Woods:', NULL, NULL, 'Good', 30, 55, 70, 77), ('Farmsteads:', NULL, NULL, NULL, 59, 74, 82, 86),
    ('Roads(dirt)', NULL, NULL, NULL, 72, 82, 87, 89), ('Roads(hard surface)', NULL, NULL, NULL, 74, 84, 90, 92);
-- Manning's n Lookup (004): Manning's n of overland flow by surface condition, with its range.
CREATE TABLE ovnrng (OBJECTID INTEGER PRIMARY KEY, SURFACE TEXT(60) COLLATE NOCASE, N DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE);
INSERT INTO ovnrng (SURFACE, N, MIN_, MAX_) VALUES ('Fallow, no residue', 0.01, 0.008, 0.012), ('Conventional tillage, no residue', 0.09, 0.06, 0.12),
    ('Conventional tillage, residue', 0.19, 0.16, 0.22), ('No till, no residue', 0.07, 0.04, 0.1), ('Short grass prairie', 0.15, 0.1, 0.2),
    ('Dense grass', 0.24, 0.17, 0.3), ('Bermudagrass', 0.41, 0.3, 0.48), ('Forest', 0.6, 0.4, 0.8);
CREATE TABLE septwqrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO septwqrng (CRNAME, MIN_, MAX_, DEF) VALUES ('SPTQ', 0, 1, 'Septic effluent flow (m3/capita/day)');
CREATE TABLE lidrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO lidrng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('LID_FARAC', 'DOUBLE', 1, 0, 0, 1, 'Fraction of area');
CREATE TABLE bsnrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO bsnrng (CRNAME, MIN_, MAX_, DEF) VALUES ('SFTMP', -20, 20, 'Snowfall temperature'), ('SURLAG', 0.05, 24, 'Surface runoff lag coefficient'), ('IEVENT', 0, 1, 'Rainfall/runoff code');
CREATE TABLE wwqrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO wwqrng (CRNAME, MIN_, MAX_, DEF) VALUES ('LAO', 1, 2, 'Light averaging option'), ('AI0', 10, 100, 'Ratio of chlorophyll-a to algal biomass');
CREATE TABLE resrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO resrng (CRNAME, MIN_, MAX_, DEF) VALUES ('RES_ESA', 0, 5000, 'Emergency spillway surface area (ha)'), ('RES_EVOL', 0, 1000000, 'Emergency spillway volume (10^4 m3)');
CREATE TABLE pprng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO pprng (CRNAME, MIN_, MAX_, DEF) VALUES ('TYPE', 7, 11, 'Data type: 11 constant, 8 annual, 7 monthly, 10 daily records'), ('FLOCNST', 0, 1000000, 'Constant daily flow (m3)'), ('SEDCNST', 0, 1000000, 'Constant daily sediment (t)');
CREATE TABLE autoinpar (OBJECTID INTEGER PRIMARY KEY, PARAMETER TEXT(20) COLLATE NOCASE, TabName TEXT(10) COLLATE NOCASE, IMET INTEGER, Type INTEGER, MIN_ DOUBLE, MAX_ DOUBLE);
INSERT INTO autoinpar (PARAMETER, TabName, IMET, Type, MIN_, MAX_) VALUES ('SURLAG', 'BSN', 2, 1, -3, 6), ('GWQMN', 'GW', 1, 2, 0, 5000), ('ALPHA_BF', 'GW', 2, 2, -0.04, 0.5), ('CN2', 'MGT1', 3, 3, 0.75, 1.15), ('ESCO', 'HRU', 2, 3, -0.2, 0.05), ('SOL_AWC', 'SOL', 3, 3, 0.75, 1.25);

-- 007 Write Input Tables: each writer builds its project table from its range table: CRNAME (a
-- column; REPEAT_VAR > 1 gives CRNAME1..n), FORMAT (its Jet type) and Default (its value where the
-- project has none), keys first. defaultmgt: the operations every land cover of the crop table gets
-- (plant, then harvest and kill, by fraction of heat units). usersoil: the layers of its soils;
-- crop OV_N: Manning's n of overland flow (the defaults of Write All's question).
CREATE TABLE solrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO solrng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('HRU', 'INTEGER', 1, NULL, NULL, NULL, 'HRU'),
    ('LANDUSE', 'TEXT(4)', 1, NULL, NULL, NULL, 'Land use'), ('SOIL', 'TEXT(60)', 1, NULL, NULL, NULL, 'Soil'), ('SLOPE_CD', 'TEXT(30)', 1, NULL, NULL, NULL, 'Slope class'),
    ('SNAM', 'TEXT(30)', 1, NULL, NULL, NULL, 'Soil name'), ('NLAYERS', 'INTEGER', 1, 1, 1, 10, 'Number of layers'), ('HYDGRP', 'TEXT(1)', 1, NULL, NULL, NULL, 'Hydrologic soil group'),
    ('SOL_ZMX', 'DOUBLE', 1, 0, 0, 3500, 'Maximum rooting depth (mm)'), ('ANION_EXCL', 'DOUBLE', 1, 0.5, 0.01, 1, 'Fraction of porosity from which anions are excluded'),
    ('SOL_Z', 'DOUBLE', 10, 0, 0, 3500, 'Depth to bottom of layer (mm)'), ('SOL_BD', 'DOUBLE', 10, 0, 0.9, 2.5, 'Moist bulk density (g/cm3)'),
    ('SOL_AWC', 'DOUBLE', 10, 0, 0, 1, 'Available water capacity (mm/mm)'), ('SOL_K', 'DOUBLE', 10, 0, 0, 2000, 'Saturated hydraulic conductivity (mm/hr)');
ALTER TABLE usersoil ADD COLUMN NLAYERS INTEGER;
ALTER TABLE usersoil ADD COLUMN HYDGRP TEXT(1);
ALTER TABLE usersoil ADD COLUMN SOL_ZMX DOUBLE;
ALTER TABLE usersoil ADD COLUMN SOL_Z1 DOUBLE;
ALTER TABLE usersoil ADD COLUMN SOL_Z2 DOUBLE;
ALTER TABLE usersoil ADD COLUMN SOL_BD1 DOUBLE;
ALTER TABLE usersoil ADD COLUMN SOL_BD2 DOUBLE;
ALTER TABLE usersoil ADD COLUMN SOL_AWC1 DOUBLE;
ALTER TABLE usersoil ADD COLUMN SOL_AWC2 DOUBLE;
ALTER TABLE usersoil ADD COLUMN SOL_K1 DOUBLE;
ALTER TABLE usersoil ADD COLUMN SOL_K2 DOUBLE;
UPDATE usersoil SET NLAYERS = 2, HYDGRP = 'B', SOL_ZMX = 1000, SOL_Z1 = 300, SOL_Z2 = 1000, SOL_BD1 = 1.4, SOL_BD2 = 1.5, SOL_AWC1 = 0.15, SOL_AWC2 = 0.12, SOL_K1 = 20, SOL_K2 = 10 WHERE SNAM = 'LOAMA';
UPDATE usersoil SET NLAYERS = 2, HYDGRP = 'C', SOL_ZMX = 1200, SOL_Z1 = 250, SOL_Z2 = 1200, SOL_BD1 = 1.35, SOL_BD2 = 1.45, SOL_AWC1 = 0.2, SOL_AWC2 = 0.18, SOL_K1 = 8, SOL_K2 = 4 WHERE SNAM = 'SILTB';
UPDATE usersoil SET NLAYERS = 2, HYDGRP = 'D', SOL_ZMX = 900, SOL_Z1 = 200, SOL_Z2 = 900, SOL_BD1 = 1.3, SOL_BD2 = 1.4, SOL_AWC1 = 0.14, SOL_AWC2 = 0.13, SOL_K1 = 2, SOL_K2 = 1 WHERE SNAM = 'CLAYC';
ALTER TABLE crop ADD COLUMN OV_N DOUBLE;
UPDATE crop SET OV_N = CASE CPNM WHEN 'PAST' THEN 0.15 WHEN 'FRST' THEN 0.1 WHEN 'WATR' THEN 0.01 ELSE 0.14 END;
ALTER TABLE crop ADD COLUMN NOTE TEXT(60);
ALTER TABLE crop ADD COLUMN ALAI_MIN DOUBLE;
ALTER TABLE crop ADD COLUMN BIO_LEAF DOUBLE;
ALTER TABLE crop ADD COLUMN MAT_YRS INTEGER;
ALTER TABLE crop ADD COLUMN BMX_TREES DOUBLE;
ALTER TABLE crop ADD COLUMN EXT_COEF DOUBLE;
ALTER TABLE crop ADD COLUMN BM_DIEOFF DOUBLE;
UPDATE crop SET ALAI_MIN = 0, BIO_LEAF = 0, MAT_YRS = 0, BMX_TREES = 0, EXT_COEF = 0.65, BM_DIEOFF = 0.1;
UPDATE crop SET ALAI_MIN = 0.75, BIO_LEAF = 0.3, MAT_YRS = 30, BMX_TREES = 1000 WHERE CPNM = 'FRST';
ALTER TABLE urban ADD COLUMN OV_N DOUBLE;
ALTER TABLE urban ADD COLUMN URBCN2 DOUBLE;
UPDATE urban SET OV_N = 0.1, URBCN2 = 98;
UPDATE crop SET CN2A = 67, CN2B = 77, CN2C = 83, CN2D = 87 WHERE CPNM IN ('AGRL', 'CORN', 'SOYB');
UPDATE crop SET CN2A = 49, CN2B = 69, CN2C = 79, CN2D = 84 WHERE CPNM = 'PAST';
UPDATE crop SET CN2A = 36, CN2B = 60, CN2C = 73, CN2D = 79 WHERE CPNM = 'FRST';
UPDATE crop SET CN2A = 92, CN2B = 92, CN2C = 92, CN2D = 92 WHERE CPNM = 'WATR';
CREATE TABLE wgnrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO wgnrng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('STATION', 'TEXT(50)', 1, NULL, NULL, NULL, 'Weather generator station'),
    ('WLATITUDE', 'DOUBLE', 1, 0, -90, 90, 'Latitude'), ('WLONGITUDE', 'DOUBLE', 1, 0, -180, 180, 'Longitude'), ('WELEV', 'DOUBLE', 1, 0, -200, 9000, 'Elevation (m)'),
    ('RAIN_YRS', 'DOUBLE', 1, 10, 0, 100, 'Years of maximum half-hour rain records'), ('TMPMX', 'DOUBLE', 12, 0, -30, 50, 'Average maximum air temperature by month (C)'),
    ('TMPMN', 'DOUBLE', 12, 0, -40, 40, 'Average minimum air temperature by month (C)'),
    ('TMPSTDMX', 'DOUBLE', 12, 0, 0, 30, 'Standard deviation of daily maximum air temperature by month (C)'),
    ('TMPSTDMN', 'DOUBLE', 12, 0, 0, 30, 'Standard deviation of daily minimum air temperature by month (C)'), ('PCPMM', 'DOUBLE', 12, 0, 0, 600, 'Average precipitation by month (mm)'),
    ('PCPSTD', 'DOUBLE', 12, 0, 0, 50, 'Standard deviation of daily precipitation by month (mm/day)'), ('PCPSKW', 'DOUBLE', 12, 0, -50, 50, 'Skew coefficient of daily precipitation by month'),
    ('PR_W1', 'DOUBLE', 12, 0, 0, 0.95, 'Probability of a wet day following a dry day by month'), ('PR_W2', 'DOUBLE', 12, 0, 0, 0.95, 'Probability of a wet day following a wet day by month'),
    ('PCPD', 'DOUBLE', 12, 0, 0, 31, 'Average number of days of precipitation by month'), ('RAINHHMX', 'DOUBLE', 12, 0, 0, 125, 'Maximum half-hour rainfall by month (mm)'),
    ('SOLARAV', 'DOUBLE', 12, 0, 0, 100, 'Average daily solar radiation by month (MJ/m2/day)'), ('DEWPT', 'DOUBLE', 12, 0, -50, 50, 'Average daily dew point temperature by month (C)'),
    ('WNDAV', 'DOUBLE', 12, 0, 0, 100, 'Average daily wind speed by month (m/s)');
CREATE TABLE subrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO subrng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('SUB_KM', 'DOUBLE', 1, 0, 0, 100000, 'Area (km2)'),
    ('SUB_LAT', 'DOUBLE', 1, 0, -90, 90, 'Latitude'), ('SUB_ELEV', 'DOUBLE', 1, 0, -200, 9000, 'Elevation (m)'), ('HRUTOT', 'INTEGER', 1, 0, 1, 10000, 'Number of HRUs'),
    ('IRGAGE', 'INTEGER', 1, 0, 0, 1000, 'Rain gage'), ('ITGAGE', 'INTEGER', 1, 0, 0, 1000, 'Temperature gage'), ('PLAPS', 'DOUBLE', 1, 0, -1000, 1000, 'Precipitation lapse rate (mm/km)'),
    ('TLAPS', 'DOUBLE', 1, 0, -10, 10, 'Temperature lapse rate (C/km)'), ('CH_L1', 'DOUBLE', 1, 0, 0, 500, 'Longest tributary channel length (km)'), ('CH_S1', 'DOUBLE', 1, 0, 0, 10, 'Tributary channel slope (m/m)'),
    ('CH_W1', 'DOUBLE', 1, 0, 0, 1000, 'Tributary channel width (m)'), ('CH_K1', 'DOUBLE', 1, 0, 0, 300, 'Tributary channel conductivity (mm/hr)'), ('CH_N1', 'DOUBLE', 1, 0.014, 0.01, 30, 'Tributary channel Manning''s n');
CREATE TABLE hrurng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO hrurng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('HRU', 'INTEGER', 1, NULL, NULL, NULL, 'HRU'),
    ('LANDUSE', 'TEXT(4)', 1, NULL, NULL, NULL, 'Land use'), ('SOIL', 'TEXT(60)', 1, NULL, NULL, NULL, 'Soil'), ('SLOPE_CD', 'TEXT(30)', 1, NULL, NULL, NULL, 'Slope class'),
    ('HRU_FR', 'DOUBLE', 1, 0, 0, 1, 'Fraction of subbasin area'), ('SLSUBBSN', 'DOUBLE', 1, 50, 10, 150, 'Average slope length (m)'), ('HRU_SLP', 'DOUBLE', 1, 0, 0, 1, 'Average slope steepness (m/m)'),
    ('OV_N', 'DOUBLE', 1, 0.1, 0.01, 30, 'Manning''s n for overland flow'), ('CANMX', 'DOUBLE', 1, 0, 0, 100, 'Maximum canopy storage (mm)'),
    ('ESCO', 'DOUBLE', 1, 0.95, 0, 1, 'Soil evaporation compensation factor'), ('EPCO', 'DOUBLE', 1, 1, 0, 1, 'Plant uptake compensation factor');
CREATE TABLE rterng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO rterng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('CH_W2', 'DOUBLE', 1, 0, 0, 1000, 'Main channel width (m)'),
    ('CH_D', 'DOUBLE', 1, 0, 0, 30, 'Main channel depth (m)'), ('CH_S2', 'DOUBLE', 1, 0, 0, 10, 'Main channel slope (m/m)'), ('CH_L2', 'DOUBLE', 1, 0, 0, 500, 'Main channel length (km)'),
    ('CH_N2', 'DOUBLE', 1, 0.014, 0, 0.3, 'Main channel Manning''s n'), ('CH_K2', 'DOUBLE', 1, 0, 0, 500, 'Main channel conductivity (mm/hr)'),
    ('CH_COV1', 'DOUBLE', 1, 0, -0.05, 0.6, 'Channel erodibility factor'), ('CH_COV2', 'DOUBLE', 1, 0, -0.001, 1, 'Channel cover factor'), ('ALPHA_BNK', 'DOUBLE', 1, 0, 0, 1, 'Bank storage baseflow factor');
CREATE TABLE gwrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO gwrng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('HRU', 'INTEGER', 1, NULL, NULL, NULL, 'HRU'),
    ('LANDUSE', 'TEXT(4)', 1, NULL, NULL, NULL, 'Land use'), ('SOIL', 'TEXT(60)', 1, NULL, NULL, NULL, 'Soil'), ('SLOPE_CD', 'TEXT(30)', 1, NULL, NULL, NULL, 'Slope class'),
    ('SHALLST', 'DOUBLE', 1, 1000, 0, 50000, 'Initial shallow aquifer water (mm)'), ('DEEPST', 'DOUBLE', 1, 1000, 0, 50000, 'Initial deep aquifer water (mm)'),
    ('GW_DELAY', 'DOUBLE', 1, 31, 0, 500, 'Groundwater delay (days)'), ('ALPHA_BF', 'DOUBLE', 1, 0.048, 0, 1, 'Baseflow alpha factor'),
    ('GWQMN', 'DOUBLE', 1, 1000, 0, 5000, 'Threshold depth for return flow (mm)'), ('GW_REVAP', 'DOUBLE', 1, 0.02, 0.02, 0.2, 'Revap coefficient'),
    ('REVAPMN', 'DOUBLE', 1, 750, 0, 1000, 'Threshold depth for revap (mm)'), ('RCHRG_DP', 'DOUBLE', 1, 0.05, 0, 1, 'Deep aquifer percolation fraction');
CREATE TABLE wusrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO wusrng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'),
    ('WUPND', 'DOUBLE', 12, 0, 0, 10000, 'Water removed from ponds by month (10^4 m3/day)'), ('WURCH', 'DOUBLE', 12, 0, 0, 10000, 'Water removed from the reach by month (10^4 m3/day)'),
    ('WUSHAL', 'DOUBLE', 12, 0, 0, 10000, 'Water removed from the shallow aquifer by month (10^4 m3/day)'), ('WUDEEP', 'DOUBLE', 12, 0, 0, 10000, 'Water removed from the deep aquifer by month (10^4 m3/day)');
CREATE TABLE mgt1rng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO mgt1rng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('HRU', 'INTEGER', 1, NULL, NULL, NULL, 'HRU'),
    ('LANDUSE', 'TEXT(4)', 1, NULL, NULL, NULL, 'Land use'), ('SOIL', 'TEXT(60)', 1, NULL, NULL, NULL, 'Soil'), ('SLOPE_CD', 'TEXT(30)', 1, NULL, NULL, NULL, 'Slope class'),
    ('PLANT_ID', 'INTEGER', 1, 0, 0, 200, 'Land cover (crop ICNUM)'), ('IGRO', 'INTEGER', 1, 0, 0, 1, 'Land cover growing at the start'), ('BIOMIX', 'DOUBLE', 1, 0.2, 0, 1, 'Biological mixing efficiency'),
    ('CN2', 'DOUBLE', 1, 70, 35, 98, 'Curve number II'), ('USLE_P', 'DOUBLE', 1, 1, 0, 1, 'USLE support practice factor'),
    ('IURBAN', 'INTEGER', 1, 0, 0, 2, 'Urban simulation code'), ('URBLU', 'INTEGER', 1, 0, 0, 100, 'Urban land type (urban IUNUM)'), ('NROT', 'INTEGER', 1, 0, 0, 50, 'Years of rotation');
CREATE TABLE mgt2rng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO mgt2rng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('HRU', 'INTEGER', 1, NULL, NULL, NULL, 'HRU'),
    ('LANDUSE', 'TEXT(4)', 1, NULL, NULL, NULL, 'Land use'), ('SOIL', 'TEXT(60)', 1, NULL, NULL, NULL, 'Soil'), ('SLOPE_CD', 'TEXT(30)', 1, NULL, NULL, NULL, 'Slope class'),
    ('YEAR', 'INTEGER', 1, 1, 1, 100, 'Rotation year'), ('MONTH', 'INTEGER', 1, 0, 0, 12, 'Month'), ('DAY', 'INTEGER', 1, 0, 0, 31, 'Day'),
    ('HUSC', 'DOUBLE', 1, 0, 0, 2, 'Fraction of heat units'), ('MGT_OP', 'INTEGER', 1, 0, 0, 17, 'Operation code'), ('OP_NUM', 'INTEGER', 1, 0, 0, 1000, 'Operation number'),
    ('PLANT_ID', 'INTEGER', 1, 0, 0, 200, 'Plant (crop ICNUM)'), ('HEAT_UNITS', 'DOUBLE', 1, 1800, 0, 3500, 'Heat units to maturity'), ('CNOP', 'DOUBLE', 1, 0, 0, 100, 'Curve number of the operation');
CREATE TABLE defaultmgt (OBJECTID INTEGER PRIMARY KEY, OP_NUM INTEGER, MGT_OP INTEGER, HUSC DOUBLE);
INSERT INTO defaultmgt (OP_NUM, MGT_OP, HUSC) VALUES (1, 1, 0.15), (2, 5, 1.2);
CREATE TABLE chmrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO chmrng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('HRU', 'INTEGER', 1, NULL, NULL, NULL, 'HRU'),
    ('LANDUSE', 'TEXT(4)', 1, NULL, NULL, NULL, 'Land use'), ('SOIL', 'TEXT(60)', 1, NULL, NULL, NULL, 'Soil'), ('SLOPE_CD', 'TEXT(30)', 1, NULL, NULL, NULL, 'Slope class'),
    ('SOL_NO3', 'DOUBLE', 10, 0, 0, 100, 'Initial nitrate by layer (mg/kg)'), ('SOL_ORGN', 'DOUBLE', 10, 0, 0, 10000, 'Initial organic N by layer (mg/kg)'),
    ('SOL_LABP', 'DOUBLE', 10, 5, 0, 100, 'Initial labile P by layer (mg/kg)'), ('SOL_ORGP', 'DOUBLE', 10, 0, 0, 4000, 'Initial organic P by layer (mg/kg)'),
    ('PESTNUM', 'INTEGER', 3, 0, 0, 500, 'Pesticide (pest IPNUM; Add Pesticide)'), ('PLTPST', 'DOUBLE', 3, 0, 0, 10000, 'Pesticide on foliage (kg/ha)'),
    ('SOLPST', 'DOUBLE', 3, 0, 0, 10000, 'Pesticide in the soil (mg/kg)'), ('PSTENR', 'DOUBLE', 3, 0, 0, 5, 'Pesticide enrichment ratio');
CREATE TABLE pndrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO pndrng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('PND_FR', 'DOUBLE', 1, 0, 0, 1, 'Fraction of subbasin draining into ponds'),
    ('PND_PSA', 'DOUBLE', 1, 0, 0, 5000, 'Pond principal spillway surface area (ha)'), ('PND_PVOL', 'DOUBLE', 1, 0, 0, 10000, 'Pond principal spillway volume (10^4 m3)'), ('WET_FR', 'DOUBLE', 1, 0, 0, 1, 'Fraction of subbasin draining into wetlands');
CREATE TABLE swqrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO swqrng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('RS1', 'DOUBLE', 1, 1, 0.15, 1.82, 'Algal settling rate (m/day)'),
    ('RS2', 'DOUBLE', 1, 0.05, 0.001, 0.1, 'Benthic source rate for dissolved P'), ('RS3', 'DOUBLE', 1, 0.5, 0, 1, 'Benthic source rate for NH4-N'),
    ('BC1', 'DOUBLE', 1, 0.55, 0.1, 1, 'Rate constant for oxidation of NH4 (1/day)'), ('BC2', 'DOUBLE', 1, 1.1, 0.2, 2, 'Rate constant for oxidation of NO2 (1/day)');
CREATE TABLE seprng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO seprng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('HRU', 'INTEGER', 1, NULL, NULL, NULL, 'HRU'),
    ('LANDUSE', 'TEXT(4)', 1, NULL, NULL, NULL, 'Land use'), ('SOIL', 'TEXT(60)', 1, NULL, NULL, NULL, 'Soil'), ('SLOPE_CD', 'TEXT(30)', 1, NULL, NULL, NULL, 'Slope class'),
    ('ISEP_TYP', 'INTEGER', 1, 0, 0, 30, 'Septic system type (septwq IQNUM)'), ('ISEP_IYR', 'INTEGER', 1, 0, 0, 3000, 'Year the septic system began'),
    ('ISEP_OPT', 'INTEGER', 1, 1, 1, 2, 'Septic system condition'), ('SEP_CAP', 'DOUBLE', 1, 0, 0, 100, 'Persons per septic system');
CREATE TABLE opsrng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO opsrng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('SUBBASIN', 'INTEGER', 1, NULL, NULL, NULL, 'Subbasin'), ('HRU', 'INTEGER', 1, NULL, NULL, NULL, 'HRU'),
    ('LANDUSE', 'TEXT(4)', 1, NULL, NULL, NULL, 'Land use'), ('SOIL', 'TEXT(60)', 1, NULL, NULL, NULL, 'Soil'), ('SLOPE_CD', 'TEXT(30)', 1, NULL, NULL, NULL, 'Slope class'),
    ('IYEAR', 'INTEGER', 1, 1, 1, 3000, 'Year'), ('MONTH', 'INTEGER', 1, 1, 1, 12, 'Month'), ('DAY', 'INTEGER', 1, 1, 1, 31, 'Day'), ('MGT_OP', 'INTEGER', 1, 0, 0, 10, 'Operation code');
CREATE TABLE ciorng (OBJECTID INTEGER PRIMARY KEY, CRNAME TEXT(20) COLLATE NOCASE, FORMAT TEXT(20), REPEAT_VAR INTEGER, "Default" DOUBLE, MIN_ DOUBLE, MAX_ DOUBLE, DEF TEXT(255));
INSERT INTO ciorng (CRNAME, FORMAT, REPEAT_VAR, "Default", MIN_, MAX_, DEF) VALUES ('NBYR', 'INTEGER', 1, 1, 1, 200, 'Years simulated'), ('IYR', 'INTEGER', 1, 2000, 1800, 2100, 'First year simulated'),
    ('IDAF', 'INTEGER', 1, 1, 1, 366, 'First day simulated'), ('IDAL', 'INTEGER', 1, 366, 1, 366, 'Last day simulated'), ('NYSKIP', 'INTEGER', 1, 0, 0, 100, 'Years skipped in the output'),
    ('IPRINT', 'INTEGER', 1, 1, 0, 2, 'Print code (0 monthly, 1 daily, 2 yearly)'), ('PCPSIM', 'INTEGER', 1, 2, 1, 2, 'Rainfall: 1 gages, 2 simulated'),
    ('TMPSIM', 'INTEGER', 1, 2, 1, 2, 'Temperature: 1 gages, 2 simulated'), ('SLRSIM', 'INTEGER', 1, 2, 1, 2, 'Solar radiation: 1 gages, 2 simulated'),
    ('RHSIM', 'INTEGER', 1, 2, 1, 2, 'Relative humidity: 1 gages, 2 simulated'), ('WNDSIM', 'INTEGER', 1, 2, 1, 2, 'Wind speed: 1 gages, 2 simulated'),
    ('NRGAGE', 'INTEGER', 1, 0, 0, 1000, 'Rain gages'), ('NTGAGE', 'INTEGER', 1, 0, 0, 1000, 'Temperature gages'),
    ('ICLB', 'INTEGER', 1, 0, 0, 6, 'Analysis: 0 none, 1 sensitivity, 2 calibration, 4-6 rerun best/good/uncertainty');
ALTER TABLE bsnrng ADD COLUMN FORMAT TEXT(20);
ALTER TABLE bsnrng ADD COLUMN REPEAT_VAR INTEGER;
ALTER TABLE bsnrng ADD COLUMN "Default" DOUBLE;
UPDATE bsnrng SET FORMAT = 'DOUBLE', REPEAT_VAR = 1, "Default" = CASE CRNAME WHEN 'SFTMP' THEN 1 WHEN 'SURLAG' THEN 4 ELSE 0 END;
UPDATE bsnrng SET FORMAT = 'INTEGER' WHERE CRNAME = 'IEVENT';
ALTER TABLE wwqrng ADD COLUMN FORMAT TEXT(20);
ALTER TABLE wwqrng ADD COLUMN REPEAT_VAR INTEGER;
ALTER TABLE wwqrng ADD COLUMN "Default" DOUBLE;
UPDATE wwqrng SET FORMAT = 'DOUBLE', REPEAT_VAR = 1, "Default" = CASE CRNAME WHEN 'LAO' THEN 2 ELSE 50 END;
UPDATE wwqrng SET FORMAT = 'INTEGER' WHERE CRNAME = 'LAO';
