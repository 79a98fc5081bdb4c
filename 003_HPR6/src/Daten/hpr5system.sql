-- Daten\hpr5system.mdb: Systemtabellen (systemTabellen.hpr5SystemConn, modGekuendigteAbos).
-- Der Build macht daraus die SQLite-Datei Daten\hpr5system.mdb, nachdem er Daten\bestand.hpr gebaut hat
-- (FldInfo wird von dort uebernommen; das Skript laeuft im Ausgabeordner Daten).
-- Die Rechengroessen der gesetzlichen Rentenversicherung stehen fuer die Stichtage 2002 und 2023 bis 2025
-- (allgemeine RV, jaehrlich; Durchschnittsentgelt vorlaeufig); ein Jahr dazwischen nimmt den letzten
-- frueheren Wert, so wie systemTabellen liest.
-- Besoldungs-, Anpassungs-, Familienzuschlags-, Zulagen- und SV-Tabellen kommen mit den Abonnements
-- (Abos Bund/Land); hier steht nur ihr Schema ohne Zeilen (Spalten je Besoldungsgruppe wie PrConst.Tab_BSG,
-- A09m/A13g wie systemTabellen.getBsgA).

CREATE TABLE Properties (id INTEGER PRIMARY KEY, Release INT, Datum DATETIME, Bemerkung VARCHAR(255));
INSERT INTO Properties (Release, Datum, Bemerkung) VALUES (158, '2024-12-31 00:00:00', 'Systemtabellen');

CREATE TABLE Abos (id INTEGER PRIMARY KEY, Lizenz VARCHAR(255), Typ VARCHAR(255), BeginnAm VARCHAR(20), EndeAm VARCHAR(20));

ATTACH 'bestand.hpr' AS b;
CREATE TABLE FldInfo (id INTEGER PRIMARY KEY, lfdnr INT, FldName VARCHAR(50), FldDescription VARCHAR(255), TableName VARCHAR(50),
 FldExcluded BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, DatenTyp VARCHAR(20));
INSERT INTO FldInfo SELECT * FROM b.FldInfo;
DETACH b;

CREATE TABLE Rentenwert (id INTEGER PRIMARY KEY, Stichtag DATETIME, West REAL, Ost REAL);
INSERT INTO Rentenwert (Stichtag, West, Ost) VALUES ('2002-07-01 00:00:00', 25.86, 22.7), ('2023-07-01 00:00:00', 37.6, 37.6), ('2024-07-01 00:00:00', 39.32, 39.32),
 ('2025-07-01 00:00:00', 40.79, 40.79);
CREATE TABLE Bemessungsgrenze (id INTEGER PRIMARY KEY, Jahr SMALLINT, West REAL, Ost REAL);
INSERT INTO Bemessungsgrenze (Jahr, West, Ost) VALUES (2002, 54000, 45000), (2023, 87600, 85200), (2024, 90600, 89400), (2025, 96600, 96600);
CREATE TABLE Durchschnittsentgelt (id INTEGER PRIMARY KEY, Jahr SMALLINT, West REAL, Ost REAL);
INSERT INTO Durchschnittsentgelt (Jahr, West, Ost) VALUES (2002, 28626, 28626), (2023, 43142, 43142), (2024, 45358, 45358),
 (2025, 50493, 50493);
CREATE TABLE SV (id INTEGER PRIMARY KEY, Ab DATETIME, Bemessungsgrundlage REAL, Kuerzungsfaktor REAL, Waehrung VARCHAR(3));

