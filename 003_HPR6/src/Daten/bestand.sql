-- Daten\bestand.hpr: Vorlage eines Bestandes. Ein neuer Bestand ist eine Kopie davon
-- (FrmBestand.AccessCreateNewDB), und der erste Start kopiert Daten\HPR6.accdb als Standardbestand in
-- den Programmdatenordner (StartModul.setDatabasesPath). Der Build macht aus diesem Skript beide
-- SQLite-Dateien (der Jet-Ersatz in stubs/Jet oeffnet sie).
-- Das Schema ist das, was der Code liest und schreibt, auf dem Stand von Release 158: checkDatabases
-- findet nichts mehr zu aktualisieren, und HPRDB.isHPR6ValidDB erkennt den Bestand (syspar Release > 49,
-- Tabelle vektoren). Die Beispieldaten sind ein Mandant mit zwei Personen; AccessCreateNewDB bietet an,
-- sie zu loeschen.
-- Typen: INT = Access Long, REAL = Single, DOUBLE = Double, BIT = Ja/Nein, DATETIME = Datum,
-- VARCHAR/TEXT = Text/Memo; Ja/Nein steht wie in Access als -1/0, ein Datum als 'yyyy-MM-dd HH:mm:ss'.
-- Ja/Nein ist wie in Access nie Null (ein geschriebenes Null wird Nein). AUTOINCREMENT = AutoWert; Person und
-- BhTarif haben Long-Schluessel aus Sequences. Die Beziehungen loeschen wie im Access-Bestand weiter.

CREATE TABLE Properties (id INTEGER PRIMARY KEY AUTOINCREMENT, Release INT, Datum DATETIME, Bemerkung VARCHAR(255));
INSERT INTO Properties (Release, Datum, Bemerkung) VALUES (158, '2024-12-31 00:00:00', 'Bestandsvorlage');

-- Wert ist die zweite Spalte (BerechnungsAutomatisierung.loadPersonData liest sie über den Index); url_to_api: der
-- Webdienst-Stand-in (stubs/Webdienst) auf diesem Rechner
CREATE TABLE syspar (Code VARCHAR(255), Wert VARCHAR(255), id INTEGER PRIMARY KEY AUTOINCREMENT);
INSERT INTO syspar (Code, Wert) VALUES ('Release', '158'), ('aktVorlage', 'EStG Teilwertverfahren'),
 ('aktVorlage60', 'EStG Teilwertverfahren'), ('searchUpdatesOnStart', 'False'), ('url_to_api', 'http://localhost:8080');

-- nur noch Kennzeichen eines Bestandes ab HPR5 (HPRDB.isHPR6ValidDB)
CREATE TABLE vektoren (id INTEGER PRIMARY KEY AUTOINCREMENT, Mitglied VARCHAR(50), PersNr VARCHAR(50));

CREATE TABLE Mandant (id INTEGER PRIMARY KEY AUTOINCREMENT, Mitglied VARCHAR(50) UNIQUE, MandantName VARCHAR(255), MandantStrasse VARCHAR(50),
 MandantPLZ VARCHAR(10), MandantOrt VARCHAR(50), Orgeinheit VARCHAR(50), Bundesland VARCHAR(50), BilMon SMALLINT, RenteAb VARCHAR(10),
 WaisenEndAlter SMALLINT, ZinsGrundLage VARCHAR(50), RechnungsZins REAL, RechnungsZinsATZ REAL, RechnungsZinsBH REAL, AnrSVProzent REAL,
 AnzZahlungen REAL, HrWert REAL, textnr INT, Hinweis TEXT, Ansicht TEXT, isPlanungsMandant BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, finBeg VARCHAR(20),
 bewertungsverfahren VARCHAR(100), archiviert BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, versorgungsart VARCHAR(50) DEFAULT '',
 personengruppe VARCHAR(50) DEFAULT '', SQLBestand INT DEFAULT 0);

CREATE TABLE Person (id INTEGER PRIMARY KEY, MID INT REFERENCES Mandant(id) ON DELETE CASCADE, PersNr VARCHAR(50), Name VARCHAR(255), GebDat DATETIME, Geschlecht VARCHAR(10),
 GebDatPartner DATETIME, Versorgungsart VARCHAR(50), Personengruppe VARCHAR(50), Status VARCHAR(50), Fehlertext TEXT, Datum DATETIME,
 AendDatum DATETIME, DatumErstZugang DATETIME, DatumZusage DATETIME, DatumAbgang DATETIME, DatumAnrBeg DATETIME, VertragsDatum DATETIME,
 RenteAb VARCHAR(10), RenteBis REAL, FinBeg VARCHAR(20), AnzZahlungen REAL, AnrSVJahre SMALLINT, AnrSVProzent REAL, Kuerzfaktor REAL,
 KuerzErrechnen BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, RgfGehaltEingabe REAL, RgfGehaltErrechnen BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, Laufbahn VARCHAR(50), Besoldungsgruppe VARCHAR(20),
 Familienzuschlag VARCHAR(50), Zulage VARCHAR(40), AbgangAusBv BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, BeihilfeVJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, BeihilfePJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, BeihilfeVBetrag REAL,
 BeihilfePBetrag REAL, Bemerkungen TEXT, ZusatzInfo1 VARCHAR(255), ZusatzInfo2 VARCHAR(255), ATZJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, BeginnArbeitsphase DATETIME,
 BeginnFreistellungsPhase DATETIME, BruttoTeilzeitGehalt REAL, SVBeitraege REAL, AufstockungsBetrag REAL, ZusatzbeitragGRV REAL,
 EinmalAufwand REAL, ATZBerArt VARCHAR(5), EndeAmtszeit DATETIME, ATZRentenEintritt DATETIME, Beteiligung REAL, ZinsVorsorge REAL,
 ZinsATZ REAL, zinsVorsLeistung REAL, bruttoGehaltEinmal REAL, atzAnzZahlungen REAL, altersgeld BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, BeamterAufZeit BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
 JubiStart DATETIME, Wahldatum DATETIME, GGF BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, lastSent DATETIME, lastReceived DATETIME,
 apiStatus VARCHAR(50) DEFAULT '', apiRG TEXT DEFAULT '', CONSTRAINT conuni UNIQUE (MID, PersNr));

