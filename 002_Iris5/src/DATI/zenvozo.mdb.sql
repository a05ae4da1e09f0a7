-- DATI\zenvozo.mdb: standard data read through OleDb (here an SQLite file made at build time, see
-- Directory.Build.targets). Tables and columns as the code reads them.
-- materiali: rho kg/m3, lambda W/mK, C J/kgK, mu; MUR/SOL rows also spess m, massaSup kg/m2, res m2K/W.
-- 10456 rows: UNI EN ISO 10456 design values (table of generic materials); 6946 rows: UNI EN ISO 6946
-- unventilated air layers, horizontal heat flow (lambda = spess/res).
-- Fw: correction factor of the glazing's g for non-normal incidence, by panes (1-3), month (1-12) and the nine
-- orientations o0..o8; no monthly table was at hand, so every row holds the simplified F_w = 0.9 of EN ISO 13790.
BEGIN;
CREATE TABLE legenda (ID INTEGER PRIMARY KEY, descr TEXT);

CREATE TABLE catMat (cat TEXT(3), descr TEXT);
INSERT INTO catMat VALUES ('CLS','Calcestruzzi'),('GOM','Gomme'),('IMP','Impermeabilizzanti'),
 ('INI','Intercapedini d''aria'),('INT','Intonaci'),('ISO','Isolanti'),('LEG','Legni'),('MET','Metalli'),
 ('MUR','Murature'),('NUL','Materiale assente'),('PAV','Pavimentazioni'),('PLA','Plastiche'),('ROC','Rocce'),
 ('SIG','Sigillanti'),('SOL','Solai'),('VAR','Materiali vari');

CREATE TABLE materiali (ID INTEGER, cat TEXT(3), norma TEXT(20), descr TEXT(255), spess DOUBLE, rho DOUBLE,
 lambda DOUBLE, C DOUBLE, mu DOUBLE, massaSup DOUBLE, res DOUBLE);
