-- PROG\validazione.iris: the validation project of the menu "Validazione secondo UNI EN ISO 10211" (FrmVal).
-- Same schema as prog.iris. An SN bridge (a grid of cells: rows = layers of the structure, from the
-- outside, y = 0 at the last one; columns = cells of the node row 0), EN ISO 10211 Annex A:
-- "Caso 1": half of a square column, 1 m x 2 m, lambda 1 W/(mK); 20 °C on the side y = 0 (side 1), 0 °C on the side
--   y = 2 m (side 0) and on x = 0 (side face of side 0, open when Rse < 1/1000); x = 1 m is the symmetry plane.
--   Surface temperatures are imposed by resistances of 0.0001 m2K/W.
BEGIN;
CREATE TABLE prog (descr TEXT, IDcom INTEGER, alt DOUBLE, sigla VARCHAR(2), siglaRif VARCHAR(2),
 tipoCondInt TINYINT DEFAULT 1, indClass TINYINT DEFAULT 0, Tint DOUBLE DEFAULT 20, PhiI DOUBLE DEFAULT 65,
 prodVap DOUBLE DEFAULT 0.25, ricAria DOUBLE DEFAULT 0.3, vol DOUBLE DEFAULT 0);
INSERT INTO prog (descr, IDcom, alt, sigla, siglaRif) VALUES ('Validazione UNI EN ISO 10211', 21, 239, 'TO', 'TO');
CREATE TABLE anagr (committente TEXT, indirizzo TEXT, telefono TEXT, email TEXT, esecutore TEXT, commento TEXT);
INSERT INTO anagr VALUES ('', '', '', '', '', '');
CREATE TABLE ponti (ID INTEGER DEFAULT (0),cat TEXT,tipo INTEGER DEFAULT (0),descr TEXT,Te DOUBLE DEFAULT (0),
 Ti DOUBLE DEFAULT (0),URe DOUBLE DEFAULT (0),URi DOUBLE DEFAULT (0),bNrisc INTEGER DEFAULT (-1),Ti2 DOUBLE DEFAULT (0),
 URi2 DOUBLE DEFAULT (0),indMese INTEGER DEFAULT (0),bCliDefault TINYINT DEFAULT (0),m INTEGER DEFAULT (0),
 n INTEGER DEFAULT (0),mAdd INTEGER DEFAULT (0),nAdd INTEGER DEFAULT (0),mAdd1 INTEGER DEFAULT (0),
 nAdd1 INTEGER DEFAULT (0),PsiInt DOUBLE DEFAULT (0),PsiEst DOUBLE DEFAULT (0),bCond TINYINT DEFAULT (0),
 bMuffa TINYINT DEFAULT (0),Rse DOUBLE DEFAULT (0),RsiV DOUBLE DEFAULT (0),RsiOa DOUBLE DEFAULT (0),
 RsiOb DOUBLE DEFAULT (0),Test DOUBLE DEFAULT 0,URest DOUBLE DEFAULT 0);
CREATE TABLE matPonti (ID INTEGER DEFAULT (0),tipo TEXT,n INTEGER DEFAULT (0),m INTEGER DEFAULT (0),cat TEXT,descr TEXT,
 lambda DOUBLE DEFAULT (0),mu DOUBLE DEFAULT (0),spess DOUBLE DEFAULT (0),colR INTEGER DEFAULT 255,
 colG INTEGER DEFAULT 255,colB INTEGER DEFAULT 255);
CREATE TABLE condContorno (ID INTEGER DEFAULT 0,nr TINYINT DEFAULT 0,bInt INTEGER DEFAULT -1,temp DOUBLE DEFAULT 0,
 ur DOUBLE DEFAULT 0,bAmbNrisc INTEGER DEFAULT 0,btr DOUBLE DEFAULT 0);
CREATE TABLE terreno (IDponte INTEGER DEFAULT (0),IDterr TINYINT DEFAULT (0),area DOUBLE DEFAULT (0),
 perimetro DOUBLE DEFAULT (0),lambda DOUBLE DEFAULT (0),mu DOUBLE DEFAULT (0));
INSERT INTO ponti (ID, cat, tipo, descr, Te, Ti, URe, URi, indMese, bCliDefault, m, n, Rse, RsiV, RsiOa, RsiOb, Test, URest)
 VALUES (1, 'SN', 1, 'Caso 1', 0, 20, 0.8, 0.5, 1, 0, 1, 1, 0.0001, 0.0001, 0.0001, 0.0001, 0, 0.8);
INSERT INTO condContorno (ID, nr, bInt, temp, ur) VALUES (1, 0, 0, 0, 0.8), (1, 1, 2, 20, 0.5), (1, 2, -1, 0, 0), (1, 3, -1, 0, 0);
INSERT INTO matPonti (ID, tipo, n, m, cat, descr, lambda, mu, spess) VALUES
 (1, 'par', 0, 0, 'VAR', 'Materiale lambda 1', 1, 1, 2),
 (1, 'nodo', 0, 0, 'VAR', 'Materiale lambda 1', 1, 1, 1);
COMMIT;