CREATE TABLE PersDyn (id INTEGER PRIMARY KEY AUTOINCREMENT, PersId INT REFERENCES Person(id) ON DELETE CASCADE,
 ArJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ArWert REAL, ArRenDynProz REAL, ArAnwDynArt VARCHAR(30), ArAnwDynBetrag REAL, ArDynWartezeit SMALLINT, ArWartezeit SMALLINT, ArBegrArt VARCHAR(30), ArBegrWert REAL,
 ArhJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ArhWert REAL, ArhWertArt VARCHAR(3), ArhRenDynProz REAL, ArhAnwDynArt VARCHAR(30), ArhAnwDynBetrag REAL, ArhDynWartezeit SMALLINT, ArhWartezeit SMALLINT, ArhBegrArt VARCHAR(30), ArhBegrWert REAL,
 IrJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, IrWert REAL, IrWertArt VARCHAR(3), IrRenDynProz REAL, IrAnwDynArt VARCHAR(30), IrAnwDynBetrag REAL, IrDynWartezeit SMALLINT, IrWartezeit SMALLINT, IrBegrArt VARCHAR(30), IrBegrWert REAL,
 IrhJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, IrhWert REAL, IrhWertArt VARCHAR(3), IrhRenDynProz REAL, IrhAnwDynArt VARCHAR(30), IrhAnwDynBetrag REAL, IrhDynWartezeit SMALLINT, IrhWartezeit SMALLINT, IrhBegrArt VARCHAR(30), IrhBegrWert REAL,
 HrJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, HrWert REAL, HrWertArt VARCHAR(3), HrRenDynProz REAL, HrAnwDynArt VARCHAR(30), HrAnwDynBetrag REAL, HrDynWartezeit SMALLINT, HrWartezeit SMALLINT, HrBegrArt VARCHAR(30), HrBegrWert REAL,
 StgJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, StgWert REAL, StgWertArt VARCHAR(3), StgRenDynProz REAL, StgAnwDynArt VARCHAR(30), StgAnwDynBetrag REAL, StgDynWartezeit SMALLINT, StgWartezeit SMALLINT, StgBegrArt VARCHAR(30), StgBegrWert REAL,
 ArNurAktiver BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, IrAbgekuerzt BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ArStartDatum DATETIME, ArhStartDatum DATETIME, IrStartDatum DATETIME, IrhStartDatum DATETIME,
 HrStartDatum DATETIME, StgStartDatum DATETIME, VwJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, VwWert REAL, SockelBetragPROZ REAL,
 ArStg REAL, ArStgJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ArStgWertArt VARCHAR(3), IrStg REAL, IrStgJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, IrStgWertArt VARCHAR(3),
 ArStgAnwDynArt VARCHAR(30), ArStgAnwDynBetrag REAL, ArStgBegrArt VARCHAR(30), ArStgBegrWert REAL, ArStgWartezeit SMALLINT, ArStgStartDatum DATETIME,
 IrStgAnwDynArt VARCHAR(30), IrStgAnwDynBetrag REAL, IrStgBegrArt VARCHAR(30), IrStgBegrWert REAL, IrStgWartezeit SMALLINT, IrStgStartDatum DATETIME,
 ArStgDynWartezeit SMALLINT, IrStgDynWartezeit SMALLINT);

CREATE TABLE PersVek (id INTEGER PRIMARY KEY AUTOINCREMENT, PersId INT REFERENCES Person(id) ON DELETE CASCADE, VektorArt VARCHAR(10), Jahr SMALLINT, Wert REAL, Datum DATETIME);
CREATE TABLE PersTZ (id INTEGER PRIMARY KEY AUTOINCREMENT, PersId INT REFERENCES Person(id) ON DELETE CASCADE, Jahr SMALLINT, Faktor REAL);
CREATE TABLE PersJub (id INTEGER PRIMARY KEY AUTOINCREMENT, PersId INT NOT NULL REFERENCES Person(id) ON DELETE CASCADE, Jahr INT, Betrag REAL, Zins REAL, Urlaub INT);
CREATE TABLE PersjubAllgemein (id INTEGER PRIMARY KEY AUTOINCREMENT, Jahr SMALLINT, Betrag REAL, Zins REAL, Urlaub INT);
CREATE TABLE PersAnrGRV (id INTEGER PRIMARY KEY AUTOINCREMENT, PersId INT NOT NULL REFERENCES Person(id) ON DELETE CASCADE, EPx REAL, ZFx REAL, monGRV REAL, Gehalt REAL, Vektor REAL, bt REAL,
 ergGRVRentenwert REAL, ergGRVBBG REAL, ergGRVGD REAL, x SMALLINT, meldung VARCHAR(250), zusagewert REAL);