INSERT INTO materiali VALUES
 (1,'CLS','10456','Calcestruzzo di media densità 2000 kg/m3',0,2000,1.35,1000,100,0,0),
 (2,'CLS','10456','Calcestruzzo ad alta densità',0,2400,2.0,1000,130,0,0),
 (3,'CLS','10456','Calcestruzzo armato (1% di acciaio)',0,2300,2.3,1000,130,0,0),
 (4,'GOM','10456','Gomma naturale',0,910,0.13,1100,10000,0,0),
 (5,'GOM','10456','Neoprene (policloroprene)',0,1240,0.23,2140,10000,0,0),
 (6,'GOM','10456','EPDM',0,1150,0.25,1000,6000,0,0),
 (7,'IMP','10456','Asfalto',0,2100,0.70,1000,50000,0,0),
 (8,'IMP','10456','Bitume puro',0,1050,0.17,1000,50000,0,0),
 (9,'IMP','10456','Membrana bituminosa',0,1100,0.23,1000,50000,0,0),
 (10,'INT','10456','Intonaco di gesso',0,1000,0.40,1000,10,0,0),
 (11,'INT','10456','Intonaco di calce e sabbia',0,1600,0.80,1000,10,0,0),
 (12,'INT','10456','Intonaco di cemento e sabbia',0,1800,1.0,1000,10,0,0),
 (13,'LEG','10456','Legno 450 kg/m3',0,450,0.12,1600,50,0,0),
 (14,'LEG','10456','Legno 700 kg/m3',0,700,0.18,1600,200,0,0),
 (15,'LEG','10456','Pannello OSB',0,650,0.13,1700,50,0,0),
 (16,'MET','10456','Leghe di alluminio',0,2800,160,880,1000000,0,0),
 (17,'MET','10456','Acciaio',0,7800,50,450,1000000,0,0),
 (18,'MET','10456','Acciaio inossidabile',0,7900,17,500,1000000,0,0),
 (19,'MET','10456','Rame',0,8900,380,380,1000000,0,0),
 (20,'PAV','10456','Piastrelle di ceramica',0,2300,1.3,840,1000000,0,0),
 (21,'PAV','10456','Linoleum',0,1200,0.17,1400,1000,0,0),
 (22,'PAV','10456','Pavimento in gomma',0,1200,0.17,1400,10000,0,0),
 (23,'PLA','10456','PVC',0,1390,0.17,900,50000,0,0),
 (24,'PLA','10456','Polietilene ad alta densità',0,980,0.50,1800,100000,0,0),
 (25,'PLA','10456','Poliammide (nylon)',0,1150,0.25,1600,50000,0,0),
 (26,'ROC','10456','Granito',0,2600,2.8,1000,10000,0,0),
 (27,'ROC','10456','Marmo',0,2800,3.5,1000,10000,0,0),
 (28,'ROC','10456','Arenaria (silice)',0,2600,2.3,1000,40,0,0),
 (29,'SIG','10456','Silicone puro',0,1200,0.35,1000,5000,0,0),
 (30,'SIG','10456','Schiuma poliuretanica (taglio termico)',0,1300,0.21,1800,60,0,0),
 (31,'SIG','10456','Gel di silice (essiccante)',0,720,0.13,1000,1000000,0,0),
 (32,'VAR','10456','Vetro sodocalcico',0,2500,1.0,750,1000000,0,0),
 (33,'VAR','10456','Sabbia e ghiaia',0,1950,2.0,1045,50,0,0),
 (34,'VAR','10456','Argilla o limo',0,1500,1.5,2085,50,0,0),
 (35,'INI','6946','Intercapedine d''aria non ventilata 10 mm',0.010,1.23,0.0667,1008,1,0.0123,0.15),
 (36,'INI','6946','Intercapedine d''aria non ventilata 25 mm',0.025,1.23,0.1389,1008,1,0.0308,0.18),
 (37,'INI','6946','Intercapedine d''aria non ventilata 50 mm',0.050,1.23,0.2778,1008,1,0.0615,0.18),
 (38,'ISO','letteratura','Polistirene espanso sinterizzato (EPS)',0,20,0.035,1450,60,0,0),
 (39,'ISO','letteratura','Polistirene espanso estruso (XPS)',0,35,0.034,1450,150,0,0),
 (40,'ISO','letteratura','Lana di roccia',0,40,0.035,1030,1,0,0),
 (41,'ISO','letteratura','Sughero espanso',0,120,0.040,1560,10,0,0),
 (42,'ISO','10351pA','Poliuretano espanso rigido (PUR)',0,35,0.028,1400,60,0,0),
 (43,'ISO','10351pA','Fibra di legno',0,160,0.040,2100,5,0,0),
 (44,'MUR','10351p2','Muratura in mattoni pieni 12 cm',0.12,1800,0.72,840,7,216,0.167),
 (45,'MUR','10351p2','Muratura in mattoni pieni 25 cm',0.25,1800,0.72,840,7,450,0.347),
 (46,'MUR','10351p2','Muratura in mattoni pieni 38 cm',0.38,1800,0.72,840,7,684,0.528),
 (47,'MUR','10355','Muratura in calcestruzzo 20 cm',0.20,2000,1.35,1000,100,400,0.148),
 (48,'MUR','11552','Muratura in pietra naturale 50 cm',0.50,2600,2.3,1000,40,1300,0.217),
 (49,'SOL','10355','Solaio in calcestruzzo armato 20 cm',0.20,2300,2.3,1000,130,460,0.087),
 (50,'SOL','10355','Solaio in calcestruzzo armato 25 cm',0.25,2300,2.3,1000,130,575,0.109);

-- Ground types of UNI EN ISO 13370 (ClsTerra.TipoTerr 1..3): cond = lambda, res = mu.
CREATE TABLE terreno (cat TEXT, [desc] TEXT, cond DOUBLE, res DOUBLE);
INSERT INTO terreno VALUES ('1','Argilla o limo',1.5,50),('2','Sabbia o ghiaia',2.0,50),('3','Roccia omogenea',3.5,50);

-- Unheated spaces: descr = ZenvozoStringhe.TipoAmbNrisc(1..13), btr = ZenvozoCostanti.aBtr(0..12).
CREATE TABLE ambConf (ID INTEGER, descr TEXT, btr DOUBLE);
INSERT INTO ambConf VALUES
 (1,'Sottotetto con tasso di ventilazione elevato senza rivestimento con feltro o assito',1),
 (2,'Sottotetto con tetto non isolato',0.9),
 (3,'Sottotetto con tetto isolato',0.7),
 (4,'Ambiente con una parete esterna',0.4),
 (5,'Ambiente senza serramenti esterni e con almeno due pareti esterne',0.5),
 (6,'Ambiente con serramenti esterni e con almeno due pareti esterne (per esempio autorimesse)',0.6),
 (7,'Ambiente con tre pareti esterne (per esempio vani scala esterni)',0.8),
 (8,'Piano interrato o seminterrato senza finestre e serramenti esterni',0.5),
 (9,'Piano interrato o seminterrato con finestre e serramenti esterni',0.8),
 (10,'Aree interne di circolazione (senza muri esterni e con ricambio d''aria minore di 0.5 Vol/h',0),
 (11,'Aree interne di ventilazione liberamente ventilate',1),
 (12,'Controterra',0.45),
 (13,'Vespaio aerato',0.8);

