-- Climate database behind ClsClima.ConnCli (DATI\clima.mdb), SQLite text.
-- prov: one row per province, with its chief town (altitude, coordinates, ISTAT code, degree days
--   of DPR 412/93), the design temperature and the vertical temperature gradient gradT [K/m] used
--   to bring the monthly temperatures from the reference altitude to the site altitude
--   (about 1/178 K/m in northern and 1/187 K/m in central and southern Italy; to check
--   against UNI 10349 province by province).
-- comuni: municipalities with altitude, coordinates, ISTAT code and DPR 412/93 degree days.
-- confProv: the bordering provinces whose data may be used instead (UNI 10349).
-- datiClima: monthly mean outdoor temperature te1..te12 [°C] and vapour partial pressure
--   pv1..pv12 [Pa] of each province; norma 0 = UNI 10349:1994, 1 = UNI 10349:2016; altRif is the
--   altitude the data refer to, tProg the design temperature [°C].
-- The 1994 values were written from memory of the published tables and are approximate; the
-- 2016 rows are NOT from UNI 10349-1:2016: they are the 1994 temperatures raised by 0.6-1.1 °C,
-- with the same pressures and design temperatures, as placeholders until the 2016 tables are
-- typed in. Pressures are the monthly relative humidity times the saturation pressure at te.
-- Check every figure against the standards before any use beyond testing.
CREATE TABLE prov (ID INTEGER, sigla TEXT(2), prov TEXT, regione TEXT, istat TEXT, alt DOUBLE,
  latGr DOUBLE, latMin DOUBLE, longGr DOUBLE, longMin DOUBLE, GG DOUBLE, gradT DOUBLE);
CREATE TABLE comuni (ID INTEGER, sigla TEXT(2), comune TEXT, istat TEXT, alt DOUBLE,
  latGr DOUBLE, latMin DOUBLE, longGr DOUBLE, longMin DOUBLE, GG DOUBLE);
CREATE TABLE confProv (sigla TEXT(2), siglaConf TEXT(2));
CREATE TABLE datiClima (sigla TEXT(2), norma INTEGER, altRif DOUBLE, tProg DOUBLE,
  te1 DOUBLE, te2 DOUBLE, te3 DOUBLE, te4 DOUBLE, te5 DOUBLE, te6 DOUBLE, te7 DOUBLE, te8 DOUBLE, te9 DOUBLE, te10 DOUBLE, te11 DOUBLE, te12 DOUBLE,
  pv1 DOUBLE, pv2 DOUBLE, pv3 DOUBLE, pv4 DOUBLE, pv5 DOUBLE, pv6 DOUBLE, pv7 DOUBLE, pv8 DOUBLE, pv9 DOUBLE, pv10 DOUBLE, pv11 DOUBLE, pv12 DOUBLE);

INSERT INTO prov VALUES (1, 'BO', 'Bologna', 'EMILIA-ROMAGNA', '037006', 54, 44, 30, 11, 21, 2259, 1.0/178);
INSERT INTO prov VALUES (2, 'CE', 'Caserta', 'CAMPANIA', '061022', 68, 41, 4, 14, 20, 1013, 1.0/187);
INSERT INTO prov VALUES (3, 'CN', 'Cuneo', 'PIEMONTE', '004078', 534, 44, 23, 7, 33, 3012, 1.0/178);
INSERT INTO prov VALUES (4, 'FI', 'Firenze', 'TOSCANA', '048017', 50, 43, 46, 11, 15, 1821, 1.0/187);
INSERT INTO prov VALUES (5, 'LT', 'Latina', 'LAZIO', '059011', 21, 41, 28, 12, 54, 1220, 1.0/187);
INSERT INTO prov VALUES (6, 'MI', 'Milano', 'LOMBARDIA', '015146', 122, 45, 28, 9, 11, 2404, 1.0/178);
INSERT INTO prov VALUES (7, 'NA', 'Napoli', 'CAMPANIA', '063049', 17, 40, 51, 14, 15, 1034, 1.0/187);
INSERT INTO prov VALUES (8, 'PD', 'Padova', 'VENETO', '028060', 12, 45, 24, 11, 52, 2383, 1.0/178);
INSERT INTO prov VALUES (9, 'PA', 'Palermo', 'SICILIA', '082053', 14, 38, 7, 13, 21, 751, 1.0/187);
INSERT INTO prov VALUES (10, 'PV', 'Pavia', 'LOMBARDIA', '018110', 77, 45, 11, 9, 9, 2623, 1.0/178);
INSERT INTO prov VALUES (11, 'RM', 'Roma', 'LAZIO', '058091', 20, 41, 54, 12, 29, 1415, 1.0/187);
INSERT INTO prov VALUES (12, 'TO', 'Torino', 'PIEMONTE', '001272', 239, 45, 4, 7, 41, 2617, 1.0/178);
INSERT INTO prov VALUES (13, 'TP', 'Trapani', 'SICILIA', '081021', 3, 38, 1, 12, 31, 810, 1.0/187);
INSERT INTO prov VALUES (14, 'VE', 'Venezia', 'VENETO', '027042', 1, 45, 26, 12, 20, 2345, 1.0/178);