CREATE TABLE PersErg (id INTEGER PRIMARY KEY AUTOINCREMENT, PersId INT REFERENCES Person(id) ON DELETE CASCADE, ErgStichtag DATETIME, ErgRichttafel VARCHAR(50), ErgRenteAb VARCHAR(10),
 ErgRenteBis REAL, ErgAlterStichtag REAL, ErgAlterFinBeg REAL, ErgFinBeg VARCHAR(20), ErgBilanzmonat VARCHAR(20), ErgZinsGrundlage VARCHAR(50),
 ErgZinsVorsorge REAL, ErgZinsBeihilfe REAL, ErgZinsATZ REAL, ErgDynZeitpunkt VARCHAR(50), ErgAnzZahlungen REAL, ErgAnrSVJahre SMALLINT,
 ErgAnrSVProzent REAL, ErgKuerzfaktor REAL, ErgRgfGehalt REAL, ErgJahresgehalt REAL, ErgVersorgungssatz REAL, ErgHrWertBeamte REAL,
 ErgTeilwertVorsorge REAL, ErgTeilwertVorsorgeFJ REAL, ErgBarwertVorsorge REAL, ErgKoPraemieVorsorge REAL, ErgUnverfallbar VARCHAR(10),
 ErgUnverfallbarGrund VARCHAR(255), ErgTeilwertBeihilfe REAL, ErgTeilwertBeihilfeFJ REAL, ErgBarwertBeihilfe REAL,
 ErgKoPraemieBeihilfe REAL, ErgBeihilfeVBetrag REAL, ErgBeihilfePBetrag REAL, ErgBeihilfeVHerkunft VARCHAR(50),
 ErgBeihilfePHerkunft VARCHAR(50), ErgBarwertATZ REAL, ErgBarwertATZFJ REAL, ErgBundesland VARCHAR(255), ErgTeilwertJub REAL,
 ErgTeilwertJubFJ REAL, ErgATZRentenEintritt DATETIME, ErgBarwertATZErfRckStd REAL, ErgBarwertATZAufStck REAL,
 ErgBarwertATZEinmalAufw REAL, ErgJubBerArt VARCHAR(100), ErgATZBerArt VARCHAR(50), berechnungsvariante VARCHAR(40), ErgTZfaktor REAL,
 ErgZinsJub REAL, ErgArNurAktiver BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, mitPrognose BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, jubiMitGD BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ErgIsEStG BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ErgBilMoGRatierlich BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ErgDegrMntel BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
 ATZPrognose BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, JubiPrognose BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ATZMitGD BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, beihMitGD BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ergFluktuation BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ergFluktAbweichung REAL, mntelBH BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
 trendMitDynamik BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, jubiRatierlich BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ErgAnrGRVVerfahren CHAR(36), mitPrognoseAbFJ DATETIME, ATZPrognoseAbFJ DATETIME,
 JubiPrognoseAbFJ DATETIME, ATZAbfindungInRente BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ghTrendKap BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ergFlukBegAlter INT, ergFlukEndAlter INT,
 ErgAnspGewErstJ VARCHAR(10), modifiziert BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ergPrognoseText TEXT);
CREATE UNIQUE INDEX IX_PersErg ON PersErg (PersId);

CREATE TABLE PersErg2 (id INTEGER PRIMARY KEY AUTOINCREMENT, persid INT REFERENCES Person(id) ON DELETE CASCADE, ergProjektHead VARCHAR(255), ergProjektText VARCHAR(255), ergFlukPension BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
 ergFlukBeih BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ergFlukJubi BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, altersVerschiebung INT, VersionGerechnet VARCHAR(30), ergMNTELText VARCHAR(100), ergGRVBBG REAL,
 ergGRVGD REAL, ergGRVRentenwert REAL, mindesVersorgung VARCHAR(250), ergAtzBwf_L TINYINT, ergAtzBwf_E TINYINT, ergAtzAnzZahlungen REAL,
 ergVwJN BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ergVwWert REAL, ehemAktSchonRatierlich VARCHAR(120), ehemAktKZ REAL, RTmodqxaa REAL, RTmodIX REAL, RTmodqxi REAL,
 RTmodqxr REAL, RTmodqxw REAL, RTmodsx REAL, RTmodhx REAL, RTmodyx REAL, RTanzJahrTrend SMALLINT, RTProjektionsEnde SMALLINT,
 RTisModified BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ProjektionsEnde BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, rente45DJ BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ergPrognoseVorStichtag BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ErgZins2 VARCHAR(5), twg2 INT, bwg2 INT,
 beihPrognose BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ergPrognoseTextBeih TEXT, GehaltsTrendFaktor REAL, GehaltsTrendStart SMALLINT, PrognoseFaktor65 REAL, ergAlterVT BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
 ergJubiStart DATETIME, ergWahldatum DATETIME, Rententrend DOUBLE DEFAULT 0, Gehaltstrend DOUBLE DEFAULT 0, erg2005 INT, erg2018 INT,
 ergStichtag18 DATETIME, ergJUB2005 INT, ergJUB2018 INT, ergBH2005 INT, ergBH2018 INT, ergATZ2005 INT, ergATZ2018 INT);