CREATE TABLE AnpassungenBund (id INTEGER PRIMARY KEY, ab DATETIME, zum DATETIME, Kommentar VARCHAR(255), vorhanden BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0);
-- Der Start liest den gültigen Anpassungsstand des Bundes; die Tabellen selbst sind Abo-Inhalt (leer).
INSERT INTO AnpassungenBund (id, ab, zum, Kommentar, vorhanden) VALUES (1, '2002-01-01 00:00:00', '2002-01-01 00:00:00', 'ohne Abo', -1);
CREATE TABLE AnpassungenLand (id INTEGER PRIMARY KEY, Bundesland VARCHAR(50), ab DATETIME, zum DATETIME, Kommentar VARCHAR(255), vorhanden BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0);
CREATE TABLE BsgA (id INTEGER PRIMARY KEY, secid INT, ab DATETIME, zum DATETIME, Waehrung VARCHAR(3), mindestversorgung REAL,
 A01 REAL, A02 REAL, A03 REAL, A04 REAL, A05 REAL, A06 REAL, A07 REAL, A08 REAL, A09 REAL, A10 REAL, A11 REAL, A12 REAL, A13 REAL, A14 REAL, A15 REAL, A16 REAL, A09m REAL, A13g REAL);
CREATE TABLE BsgABundesland (id INTEGER PRIMARY KEY, secid INT, Bundesland VARCHAR(50), ab DATETIME, zum DATETIME, mindestversorgung REAL,
 A01 REAL, A02 REAL, A03 REAL, A04 REAL, A05 REAL, A06 REAL, A07 REAL, A08 REAL, A09 REAL, A10 REAL, A11 REAL, A12 REAL, A13 REAL, A14 REAL, A15 REAL, A16 REAL, A09m REAL, A13g REAL);
CREATE TABLE BsgB (id INTEGER PRIMARY KEY, secid INT, Waehrung VARCHAR(3), B01 REAL, B02 REAL, B03 REAL, B04 REAL, B05 REAL, B06 REAL, B07 REAL, B08 REAL, B09 REAL, B10 REAL, B11 REAL);
CREATE TABLE BsgBBundesland (id INTEGER PRIMARY KEY, secid INT, B01 REAL, B02 REAL, B03 REAL, B04 REAL, B05 REAL, B06 REAL, B07 REAL, B08 REAL, B09 REAL, B10 REAL, B11 REAL);
CREATE TABLE BsgC (id INTEGER PRIMARY KEY, secid INT, ab DATETIME, zum DATETIME, Waehrung VARCHAR(3), C01 REAL, C02 REAL, C03 REAL, C04 REAL);
CREATE TABLE BsgCBundesland (id INTEGER PRIMARY KEY, secid INT, C01 REAL, C02 REAL, C03 REAL, C04 REAL);
CREATE TABLE BsgR (id INTEGER PRIMARY KEY, secid INT, Waehrung VARCHAR(3));
CREATE TABLE BsgRBundesland (id INTEGER PRIMARY KEY, secid INT);
CREATE TABLE BsgV (id INTEGER PRIMARY KEY, secid INT, Waehrung VARCHAR(3));
CREATE TABLE BsgVBundesland (id INTEGER PRIMARY KEY, secid INT);
CREATE TABLE BsgW (id INTEGER PRIMARY KEY, secid INT, Waehrung VARCHAR(3));
CREATE TABLE BsgWBundesland (id INTEGER PRIMARY KEY, secid INT);
CREATE TABLE BesoldungRP (id INTEGER PRIMARY KEY, secid INT, A04RP REAL);
CREATE TABLE FamilienzuschlagA (id INTEGER PRIMARY KEY, secid INT, sid INT, Waehrung VARCHAR(3),
 A01 REAL, A02 REAL, A03 REAL, A04 REAL, A05 REAL, A06 REAL, A07 REAL, A08 REAL, A09 REAL, A10 REAL, A11 REAL, A12 REAL, A13 REAL, A14 REAL, A15 REAL, A16 REAL);
CREATE TABLE FamilienzuschlagABundesland (id INTEGER PRIMARY KEY, secid INT, sid INT,
 A01 REAL, A02 REAL, A03 REAL, A04 REAL, A05 REAL, A06 REAL, A07 REAL, A08 REAL, A09 REAL, A10 REAL, A11 REAL, A12 REAL, A13 REAL, A14 REAL, A15 REAL, A16 REAL);