INSERT INTO comuni VALUES (1, 'BO', 'Bologna', '037006', 54, 44, 30, 11, 21, 2259);
INSERT INTO comuni VALUES (2, 'BO', 'Imola', '037032', 47, 44, 21, 11, 43, 2174);
INSERT INTO comuni VALUES (3, 'CE', 'Caserta', '061022', 68, 41, 4, 14, 20, 1013);
INSERT INTO comuni VALUES (4, 'CN', 'Cuneo', '004078', 534, 44, 23, 7, 33, 3012);
INSERT INTO comuni VALUES (5, 'CN', 'Limone Piemonte', '004110', 1010, 44, 12, 7, 35, 4003);
INSERT INTO comuni VALUES (6, 'FI', 'Firenze', '048017', 50, 43, 46, 11, 15, 1821);
INSERT INTO comuni VALUES (7, 'FI', 'Empoli', '048014', 27, 43, 43, 10, 57, 1726);
INSERT INTO comuni VALUES (8, 'LT', 'Latina', '059011', 21, 41, 28, 12, 54, 1220);
INSERT INTO comuni VALUES (9, 'MI', 'Milano', '015146', 122, 45, 28, 9, 11, 2404);
INSERT INTO comuni VALUES (10, 'MI', 'Sesto San Giovanni', '015209', 140, 45, 32, 9, 14, 2404);
INSERT INTO comuni VALUES (11, 'MI', 'Abbiategrasso', '015002', 120, 45, 24, 8, 55, 2499);
INSERT INTO comuni VALUES (12, 'NA', 'Napoli', '063049', 17, 40, 51, 14, 15, 1034);
INSERT INTO comuni VALUES (13, 'NA', 'Pozzuoli', '063060', 28, 40, 49, 14, 7, 1082);
INSERT INTO comuni VALUES (14, 'PD', 'Padova', '028060', 12, 45, 24, 11, 52, 2383);
INSERT INTO comuni VALUES (15, 'PA', 'Palermo', '082053', 14, 38, 7, 13, 21, 751);
INSERT INTO comuni VALUES (16, 'PA', 'Bagheria', '082006', 80, 38, 5, 13, 31, 851);
INSERT INTO comuni VALUES (17, 'PV', 'Pavia', '018110', 77, 45, 11, 9, 9, 2623);
INSERT INTO comuni VALUES (18, 'RM', 'Roma', '058091', 20, 41, 54, 12, 29, 1415);
INSERT INTO comuni VALUES (19, 'RM', 'Tivoli', '058104', 225, 41, 58, 12, 48, 1613);
INSERT INTO comuni VALUES (20, 'RM', 'Frascati', '058039', 322, 41, 48, 12, 41, 1747);
INSERT INTO comuni VALUES (21, 'TO', 'Torino', '001272', 239, 45, 4, 7, 41, 2617);
INSERT INTO comuni VALUES (22, 'TO', 'Moncalieri', '001156', 260, 45, 0, 7, 41, 2644);
INSERT INTO comuni VALUES (23, 'TO', 'Sestriere', '001263', 2035, 44, 57, 6, 53, 5165);
INSERT INTO comuni VALUES (24, 'TP', 'Trapani', '081021', 3, 38, 1, 12, 31, 810);
INSERT INTO comuni VALUES (25, 'VE', 'Venezia', '027042', 1, 45, 26, 12, 20, 2345);
INSERT INTO comuni VALUES (26, 'VE', 'Chioggia', '027008', 2, 45, 13, 12, 17, 2193);

INSERT INTO confProv VALUES ('BO', 'FI');
INSERT INTO confProv VALUES ('CE', 'NA');
INSERT INTO confProv VALUES ('CN', 'TO');
INSERT INTO confProv VALUES ('FI', 'BO');
INSERT INTO confProv VALUES ('LT', 'RM');
INSERT INTO confProv VALUES ('MI', 'PV');
INSERT INTO confProv VALUES ('NA', 'CE');
INSERT INTO confProv VALUES ('PD', 'VE');
INSERT INTO confProv VALUES ('PA', 'TP');
INSERT INTO confProv VALUES ('PV', 'MI');
INSERT INTO confProv VALUES ('RM', 'LT');
INSERT INTO confProv VALUES ('TO', 'CN');
INSERT INTO confProv VALUES ('TP', 'PA');
INSERT INTO confProv VALUES ('VE', 'PD');