CREATE UNIQUE INDEX IX_PersErg2 ON PersErg2 (persid);

CREATE TABLE PersTW (id INTEGER PRIMARY KEY AUTOINCREMENT, persid INT REFERENCES Person(id) ON DELETE CASCADE, stichtag DATETIME, alteramst REAL, dezalter REAL, twg REAL, bwg REAL, bwa REAL,
 bwah REAL, bwi REAL, bwih REAL, bwh REAL, bwsg REAL, bht REAL, bhv REAL, bhh REAL, atz REAL, twj REAL, atzerfrckstd REAL, atzaufstck REAL,
 atzeinmalaufw REAL, pfaktor REAL, zufTw INT, zufBw INT, isANW BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, Rechenzins REAL, twg2 INT, bwg2 INT, zufATZ INT, zufJub INT,
 zufBeih INT, Rechenzins2 REAL);
CREATE INDEX IX_PersTW ON PersTW (persid);
CREATE TABLE persErgZinsen (id INTEGER PRIMARY KEY AUTOINCREMENT, persId INT REFERENCES Person(id) ON DELETE CASCADE, restlaufzeit INT, zins DOUBLE, jahr INT, twJub DOUBLE, zusage DOUBLE,
 tw92 REAL, faktor INT, dienstJahr TINYINT, Urlaub INT, UrlaubBetrag REAL);
CREATE INDEX IX_persErgZinsen ON persErgZinsen (persId);
CREATE TABLE PersLiq (ID INTEGER PRIMARY KEY AUTOINCREMENT, PersId INT NOT NULL REFERENCES Person(id) ON DELETE CASCADE ON UPDATE CASCADE,
 Stichtag DATETIME NOT NULL, AlterAmSt DOUBLE NOT NULL, LiqAR DOUBLE DEFAULT 0, LiqIR DOUBLE DEFAULT 0, LiqHR DOUBLE DEFAULT 0,
 LiqJub DOUBLE DEFAULT 0, LiqATZ DOUBLE DEFAULT 0);
CREATE TABLE PersErgLiq (ID INTEGER PRIMARY KEY AUTOINCREMENT, PersId INT NOT NULL REFERENCES Person(id) ON DELETE CASCADE ON UPDATE CASCADE,
 Stichtag DATETIME NOT NULL, AlterAmSt DOUBLE NOT NULL, LiqAR DOUBLE DEFAULT 0, LiqIR DOUBLE DEFAULT 0, LiqHR DOUBLE DEFAULT 0,
 LiqJub DOUBLE DEFAULT 0, LiqATZ DOUBLE DEFAULT 0);

CREATE TABLE Prognose (id INTEGER PRIMARY KEY AUTOINCREMENT, Stichtag DATETIME NOT NULL, Wert DOUBLE, betrag REAL, aktive TINYINT, la TINYINT,
 beihilfe BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, gueltig DATETIME, abStichtag BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, versorgungsart VARCHAR(50) DEFAULT '', art VARCHAR(3) DEFAULT '%');

-- Rechengrundlagen: eine Zeile je Bewertungsverfahren (convertToHPR6.createRechengrundlagenAccess);
-- leere Felder nehmen die Vorgaben des Codes
CREATE TABLE Rechengrundlagen (id INTEGER PRIMARY KEY AUTOINCREMENT, Bewertungsverfahren VARCHAR(255), ATZVariante VARCHAR(255), VarianteJubi VARCHAR(255),
 ZinsGrundlage VARCHAR(255), RechnungsZinsVers DOUBLE, RechnungsZins2 VARCHAR(10), RechnungsZinsBH DOUBLE, RechnungsZinsATZ DOUBLE,
 FBegGrundlage VARCHAR(255), FBeginn SMALLINT, JubiRatierlich BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, RechnungsZinsJubi DOUBLE, Rententrend DOUBLE, Gehaltstrend DOUBLE,
 ghTrendJubi BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ghTrendATZ BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, flEndAlter SMALLINT, flukBeih BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, flukJubi BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, FluktuationVariante VARCHAR(255), flWert DOUBLE,
 mntelBeih BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, mntelVerfahren VARCHAR(255), ratierlich BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, degressivesmntel BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, bilmogRatierlich BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0);
INSERT INTO Rechengrundlagen (Bewertungsverfahren, RechnungsZinsVers, RechnungsZinsBH, RechnungsZinsATZ, RechnungsZinsJubi, Rententrend, Gehaltstrend)
 VALUES ('EStG Teilwertverfahren', 6, 6, 5.5, 5.5, 0, 0), ('HGB Teilwertverfahren', 1.9, 1.9, 1.9, 1.9, 2, 2.5),
 ('HGB Anwartschaftsbarwertverfahren', 1.9, 1.9, 1.9, 1.9, 2, 2.5), ('HGB Anwartschaftsbarwertverfahren (PUC)', 1.9, 1.9, 1.9, 1.9, 2, 2.5),
 ('HGB modifiziertes Teilwertverfahren nach Engbroks', 1.9, 1.9, 1.9, 1.9, 2, 2.5),
 ('IFRS (IAS 19) Anwartschaftsbarwertverfahren', 3.4, 3.4, 3.4, 3.4, 2, 2.5);