CREATE TABLE FamilienzuschlagB (id INTEGER PRIMARY KEY, secid INT, sid INT, Waehrung VARCHAR(3), B01 REAL, B02 REAL, B03 REAL, B04 REAL, B05 REAL, B06 REAL, B07 REAL, B08 REAL, B09 REAL, B10 REAL, B11 REAL);
CREATE TABLE FamilienzuschlagBBundesland (id INTEGER PRIMARY KEY, secid INT, sid INT, B01 REAL, B02 REAL, B03 REAL, B04 REAL, B05 REAL, B06 REAL, B07 REAL, B08 REAL, B09 REAL, B10 REAL, B11 REAL);
CREATE TABLE FamilienzuschlagC (id INTEGER PRIMARY KEY, secid INT, sid INT, ab DATETIME, zum DATETIME, C01 REAL, C02 REAL, C03 REAL, C04 REAL);
CREATE TABLE FamilienzuschlagCBundesland (id INTEGER PRIMARY KEY, secid INT, sid INT, C01 REAL, C02 REAL, C03 REAL, C04 REAL);
CREATE TABLE FamilienzuschlagBayern (id INTEGER PRIMARY KEY, secid INT, sid INT);
CREATE TABLE Feuerwehrzulage (id INTEGER PRIMARY KEY, secid INT, Zulage REAL, Waehrung VARCHAR(3));
CREATE TABLE FeuerwehrzulageBundesland (id INTEGER PRIMARY KEY, secid INT, Zulage REAL, A6 REAL, A7A8 REAL, A9 REAL);
CREATE TABLE AmtZu (id INTEGER PRIMARY KEY, secid INT, Zulageart21 REAL, Zulageart31 REAL, Waehrung VARCHAR(3));
CREATE TABLE AmtZuBundesland (id INTEGER PRIMARY KEY, secid INT, Zulageart21 REAL, Zulageart31 REAL);

-- PLATZHALTER fuer Beamte: eine Besoldungstabelle des Bundes (zum Anpassungsstand 1), keine veroeffentlichten Werte;
-- Grundgehalt A01 1800 bis A16 4800 in Schritten von 200, B01 5000 bis B11 10000, C01 4000 bis C04 5500 EUR im Monat;
-- Familienzuschlag (verheiratet) 150 EUR, Amtszulagen 300/400 EUR. Die Laender haben keine eigenen Zeilen.
INSERT INTO BsgA (secid, ab, zum, Waehrung, mindestversorgung, A01, A02, A03, A04, A05, A06, A07, A08, A09, A10, A11, A12, A13, A14, A15, A16, A09m, A13g)
 VALUES (1, '2002-01-01 00:00:00', '2002-01-01 00:00:00', 'EUR', 1800, 1800, 2000, 2200, 2400, 2600, 2800, 3000, 3200, 3400, 3600, 3800, 4000, 4200, 4400, 4600, 4800, 3400, 4200);
INSERT INTO BsgB (secid, Waehrung, B01, B02, B03, B04, B05, B06, B07, B08, B09, B10, B11) VALUES (1, 'EUR', 5000, 5500, 6000, 6500, 7000, 7500, 8000, 8500, 9000, 9500, 10000);
INSERT INTO BsgC (secid, ab, zum, Waehrung, C01, C02, C03, C04) VALUES (1, '2002-01-01 00:00:00', '2002-01-01 00:00:00', 'EUR', 4000, 4500, 5000, 5500);
INSERT INTO FamilienzuschlagA (secid, Waehrung, A01, A02, A03, A04, A05, A06, A07, A08, A09, A10, A11, A12, A13, A14, A15, A16) VALUES (1, 'EUR', 150, 150, 150, 150, 150, 150, 150, 150, 150, 150, 150, 150, 150, 150, 150, 150);
INSERT INTO FamilienzuschlagB (secid, Waehrung, B01, B02, B03, B04, B05, B06, B07, B08, B09, B10, B11) VALUES (1, 'EUR', 150, 150, 150, 150, 150, 150, 150, 150, 150, 150, 150);
INSERT INTO FamilienzuschlagC (secid, ab, zum, C01, C02, C03, C04) VALUES (1, '2002-01-01 00:00:00', '2002-01-01 00:00:00', 150, 150, 150, 150);
INSERT INTO AmtZu (secid, Zulageart21, Zulageart31, Waehrung) VALUES (1, 300, 400, 'EUR');