INSERT INTO datiClima VALUES ('BO', 0, 54, -5,
  2.1, 4.6, 9.4, 14.2, 18.2, 22.9, 25.4, 24.9, 21.2, 14.9, 8.7, 3.7,
  600, 660, 830, 1100, 1400, 1790, 2010, 2010, 1740, 1320, 960, 680);
INSERT INTO datiClima VALUES ('BO', 1, 54, -5,
  2.7, 5.2, 10.1, 15.0, 19.1, 23.9, 26.5, 26.0, 22.1, 15.7, 9.4, 4.3,
  600, 660, 830, 1100, 1400, 1790, 2010, 2010, 1740, 1320, 960, 680);
INSERT INTO datiClima VALUES ('CE', 0, 68, 0,
  8.6, 9.6, 12.0, 15.0, 19.0, 23.0, 25.8, 25.7, 22.6, 18.1, 13.5, 10.0,
  860, 900, 1020, 1230, 1560, 1910, 2160, 2180, 1920, 1560, 1210, 960);
INSERT INTO datiClima VALUES ('CE', 1, 68, 0,
  9.2, 10.2, 12.7, 15.8, 19.9, 24.0, 26.9, 26.8, 23.5, 18.9, 14.2, 10.6,
  860, 900, 1020, 1230, 1560, 1910, 2160, 2180, 1920, 1560, 1210, 960);
INSERT INTO datiClima VALUES ('CN', 0, 534, -10,
  0.2, 1.9, 6.0, 10.2, 14.2, 18.3, 21.0, 20.2, 16.8, 11.2, 5.4, 1.3,
  460, 490, 620, 850, 1130, 1430, 1620, 1590, 1340, 980, 690, 520);
INSERT INTO datiClima VALUES ('CN', 1, 534, -10,
  0.8, 2.5, 6.7, 11.0, 15.1, 19.3, 22.1, 21.3, 17.7, 12.0, 6.1, 1.9,
  460, 490, 620, 850, 1130, 1430, 1620, 1590, 1340, 980, 690, 520);
INSERT INTO datiClima VALUES ('FI', 0, 50, 0,
  5.3, 7.1, 10.2, 13.9, 17.9, 22.2, 25.1, 24.6, 21.4, 15.8, 10.2, 6.4,
  710, 760, 870, 1100, 1390, 1710, 1910, 1920, 1730, 1350, 1000, 780);
INSERT INTO datiClima VALUES ('FI', 1, 50, 0,
  5.9, 7.7, 10.9, 14.7, 18.8, 23.2, 26.2, 25.7, 22.3, 16.6, 10.9, 7.0,
  710, 760, 870, 1100, 1390, 1710, 1910, 1920, 1730, 1350, 1000, 780);
INSERT INTO datiClima VALUES ('LT', 0, 21, 0,
  8.6, 9.4, 11.6, 14.3, 18.2, 22.1, 24.8, 24.8, 21.9, 17.6, 12.9, 9.8,
  870, 900, 1010, 1190, 1500, 1830, 2100, 2130, 1890, 1530, 1160, 960);
INSERT INTO datiClima VALUES ('LT', 1, 21, 0,
  9.2, 10.0, 12.3, 15.1, 19.1, 23.1, 25.9, 25.9, 22.8, 18.4, 13.6, 10.4,
  870, 900, 1010, 1190, 1500, 1830, 2100, 2130, 1890, 1530, 1160, 960);
INSERT INTO datiClima VALUES ('MI', 0, 122, -5,
  1.7, 4.2, 9.2, 14.0, 17.9, 22.5, 25.1, 24.1, 20.4, 14.0, 7.9, 3.1,
  590, 660, 840, 1120, 1430, 1850, 2100, 2040, 1720, 1280, 920, 670);
INSERT INTO datiClima VALUES ('MI', 1, 122, -5,
  2.3, 4.8, 9.9, 14.8, 18.8, 23.5, 26.2, 25.2, 21.3, 14.8, 8.6, 3.7,
  590, 660, 840, 1120, 1430, 1850, 2100, 2040, 1720, 1280, 920, 670);
INSERT INTO datiClima VALUES ('NA', 0, 17, 2,
  10.0, 10.5, 12.6, 15.3, 19.4, 23.3, 26.1, 26.0, 23.2, 18.9, 14.6, 11.5,
  910, 910, 1040, 1230, 1600, 1970, 2260, 2280, 2020, 1620, 1260, 1020);
INSERT INTO datiClima VALUES ('NA', 1, 17, 2,
  10.6, 11.1, 13.3, 16.1, 20.3, 24.3, 27.2, 27.1, 24.1, 19.7, 15.3, 12.1,
  910, 910, 1040, 1230, 1600, 1970, 2260, 2280, 2020, 1620, 1260, 1020);