CREATE TABLE RechengrundlagenAllgemein (id INTEGER PRIMARY KEY AUTOINCREMENT, Altersgenauigkeit VARCHAR(5), AnrSVProzent DOUBLE, AnspGewErstJ VARCHAR(255),
 AnzZahlungen DOUBLE, ATZAbfindung BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, BeihTarif VARCHAR(255), besTab VARCHAR(255), BilMon SMALLINT, BundesLand VARCHAR(255), DomiAnr BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
 DomiZus BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ErmittlungGRV VARCHAR(255), ghTrendBeih BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ghTrendEhAktive BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, HrWert DOUBLE, MindestVersbeachten BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
 RDynZeitpunkt VARCHAR(255), RenteAb VARCHAR(3), RenteAbFWB VARCHAR(3), RentenEinIR BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, Richttafel VARCHAR(255), RUFaktor DOUBLE,
 Stichtag DATETIME, SVAnrechEUR DOUBLE, WaisenEndAlter SMALLINT, rente45DJ BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, Amtszeitregelung BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, Verteilung BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, ghTrendKap BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0,
 ghTrendTechnRentner BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, rente45DJneu VARCHAR(1));
INSERT INTO RechengrundlagenAllgemein (Altersgenauigkeit, AnzZahlungen, BilMon, HrWert, RenteAb, Richttafel, Stichtag, rente45DJ, rente45DJneu)
 VALUES ('vt', 12, 12, 60, '65', 'Demorichttafel', '2024-12-31 00:00:00', 0, 'N');
-- Vorlagen aus HPR5 (nur noch fuer die Umstellung gelesen), leer
CREATE TABLE RGVorlagen (id INTEGER PRIMARY KEY AUTOINCREMENT, Code VARCHAR(50) NOT NULL, Wert VARCHAR(100), Vorlage VARCHAR(50));

CREATE TABLE zinsVektor (id INTEGER PRIMARY KEY AUTOINCREMENT, jahr SMALLINT NOT NULL UNIQUE, wert REAL, wert2 REAL);
CREATE TABLE zinsen (id INTEGER PRIMARY KEY AUTOINCREMENT, restlaufzeit INT, zins DOUBLE);

CREATE TABLE BhTarif (id INTEGER PRIMARY KEY, Name VARCHAR(255), WaM REAL, WaW REAL, IrM REAL, IrW REAL);
CREATE TABLE BhtWerte (id INTEGER PRIMARY KEY AUTOINCREMENT, BhtId INT, RentenEintrittsAlter SMALLINT, tarif_m REAL, tarif_w REAL);
CREATE TABLE BhtAlternativ (ID INTEGER PRIMARY KEY AUTOINCREMENT, Jahr INT, Anzahl INT, Zahlungen DOUBLE, Typ VARCHAR(50) DEFAULT 'Versicherter');

CREATE TABLE ElAkte (id INTEGER PRIMARY KEY AUTOINCREMENT, mid INT, Pfad VARCHAR(200), Datei VARCHAR(200), Inhalt VARCHAR(200), Datum DATETIME, Ersteller VARCHAR(50));
CREATE TABLE EakteReports (id INTEGER PRIMARY KEY AUTOINCREMENT, ReportTitle VARCHAR(255), Beschreibung VARCHAR(255), Individuell BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0);
CREATE TABLE PersonAttachments (id INTEGER PRIMARY KEY AUTOINCREMENT, persId INT REFERENCES Person(id) ON DELETE CASCADE, "key" VARCHAR(255), data TEXT);
CREATE TABLE felder (ID INTEGER PRIMARY KEY AUTOINCREMENT, name VARCHAR(255) NOT NULL, typ VARCHAR(50) NOT NULL, moeglicheWerte TEXT, nullWert BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0);
CREATE TABLE felder_person (ID INTEGER PRIMARY KEY AUTOINCREMENT, persId INT NOT NULL REFERENCES Person(id) ON DELETE CASCADE,
 feldId INT NOT NULL REFERENCES felder(ID), wert TEXT);
CREATE TABLE historie (ID INTEGER PRIMARY KEY AUTOINCREMENT, persId INT NOT NULL REFERENCES Person(id) ON DELETE CASCADE, pos INT NOT NULL, inhalt TEXT);

CREATE TABLE ListViewProperties (id INTEGER PRIMARY KEY AUTOINCREMENT, Tabelle VARCHAR(50), Feld VARCHAR(50), Beschriftung VARCHAR(50),
 Ausrichtung VARCHAR(10), Breite INT, Datentyp VARCHAR(20));
INSERT INTO ListViewProperties (Tabelle, Feld, Beschriftung, Breite) VALUES ('Mandant', 'Mitglied', 'Mitglied', 134),
 ('Mandant', 'MandantName', 'Name', 138), ('Mandant', 'MandantStraße', 'Straße', 141), ('Mandant', 'MandantPLZ', 'PLZ', 135),
 ('Mandant', 'MandantOrt', 'Ort', 220), ('Person', 'PersNr', 'PersNr', 86), ('Person', 'Name', 'Name', 170),
 ('Person', 'Personengruppe', 'Personengruppe', 145), ('Person', 'Bemerkungen', 'Hinweis', 200), ('Person', 'Status', 'Status', 46),
 ('Person', 'Datum', 'Datum', 130), ('Person', 'Fehlertext', 'Fehlertext', 62);