-- Walls (ZenvozoIO.CaricaPareti, bDb = 1): orient 1 wall, 0 roof, -1 floor (ClsPareteBase.EOrientamento,
-- FrmApriPar.cboOrient); U with Rsi+Rse of
-- UNI EN ISO 6946 (0.17 horizontal, 0.14 upward, 0.21 downward heat flow).
CREATE TABLE pareti11552 (IDpar INTEGER, descr TEXT, spess DOUBLE, massaSup DOUBLE, U DOUBLE, orient INTEGER);
INSERT INTO pareti11552 VALUES
 (1,'Muratura in mattoni pieni 25 cm intonacata',0.28,498,1.80,1),
 (2,'Muratura in calcestruzzo 20 cm intonacata',0.23,448,2.81,1),
 (3,'Muratura in mattoni pieni 25 cm con isolamento esterno 10 cm',0.38,500,0.29,1),
 (4,'Copertura in calcestruzzo 20 cm con isolamento 12 cm',0.32,405,0.27,0),
 (5,'Pavimento in calcestruzzo 20 cm con isolamento 8 cm e massetto',0.33,493,0.36,-1);
-- Their layers (ClsPareteTermica.Apri from FrmApriPar), outside first, from the materiali rows above.
CREATE TABLE paretiMat11552 (IDpar INTEGER, nr INTEGER, IDmat INTEGER, cat TEXT(3), descr TEXT, spess DOUBLE,
 lambda DOUBLE, rho DOUBLE, c DOUBLE, mu DOUBLE, bUte INTEGER);
INSERT INTO paretiMat11552 VALUES
 (1,1,11,'INT','Intonaco di calce e sabbia',0.015,0.80,1600,1000,10,0),
 (1,2,45,'MUR','Muratura in mattoni pieni 25 cm',0.25,0.72,1800,840,7,0),
 (1,3,11,'INT','Intonaco di calce e sabbia',0.015,0.80,1600,1000,10,0),
 (2,1,11,'INT','Intonaco di calce e sabbia',0.015,0.80,1600,1000,10,0),
 (2,2,47,'MUR','Muratura in calcestruzzo 20 cm',0.20,1.35,2000,1000,100,0),
 (2,3,11,'INT','Intonaco di calce e sabbia',0.015,0.80,1600,1000,10,0),
 (3,1,11,'INT','Intonaco di calce e sabbia',0.015,0.80,1600,1000,10,0),
 (3,2,38,'ISO','Polistirene espanso sinterizzato (EPS)',0.10,0.035,20,1450,60,0),
 (3,3,45,'MUR','Muratura in mattoni pieni 25 cm',0.25,0.72,1800,840,7,0),
 (3,4,11,'INT','Intonaco di calce e sabbia',0.015,0.80,1600,1000,10,0),
 (4,1,40,'ISO','Lana di roccia',0.12,0.035,40,1030,1,0),
 (4,2,1,'CLS','Calcestruzzo di media densità 2000 kg/m3',0.20,1.35,2000,1000,100,0),
 (5,1,1,'CLS','Calcestruzzo di media densità 2000 kg/m3',0.20,1.35,2000,1000,100,0),
 (5,2,39,'ISO','Polistirene espanso estruso (XPS)',0.08,0.034,35,1450,150,0),
 (5,3,12,'INT','Intonaco di cemento e sabbia',0.05,1.0,1800,1000,10,0);

CREATE TABLE Fw (ID INTEGER, vetri INTEGER, mese INTEGER, o0 DOUBLE, o1 DOUBLE, o2 DOUBLE, o3 DOUBLE, o4 DOUBLE,
 o5 DOUBLE, o6 DOUBLE, o7 DOUBLE, o8 DOUBLE);
WITH RECURSIVE n(i) AS (SELECT 0 UNION ALL SELECT i + 1 FROM n WHERE i < 35)
INSERT INTO Fw SELECT i + 1, i / 12 + 1, i % 12 + 1, 0.9, 0.9, 0.9, 0.9, 0.9, 0.9, 0.9, 0.9, 0.9 FROM n;
COMMIT;