INSERT INTO datiClima VALUES ('PD', 0, 12, -5,
  2.0, 4.2, 8.6, 13.2, 17.4, 21.7, 24.2, 23.4, 19.9, 14.1, 8.3, 3.5,
  600, 660, 830, 1090, 1410, 1790, 2020, 1980, 1700, 1290, 930, 680);
INSERT INTO datiClima VALUES ('PD', 1, 12, -5,
  2.6, 4.8, 9.3, 14.0, 18.3, 22.7, 25.3, 24.5, 20.8, 14.9, 9.0, 4.1,
  600, 660, 830, 1090, 1410, 1790, 2020, 1980, 1700, 1290, 930, 680);
INSERT INTO datiClima VALUES ('PA', 0, 14, 5,
  11.9, 12.2, 13.6, 15.6, 19.0, 22.8, 25.9, 26.3, 24.1, 20.5, 16.5, 13.3,
  1020, 1010, 1090, 1220, 1490, 1830, 2170, 2290, 2070, 1710, 1350, 1130);
INSERT INTO datiClima VALUES ('PA', 1, 14, 5,
  12.5, 12.8, 14.3, 16.4, 19.9, 23.8, 27.0, 27.4, 25.0, 21.3, 17.2, 13.9,
  1020, 1010, 1090, 1220, 1490, 1830, 2170, 2290, 2070, 1710, 1350, 1130);
INSERT INTO datiClima VALUES ('PV', 0, 77, -5,
  1.0, 3.6, 8.6, 13.4, 17.5, 22.0, 24.6, 23.5, 19.8, 13.5, 7.3, 2.4,
  580, 650, 830, 1110, 1440, 1850, 2100, 2030, 1710, 1270, 900, 650);
INSERT INTO datiClima VALUES ('PV', 1, 77, -5,
  1.6, 4.2, 9.3, 14.2, 18.4, 23.0, 25.7, 24.6, 20.7, 14.3, 8.0, 3.0,
  580, 650, 830, 1110, 1440, 1850, 2100, 2030, 1710, 1270, 900, 650);
INSERT INTO datiClima VALUES ('RM', 0, 20, 0,
  7.6, 8.7, 11.1, 13.9, 17.9, 22.0, 24.8, 24.7, 21.5, 17.0, 12.1, 8.8,
  810, 840, 950, 1140, 1430, 1740, 1970, 2020, 1790, 1450, 1100, 890);
INSERT INTO datiClima VALUES ('RM', 1, 20, 0,
  8.2, 9.3, 11.8, 14.7, 18.8, 23.0, 25.9, 25.8, 22.4, 17.8, 12.8, 9.4,
  810, 840, 950, 1140, 1430, 1740, 1970, 2020, 1790, 1450, 1100, 890);
INSERT INTO datiClima VALUES ('TO', 0, 239, -8,
  0.4, 3.2, 8.2, 12.5, 16.4, 20.7, 23.3, 22.4, 18.8, 12.6, 6.6, 1.8,
  490, 550, 720, 990, 1300, 1660, 1860, 1810, 1520, 1110, 780, 560);
INSERT INTO datiClima VALUES ('TO', 1, 239, -8,
  1.0, 3.8, 8.9, 13.3, 17.3, 21.7, 24.4, 23.5, 19.7, 13.4, 7.3, 2.4,
  490, 550, 720, 990, 1300, 1660, 1860, 1810, 1520, 1110, 780, 560);
INSERT INTO datiClima VALUES ('TP', 0, 3, 5,
  11.6, 11.8, 13.2, 15.2, 18.5, 22.3, 25.3, 25.8, 23.7, 20.3, 16.4, 13.1,
  1040, 1020, 1110, 1240, 1510, 1880, 2220, 2320, 2110, 1760, 1400, 1150);
INSERT INTO datiClima VALUES ('TP', 1, 3, 5,
  12.2, 12.4, 13.9, 16.0, 19.4, 23.3, 26.4, 26.9, 24.6, 21.1, 17.1, 13.7,
  1040, 1020, 1110, 1240, 1510, 1880, 2220, 2320, 2110, 1760, 1400, 1150);
INSERT INTO datiClima VALUES ('VE', 0, 1, -5,
  3.3, 4.8, 8.6, 12.9, 17.2, 21.2, 23.6, 23.0, 19.7, 14.3, 8.8, 4.5,
  630, 670, 840, 1100, 1430, 1790, 2040, 1990, 1700, 1270, 920, 700);
INSERT INTO datiClima VALUES ('VE', 1, 1, -5,
  3.9, 5.4, 9.3, 13.7, 18.1, 22.2, 24.7, 24.1, 20.6, 15.1, 9.5, 5.1,
  630, 670, 840, 1100, 1430, 1790, 2040, 1990, 1700, 1270, 920, 700);