UPDATE ListViewProperties SET Ausrichtung = 'rechts' WHERE Feld IN ('PersNr', 'Datum');
UPDATE ListViewProperties SET Datentyp = 'Datum' WHERE Feld = 'Datum';
INSERT INTO ListViewProperties (Tabelle, Feld, Beschriftung, Datentyp) VALUES ('eAkte', 'Datum', 'Datum', 'Datum');

-- letzte vergebene id je Tabelle (ImportExport.updateSequence)
CREATE TABLE Sequences (id INTEGER PRIMARY KEY AUTOINCREMENT, tabelle VARCHAR(50), lastid INT);
INSERT INTO Sequences (tabelle, lastid) VALUES ('Person', 2);
CREATE TABLE Sperren (id INTEGER PRIMARY KEY AUTOINCREMENT, Mitglied VARCHAR(50), PersNr VARCHAR(50), Datum DATETIME, Anwender VARCHAR(50));
CREATE TABLE Benutzer (id INTEGER PRIMARY KEY AUTOINCREMENT, Datum DATETIME, Lizenz VARCHAR(200));
-- Kennwoerter und Rechte der Benutzerverwaltung (kn = Name, kk = Kennwort; 'hpruniv' ist das Datenbankkennwort)
CREATE TABLE ktab (id INTEGER PRIMARY KEY AUTOINCREMENT, kn VARCHAR(50), kk VARCHAR(50), admin BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, rechnen BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, verwaltung BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0);

CREATE TABLE IESchemas (id INTEGER PRIMARY KEY AUTOINCREMENT, schName VARCHAR(255), schSQL TEXT, schTextdatei TEXT, schTrenn VARCHAR(5), schFields TEXT,
 schPersAnlegen BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0);
CREATE TABLE schema_conv (ID INTEGER PRIMARY KEY AUTOINCREMENT, name TEXT, nummer INT NOT NULL, import_field TEXT);

-- Felder fuer Import/Export und Massenaenderungen; dieselbe Liste steht in hpr5system.mdb. Die Universalschnittstelle
-- hakt beim Einlesen je Name der Kopfzeile das erste Feld dieses Namens an (ImpExp.ReadFileFields) und schreibt nur
-- Personenfelder zurueck: Mandantenfelder, deren Name auch Person, PersDyn oder PersErg2 hat, stehen deshalb hinter diesen.
CREATE TABLE FldInfo (id INTEGER PRIMARY KEY AUTOINCREMENT, lfdnr INT, FldName VARCHAR(50), FldDescription VARCHAR(255), TableName VARCHAR(50),
 FldExcluded BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0, DatenTyp VARCHAR(20));
INSERT INTO FldInfo (FldName, FldDescription, TableName, FldExcluded, DatenTyp)
 SELECT c.name, c.name, t.name, -(c.name IN ('id', 'MID', 'PersId', 'persid', 'AendDatum', 'SQLBestand')),
  CASE WHEN c.type = 'BIT' THEN 'Boolean' WHEN c.type IN ('INT', 'SMALLINT', 'TINYINT') THEN 'Integer'
   WHEN c.type IN ('REAL', 'DOUBLE') THEN 'Single' WHEN c.type = 'DATETIME' THEN 'Date' ELSE '' END
 FROM (SELECT 1 AS n, 'Mandant' AS name UNION ALL SELECT 2, 'Person' UNION ALL SELECT 3, 'PersDyn' UNION ALL SELECT 4, 'PersErg2') t,
  pragma_table_info(t.name) c
 ORDER BY t.n = 1 AND lower(c.name) IN (SELECT lower(p.name) FROM pragma_table_info('Person') p UNION SELECT lower(d.name)
  FROM pragma_table_info('PersDyn') d UNION SELECT lower(e.name) FROM pragma_table_info('PersErg2') e), t.n, c.cid;
INSERT INTO FldInfo (FldName, FldDescription, TableName, FldExcluded, DatenTyp) VALUES ('jubilaeum', 'Jubiläum', 'PersJub', 0, ''),
 ('vektoren', 'Vektoren', 'PersVek', 0, ''), ('Teilzeit', 'Teilzeit', 'PersTZ', 0, '');
UPDATE FldInfo SET lfdnr = id;
UPDATE FldInfo SET FldDescription = (SELECT value ->> 1 FROM json_each('[["Orgeinheit","Organisationseinheit"],["MandantName","Name Mandant"],
 ["MandantStrasse","Strasse Mandant"],["MandantPLZ","PLZ Mandant"],["MandantOrt","Ort Mandant"],["BilMon","Bilanzmonat"],["RenteAb","Rente ab"],
 ["WaisenEndAlter","Endalter für Waisenbezüge"],["ZinsGrundLage","Zinsgrundlage"],["RechnungsZins","Rechnungszins für Versorgung"],
 ["RechnungsZinsBH","Rechnungszins für Beihilfe"],["RechnungsZinsATZ","Rechnungszins für ATZ"],["AnrSVProzent","Rechnungsfaktor GRV"],
 ["AnzZahlungen","Anzahl Zahlungen p.a."],["HrWert","Hinterbliebenen Versorgungssatz"],["textnr","Textnr"],["finBeg","Finanzierungsbeginn"]]')
 WHERE value ->> 0 = FldName) WHERE TableName = 'Mandant' AND FldName IN ('Orgeinheit', 'MandantName', 'MandantStrasse', 'MandantPLZ',
 'MandantOrt', 'BilMon', 'RenteAb', 'WaisenEndAlter', 'ZinsGrundLage', 'RechnungsZins', 'RechnungsZinsBH', 'RechnungsZinsATZ', 'AnrSVProzent',
 'AnzZahlungen', 'HrWert', 'textnr', 'finBeg');
UPDATE FldInfo SET FldDescription = CASE FldName WHEN 'RenteBis' THEN 'Rente bis Alter' WHEN 'ATZBerArt' THEN 'ATZ Berechnungsvariante'
 WHEN 'JubiStart' THEN 'Startdatum Jubiläum' WHEN 'Wahldatum' THEN 'Wahldatum Beamter auf Zeit' WHEN 'BeamterAufZeit' THEN 'Beamter auf Zeit'
 WHEN 'altersgeld' THEN 'Altersgeld' WHEN 'SockelBetragPROZ' THEN 'Prozentualer Sockelbetrag' END
 WHERE FldName IN ('RenteBis', 'ATZBerArt', 'JubiStart', 'Wahldatum', 'BeamterAufZeit', 'altersgeld', 'SockelBetragPROZ');

-- eingebaute Import/Export-Schemata (ImportExport.updateDatabase/updateSchemas1)
CREATE TABLE impExpSchema (ID INTEGER PRIMARY KEY AUTOINCREMENT, name VARCHAR(255) NOT NULL, separator VARCHAR(5) NOT NULL, pfad TEXT, logDatei TEXT,
 sqlAbfrage TEXT, personenAnlegen INT, loeschlogik VARCHAR(50), versorgungsart TEXT, personengruppe TEXT, eingebaut INT);
CREATE TABLE schema_field (ID INTEGER PRIMARY KEY AUTOINCREMENT, schema INT NOT NULL REFERENCES impExpSchema(ID), defaultValue TEXT,
 feldWerteIgnorieren INT, field INT NOT NULL REFERENCES FldInfo(id), Alias VARCHAR(255) DEFAULT '');
INSERT INTO impExpSchema (name, separator, pfad, logDatei, personenAnlegen, versorgungsart, eingebaut) VALUES
 ('Mandant', ';', '', '', -1, '', -1), ('ATZ Angestellte', ';', '', '', -1, '', -1), ('Kapitalzusage', ';', '', '', -1, 'Kapitalzusage', -1),
 ('Jubiläum', ';', '', '', -1, '', -1), ('Dynamik', ';', '', '', -1, 'Dynamik', -1), ('Beamtenrecht', ';', '', '', -1, 'Beamtenversorgung', -1);
CREATE TEMP TABLE sf (s VARCHAR(50), f VARCHAR(100));
INSERT INTO sf SELECT name, 'Mandant.' || value FROM impExpSchema,
 json_each('["Mitglied","Orgeinheit","MandantName","MandantStrasse","MandantPLZ","MandantOrt"]');
INSERT INTO sf SELECT 'Mandant', 'Mandant.' || value FROM json_each('["BilMon","Bundesland","RenteAb","WaisenEndAlter","ZinsGrundLage",
 "RechnungsZins","RechnungsZinsBH","RechnungsZinsATZ","AnrSVProzent","AnzZahlungen","HrWert","textnr","finBeg"]');
INSERT INTO sf SELECT name, 'Person.' || value FROM impExpSchema, json_each('["PersNr","GebDat","Geschlecht","Name","Versorgungsart",
 "Personengruppe","RenteAb"]') WHERE name <> 'Mandant';
INSERT INTO sf SELECT name, 'Mandant.BilMon' FROM impExpSchema WHERE name IN ('Kapitalzusage', 'Jubiläum', 'Dynamik', 'Beamtenrecht');
INSERT INTO sf SELECT name, 'Person.' || value FROM impExpSchema, json_each('["ZusatzInfo1","ZusatzInfo2","DatumErstZugang","DatumZusage"]')
 WHERE name IN ('Kapitalzusage', 'Jubiläum', 'Dynamik', 'Beamtenrecht');
INSERT INTO sf SELECT name, value FROM impExpSchema, json_each('["Person.DatumAbgang","PersDyn.ArWert","PersDyn.IrWert","PersDyn.HrWert",
 "Person.Beteiligung","Mandant.Bundesland","Person.ZinsVorsorge","PersDyn.ArJN","PersDyn.IrJN","PersDyn.HrJN"]')
 WHERE name IN ('Kapitalzusage', 'Dynamik', 'Beamtenrecht');
INSERT INTO sf SELECT name, value FROM impExpSchema, json_each('["PersDyn.ArNurAktiver","Person.FinBeg","PersDyn.ArAnwDynArt",
 "PersDyn.IrAnwDynArt","PersDyn.HrAnwDynArt","PersDyn.IrWertArt","PersDyn.HrWertArt"]') WHERE name IN ('Kapitalzusage', 'Dynamik');
INSERT INTO sf SELECT name, value FROM impExpSchema, json_each('["Person.VertragsDatum","Person.BeginnArbeitsphase",
 "Person.BeginnFreistellungsPhase","Person.BruttoTeilzeitGehalt","Person.SVBeitraege","Person.AufstockungsBetrag",
 "Person.ZusatzbeitragGRV","Person.EinmalAufwand","Person.ATZBerArt","Person.ZinsATZ","Person.ATZRentenEintritt","Person.ATZJN"]')
 WHERE name IN ('ATZ Angestellte', 'Beamtenrecht') AND NOT (name = 'Beamtenrecht' AND value = 'Person.VertragsDatum');
INSERT INTO sf SELECT name, value FROM impExpSchema, json_each('["PersJub.jubilaeum","Person.JubiStart"]') WHERE name = 'Jubiläum';
INSERT INTO sf SELECT 'Dynamik', value FROM json_each('["PersDyn.ArhWert","PersDyn.IrhWert","PersDyn.StgWert","Person.GebDatPartner",
 "PersDyn.ArRenDynProz","PersDyn.IrAbgekuerzt","Person.AnzZahlungen","Person.RenteBis","Person.BeihilfeVJN","Person.BeihilfePJN",
 "PersDyn.ArhAnwDynArt","PersDyn.IrhAnwDynArt","PersDyn.StgAnwDynArt","PersDyn.ArhWertArt","PersDyn.IrhWertArt","PersDyn.StgWertArt",
 "PersDyn.ArhJN","PersDyn.IrhJN","PersDyn.StgJN","PersDyn.ArStg","PersDyn.ArStgJN","PersDyn.ArStgWertArt","PersDyn.IrStg",
 "PersDyn.IrStgJN","PersDyn.IrStgWertArt","Person.altersgeld"]');
INSERT INTO sf SELECT 'Beamtenrecht', value FROM json_each('["Person.Laufbahn","Person.Besoldungsgruppe","Person.Familienzuschlag",
 "Person.Zulage","Person.RgfGehaltErrechnen","Person.RgfGehaltEingabe","Person.AnrSVJahre","Person.AnrSVProzent","Person.DatumAnrBeg",
 "PersTZ.Teilzeit","Person.Kuerzfaktor","Person.AnzZahlungen","Person.BeihilfeVJN","Person.BeihilfePJN","Mandant.WaisenEndAlter",
 "PersJub.jubilaeum","Person.atzAnzZahlungen","Person.BeihilfeVBetrag","Person.BeihilfePBetrag","Person.Wahldatum",
 "Person.KuerzErrechnen","PersDyn.IrWertArt","PersDyn.HrWertArt","Person.VertragsDatum","PersDyn.StgJN","PersDyn.StgWert",
 "PersDyn.StgWertArt","Person.BeamterAufZeit"]');
INSERT INTO schema_field (schema, field) SELECT DISTINCT s.ID, f.id FROM sf JOIN impExpSchema s ON s.name = sf.s
 JOIN FldInfo f ON f.TableName || '.' || f.FldName = sf.f ORDER BY s.ID, sf.rowid;
DROP TABLE sf;

-- Beispieldaten: ein Mandant, ein Aktiver mit Alters-, Invaliden- und Hinterbliebenenrente, eine Rentnerin
INSERT INTO Mandant (id, Mitglied, MandantName, MandantStrasse, MandantPLZ, MandantOrt, Bundesland, BilMon, RenteAb, ZinsGrundLage,
 RechnungsZins, RechnungsZinsATZ, RechnungsZinsBH, AnzZahlungen, HrWert, bewertungsverfahren)
 VALUES (1, '1', 'Beispiel GmbH', 'Musterweg 1', '10115', 'Berlin', 'Bund', 12, '65', 'EStG', 6, 5.5, 5.5, 12, 60, 'EStG Teilwertverfahren');
INSERT INTO Person (id, MID, PersNr, Name, GebDat, Geschlecht, Versorgungsart, Personengruppe, DatumErstZugang, DatumZusage, RenteAb,
 AnzZahlungen, KuerzErrechnen, RgfGehaltErrechnen, AbgangAusBv, BeihilfeVJN, BeihilfePJN, ATZJN, altersgeld, BeamterAufZeit)
 VALUES (1, 1, '1001', 'Muster, Max', '1970-03-15 00:00:00', 'männlich', 'Dynamik', 'Aktive(r)', '1995-04-01 00:00:00', '1995-04-01 00:00:00', '65', 12, 0, 0, 0, 0, 0, 0, 0, 0),
 (2, 1, '1002', 'Beispiel, Erika', '1955-08-20 00:00:00', 'weiblich', 'Dynamik', 'Rentner(in)', '1980-01-01 00:00:00', '1980-01-01 00:00:00', '65', 12, 0, 0, 0, 0, 0, 0, 0, 0);
INSERT INTO PersDyn (PersId, ArJN, ArWert, IrJN, IrWert, IrWertArt, HrJN, HrWert, HrWertArt, ArhJN, IrhJN, StgJN, ArNurAktiver, IrAbgekuerzt, VwJN)
 VALUES (1, -1, 500, -1, 500, 'EUR', -1, 60, '%', 0, 0, 0, 0, 0, 0), (2, -1, 800, 0, 0, 'EUR', -1, 60, '%', 0, 0, 0, 0, 0, 0);
