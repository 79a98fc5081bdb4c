-- HPRSQLServer.sql: Datendefinition einer neuen HPR-Datenbank auf dem SQL Server. sqlServer.doNewDatabase
-- sendet jeden Block bis zur Zeile GO als eigenen Stapel; die Zeilen nach dem letzten GO sendet es nicht.
-- Die Tabellen sind die des Access-Bestandes (Daten/bestand.sql, Release 158), dazu die Spalte SQLBestand
-- der Tabellen, die je Bestand gelten, die Tabelle SQLBestand (Bestaende mit Stichtag, frmSQLBestand),
-- Sequences mit der Prozedur x_nextval (naechste id fuer Person und BhTarif, clsConn.GetNextSeq) und die
-- Datensatzsperren x_locks mit x_getLocks und x_removeLock (clsConn.AlreadyLocked/RemoveLock). Die
-- Vorgabezeilen kopiert checkSQLDatabase aus dem Bestand fuer die Vorgaben (My.Settings.defaultNewSQLDB).
GO
CREATE TABLE Properties (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Release int, Datum datetime, Bemerkung varchar(255))
GO
CREATE TABLE syspar (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Code varchar(255), Wert varchar(255), SQLBestand int NULL)
GO
CREATE TABLE vektoren (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Mitglied varchar(50), PersNr varchar(50))
GO
CREATE TABLE Mandant (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Mitglied varchar(50), MandantName varchar(255), MandantStrasse varchar(50),
 MandantPLZ varchar(10), MandantOrt varchar(50), Orgeinheit varchar(50), Bundesland varchar(50), BilMon smallint, RenteAb varchar(10),
 WaisenEndAlter smallint, ZinsGrundLage varchar(50), RechnungsZins real, RechnungsZinsATZ real, RechnungsZinsBH real, AnrSVProzent real,
 AnzZahlungen real, HrWert real, textnr int, Hinweis text, Ansicht text, isPlanungsMandant bit, finBeg varchar(20),
 bewertungsverfahren varchar(100), archiviert bit NOT NULL DEFAULT 0, versorgungsart varchar(50) DEFAULT '',
 personengruppe varchar(50) DEFAULT '', SQLBestand int NULL, CONSTRAINT IX_Mandant UNIQUE (Mitglied, SQLBestand))
GO
CREATE TABLE Person (id int NOT NULL PRIMARY KEY, MID int, PersNr varchar(50), Name varchar(255), GebDat datetime, Geschlecht varchar(10),
 GebDatPartner datetime, Versorgungsart varchar(50), Personengruppe varchar(50), Status varchar(50), Fehlertext text, Datum datetime,
 AendDatum datetime, DatumErstZugang datetime, DatumZusage datetime, DatumAbgang datetime, DatumAnrBeg datetime, VertragsDatum datetime,
 RenteAb varchar(10), RenteBis real, FinBeg varchar(20), AnzZahlungen real, AnrSVJahre smallint, AnrSVProzent real, Kuerzfaktor real,
 KuerzErrechnen bit, RgfGehaltEingabe real, RgfGehaltErrechnen bit, Laufbahn varchar(50), Besoldungsgruppe varchar(20),
 Familienzuschlag varchar(50), Zulage varchar(40), AbgangAusBv bit, BeihilfeVJN bit, BeihilfePJN bit, BeihilfeVBetrag real,
 BeihilfePBetrag real, Bemerkungen text, ZusatzInfo1 varchar(255), ZusatzInfo2 varchar(255), ATZJN bit, BeginnArbeitsphase datetime,
 BeginnFreistellungsPhase datetime, BruttoTeilzeitGehalt real, SVBeitraege real, AufstockungsBetrag real, ZusatzbeitragGRV real,
 EinmalAufwand real, ATZBerArt varchar(5), EndeAmtszeit datetime, ATZRentenEintritt datetime, Beteiligung real, ZinsVorsorge real,
 ZinsATZ real, zinsVorsLeistung real, bruttoGehaltEinmal real, atzAnzZahlungen real, altersgeld bit, BeamterAufZeit bit,
 JubiStart datetime, Wahldatum datetime, GGF bit NOT NULL DEFAULT 0, lastSent datetime, lastReceived datetime,
 apiStatus varchar(50) DEFAULT '', apiRG text DEFAULT '', CONSTRAINT conuni UNIQUE (MID, PersNr))
GO
CREATE TABLE PersDyn (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, PersId int,
 ArJN bit, ArWert real, ArRenDynProz real, ArAnwDynArt varchar(30), ArAnwDynBetrag real, ArDynWartezeit smallint, ArWartezeit smallint, ArBegrArt varchar(30), ArBegrWert real,
 ArhJN bit, ArhWert real, ArhWertArt varchar(3), ArhRenDynProz real, ArhAnwDynArt varchar(30), ArhAnwDynBetrag real, ArhDynWartezeit smallint, ArhWartezeit smallint, ArhBegrArt varchar(30), ArhBegrWert real,
 IrJN bit, IrWert real, IrWertArt varchar(3), IrRenDynProz real, IrAnwDynArt varchar(30), IrAnwDynBetrag real, IrDynWartezeit smallint, IrWartezeit smallint, IrBegrArt varchar(30), IrBegrWert real,
 IrhJN bit, IrhWert real, IrhWertArt varchar(3), IrhRenDynProz real, IrhAnwDynArt varchar(30), IrhAnwDynBetrag real, IrhDynWartezeit smallint, IrhWartezeit smallint, IrhBegrArt varchar(30), IrhBegrWert real,
 HrJN bit, HrWert real, HrWertArt varchar(3), HrRenDynProz real, HrAnwDynArt varchar(30), HrAnwDynBetrag real, HrDynWartezeit smallint, HrWartezeit smallint, HrBegrArt varchar(30), HrBegrWert real,
 StgJN bit, StgWert real, StgWertArt varchar(3), StgRenDynProz real, StgAnwDynArt varchar(30), StgAnwDynBetrag real, StgDynWartezeit smallint, StgWartezeit smallint, StgBegrArt varchar(30), StgBegrWert real,
 ArNurAktiver bit, IrAbgekuerzt bit, ArStartDatum datetime, ArhStartDatum datetime, IrStartDatum datetime, IrhStartDatum datetime,
 HrStartDatum datetime, StgStartDatum datetime, VwJN bit, VwWert real, SockelBetragPROZ real,
 ArStg real, ArStgJN bit, ArStgWertArt varchar(3), IrStg real, IrStgJN bit, IrStgWertArt varchar(3),
 ArStgAnwDynArt varchar(30), ArStgAnwDynBetrag real, ArStgBegrArt varchar(30), ArStgBegrWert real, ArStgWartezeit smallint, ArStgStartDatum datetime,
 IrStgAnwDynArt varchar(30), IrStgAnwDynBetrag real, IrStgBegrArt varchar(30), IrStgBegrWert real, IrStgWartezeit smallint, IrStgStartDatum datetime,
 ArStgDynWartezeit smallint, IrStgDynWartezeit smallint)
GO
CREATE TABLE PersVek (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, PersId int, VektorArt varchar(10), Jahr smallint, Wert real, Datum datetime)
GO
CREATE TABLE PersTZ (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, PersId int, Jahr smallint, Faktor real)
GO
CREATE TABLE PersJub (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, PersId int NOT NULL, Jahr int, Betrag real, Zins real, Urlaub int)
GO
CREATE TABLE PersjubAllgemein (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Jahr smallint, Betrag real, Zins real, Urlaub int, SQLBestand int NULL)
GO
CREATE TABLE PersAnrGRV (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, PersId int NOT NULL, EPx real, ZFx real, monGRV real, Gehalt real, Vektor real, bt real,
 ergGRVRentenwert real, ergGRVBBG real, ergGRVGD real, x smallint, meldung varchar(250), zusagewert real)
GO
CREATE TABLE PersErg (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, PersId int, ErgStichtag datetime, ErgRichttafel varchar(50), ErgRenteAb varchar(10),
 ErgRenteBis real, ErgAlterStichtag real, ErgAlterFinBeg real, ErgFinBeg varchar(20), ErgBilanzmonat smallint, ErgZinsGrundlage varchar(50),
 ErgZinsVorsorge real, ErgZinsBeihilfe real, ErgZinsATZ real, ErgDynZeitpunkt varchar(50), ErgAnzZahlungen real, ErgAnrSVJahre smallint,
 ErgAnrSVProzent real, ErgKuerzfaktor real, ErgRgfGehalt real, ErgJahresgehalt real, ErgVersorgungssatz real, ErgHrWertBeamte real,
 ErgTeilwertVorsorge real, ErgTeilwertVorsorgeFJ real, ErgBarwertVorsorge real, ErgKoPraemieVorsorge real, ErgUnverfallbar real,
 ErgUnverfallbarGrund varchar(255), ErgTeilwertBeihilfe real, ErgTeilwertBeihilfeFJ real, ErgBarwertBeihilfe real,
 ErgKoPraemieBeihilfe real, ErgBeihilfeVBetrag real, ErgBeihilfePBetrag real, ErgBeihilfeVHerkunft varchar(50),
 ErgBeihilfePHerkunft varchar(50), ErgBarwertATZ real, ErgBarwertATZFJ real, ErgBundesland varchar(255), ErgTeilwertJub real,
 ErgTeilwertJubFJ real, ErgATZRentenEintritt datetime, ErgBarwertATZErfRckStd real, ErgBarwertATZAufStck real,
 ErgBarwertATZEinmalAufw real, ErgJubBerArt varchar(100), ErgATZBerArt varchar(50), berechnungsvariante varchar(40), ErgTZfaktor real,
 ErgZinsJub real, ErgArNurAktiver bit, mitPrognose bit, jubiMitGD bit, ErgIsEStG bit, ErgBilMoGRatierlich bit, ErgDegrMntel bit,
 ATZPrognose bit, JubiPrognose bit, ATZMitGD bit, beihMitGD bit, ergFluktuation bit, ergFluktAbweichung real, mntelBH bit,
 trendMitDynamik bit, jubiRatierlich bit, ErgAnrGRVVerfahren char(36), mitPrognoseAbFJ datetime, ATZPrognoseAbFJ datetime,
 JubiPrognoseAbFJ datetime, ATZAbfindungInRente bit, ghTrendKap bit, ergFlukBegAlter int, ergFlukEndAlter int,
 ErgAnspGewErstJ varchar(10), modifiziert bit, ergPrognoseText text)
GO
CREATE UNIQUE INDEX IX_PersErg ON PersErg (PersId)
GO
CREATE TABLE PersErg2 (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, persid int, ergProjektHead varchar(255), ergProjektText varchar(255), ergFlukPension bit,
 ergFlukBeih bit, ergFlukJubi bit, altersVerschiebung int, VersionGerechnet varchar(30), ergMNTELText varchar(100), ergGRVBBG real,
 ergGRVGD real, ergGRVRentenwert real, mindesVersorgung varchar(250), ergAtzBwf_L tinyint, ergAtzBwf_E tinyint, ergAtzAnzZahlungen real,
 ergVwJN bit, ergVwWert real, ehemAktSchonRatierlich varchar(120), ehemAktKZ real, RTmodqxaa real, RTmodIX real, RTmodqxi real,
 RTmodqxr real, RTmodqxw real, RTmodsx real, RTmodhx real, RTmodyx real, RTanzJahrTrend smallint, RTProjektionsEnde smallint,
 RTisModified bit, ProjektionsEnde bit, rente45DJ bit, ergPrognoseVorStichtag bit, ErgZins2 varchar(5), twg2 int, bwg2 int,
 beihPrognose bit, ergPrognoseTextBeih text, GehaltsTrendFaktor real, GehaltsTrendStart smallint, PrognoseFaktor65 real, ergAlterVT bit,
 ergJubiStart datetime, ergWahldatum datetime, Rententrend float DEFAULT 0, Gehaltstrend float DEFAULT 0, erg2005 int, erg2018 int,
 ergStichtag18 datetime, ergJUB2005 int, ergJUB2018 int, ergBH2005 int, ergBH2018 int, ergATZ2005 int, ergATZ2018 int)
GO
CREATE UNIQUE INDEX IX_PersErg2 ON PersErg2 (persid)
GO
CREATE TABLE PersTW (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, persid int, stichtag datetime, alteramst real, dezalter real, twg real, bwg real, bwa real,
 bwah real, bwi real, bwih real, bwh real, bwsg real, bht real, bhv real, bhh real, atz real, twj real, atzerfrckstd real, atzaufstck real,
 atzeinmalaufw real, pfaktor real, zufTw int, zufBw int, isANW bit, Rechenzins real, twg2 int, bwg2 int, zufATZ int, zufJub int,
 zufBeih int, Rechenzins2 real)
GO
CREATE INDEX IX_PersTW ON PersTW (persid)
GO
CREATE TABLE persErgZinsen (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, persId int, restlaufzeit int, zins float, jahr int, twJub float, zusage float,
 tw92 real, faktor int, dienstJahr tinyint, Urlaub int, UrlaubBetrag real)
GO
CREATE INDEX IX_persErgZinsen ON persErgZinsen (persId)
GO
CREATE TABLE PersLiq (ID int IDENTITY(1,1) NOT NULL PRIMARY KEY, PersId int NOT NULL REFERENCES Person(id) ON DELETE CASCADE ON UPDATE CASCADE,
 Stichtag datetime NOT NULL, AlterAmSt float NOT NULL, LiqAR float DEFAULT 0, LiqIR float DEFAULT 0, LiqHR float DEFAULT 0,
 LiqJub float DEFAULT 0, LiqATZ float DEFAULT 0)
GO
CREATE TABLE PersErgLiq (ID int IDENTITY(1,1) NOT NULL PRIMARY KEY, PersId int NOT NULL REFERENCES Person(id) ON DELETE CASCADE ON UPDATE CASCADE,
 Stichtag datetime NOT NULL, AlterAmSt float NOT NULL, LiqAR float DEFAULT 0, LiqIR float DEFAULT 0, LiqHR float DEFAULT 0,
 LiqJub float DEFAULT 0, LiqATZ float DEFAULT 0)
GO
CREATE TABLE Prognose (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Stichtag datetime NOT NULL, Wert float, betrag real, aktive tinyint, la tinyint,
 beihilfe bit, gueltig datetime, abStichtag bit, versorgungsart varchar(50) DEFAULT '', art varchar(3) DEFAULT '%', SQLBestand int NULL)
GO
CREATE TABLE Rechengrundlagen (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Bewertungsverfahren varchar(255), ATZVariante varchar(255), VarianteJubi varchar(255),
 ZinsGrundlage varchar(255), RechnungsZinsVers float, RechnungsZins2 varchar(10), RechnungsZinsBH float, RechnungsZinsATZ float,
 FBegGrundlage varchar(255), FBeginn smallint, JubiRatierlich bit, RechnungsZinsJubi float, Rententrend float, Gehaltstrend float,
 ghTrendJubi bit, ghTrendATZ bit, flEndAlter smallint, flukBeih bit, flukJubi bit, FluktuationVariante varchar(255), flWert float,
 mntelBeih bit, mntelVerfahren varchar(255), ratierlich bit, degressivesmntel bit, bilmogRatierlich bit, SQLBestand int NULL)
GO
CREATE TABLE RechengrundlagenAllgemein (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Altersgenauigkeit varchar(5), AnrSVProzent float, AnspGewErstJ varchar(255),
 AnzZahlungen float, ATZAbfindung bit, BeihTarif varchar(255), besTab varchar(255), BilMon smallint, BundesLand varchar(255), DomiAnr bit,
 DomiZus bit, ErmittlungGRV varchar(255), ghTrendBeih bit, ghTrendEhAktive bit, HrWert float, MindestVersbeachten bit,
 RDynZeitpunkt varchar(255), RenteAb varchar(3), RenteAbFWB varchar(3), RentenEinIR bit, Richttafel varchar(255), RUFaktor float,
 Stichtag datetime, SVAnrechEUR float, WaisenEndAlter smallint, rente45DJ bit, Amtszeitregelung bit, Verteilung bit, ghTrendKap bit,
 ghTrendTechnRentner bit DEFAULT 0, rente45DJneu varchar(1), SQLBestand int NULL)
GO
CREATE TABLE RGVorlagen (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Code varchar(50) NOT NULL, Wert varchar(100), Vorlage varchar(50), SQLBestand int NULL)
GO
CREATE TABLE zinsVektor (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, jahr smallint NOT NULL, wert real, wert2 real, SQLBestand int NULL,
 CONSTRAINT IX_zinsVektor UNIQUE (jahr, SQLBestand))
GO
CREATE TABLE zinsen (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, restlaufzeit int, zins float)
GO
CREATE TABLE BhTarif (id int NOT NULL PRIMARY KEY, Name varchar(255), WaM real, WaW real, IrM real, IrW real, SQLBestand int NULL)
GO
CREATE TABLE BhtWerte (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, BhtId int, RentenEintrittsAlter smallint, tarif_m real, tarif_w real)
GO
CREATE TABLE BhtAlternativ (ID int IDENTITY(1,1) NOT NULL PRIMARY KEY, Jahr int, Anzahl int, Zahlungen float, Typ varchar(50) DEFAULT 'Versicherter')
GO
CREATE TABLE ElAkte (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, mid int, Pfad varchar(200), Datei varchar(200), Inhalt varchar(200), Datum datetime, Ersteller varchar(50), SQLBestand int NULL)
GO
CREATE TABLE EakteReports (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, ReportTitle varchar(255), Beschreibung varchar(255), Individuell bit)
GO
CREATE TABLE PersonAttachments (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, persId int, [key] varchar(255), data text)
GO
CREATE TABLE felder (ID int IDENTITY(1,1) NOT NULL PRIMARY KEY, name varchar(255) NOT NULL, typ varchar(50) NOT NULL, moeglicheWerte text, nullWert bit)
GO
CREATE TABLE felder_person (ID int IDENTITY(1,1) NOT NULL PRIMARY KEY, persId int NOT NULL REFERENCES Person(id) ON DELETE CASCADE,
 feldId int NOT NULL REFERENCES felder(ID), wert text)
GO
CREATE TABLE historie (ID int IDENTITY(1,1) NOT NULL PRIMARY KEY, persId int NOT NULL REFERENCES Person(id) ON DELETE CASCADE, pos int NOT NULL, inhalt text)
GO
CREATE TABLE ListViewProperties (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Tabelle varchar(50), Feld varchar(50), Beschriftung varchar(50),
 Ausrichtung varchar(10), Breite int, Datentyp varchar(20))
GO
CREATE TABLE Sequences (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, tabelle varchar(50), lastid int)
GO
CREATE TABLE Sperren (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Mitglied varchar(50), PersNr varchar(50), Datum datetime, Anwender varchar(50))
GO
CREATE TABLE Benutzer (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Datum datetime, Lizenz varchar(200))
GO
CREATE TABLE ktab (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, kn varchar(50), kk varchar(50), admin bit, rechnen bit, verwaltung bit)
GO
CREATE TABLE IESchemas (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, schName varchar(255), schSQL text, schTextdatei text, schTrenn varchar(5), schFields text,
 schPersAnlegen bit)
GO
CREATE TABLE schema_conv (ID int IDENTITY(1,1) NOT NULL PRIMARY KEY, name text, nummer int NOT NULL, import_field text)
GO
CREATE TABLE FldInfo (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, lfdnr int, FldName varchar(50), FldDescription varchar(255), TableName varchar(50),
 FldExcluded bit, DatenTyp varchar(20))
GO
CREATE TABLE impExpSchema (ID int IDENTITY(1,1) NOT NULL PRIMARY KEY, name varchar(255) NOT NULL, separator varchar(5) NOT NULL, pfad text, logDatei text,
 sqlAbfrage text, personenAnlegen int, loeschlogik varchar(50), versorgungsart text, personengruppe text, eingebaut int)
GO
CREATE TABLE schema_field (ID int IDENTITY(1,1) NOT NULL PRIMARY KEY, [schema] int NOT NULL REFERENCES impExpSchema(ID), defaultValue text,
 feldWerteIgnorieren int, field int NOT NULL REFERENCES FldInfo(id), Alias varchar(255) DEFAULT '')
GO
CREATE TABLE SQLBestand (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, Bestand varchar(255) NOT NULL, Stichtag datetime NOT NULL,
 StichtagText varchar(20) NOT NULL)
GO
CREATE TABLE x_locks (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, tabelle varchar(50) NOT NULL, zeile bigint NOT NULL,
 anwender varchar(128), datum datetime)
GO
CREATE PROCEDURE x_nextval @sequence nvarchar(50), @sequence_id bigint OUTPUT
AS
BEGIN
 SET NOCOUNT ON;
 INSERT INTO Sequences (tabelle, lastid) SELECT @sequence, 0 WHERE NOT EXISTS (SELECT * FROM Sequences WHERE tabelle = @sequence);
 UPDATE Sequences SET lastid = lastid + 1 WHERE tabelle = @sequence;
 SELECT @sequence_id = lastid FROM Sequences WHERE tabelle = @sequence;
END
GO
CREATE PROCEDURE x_getLocks @table nvarchar(50), @row bigint
AS
SELECT COUNT(*) FROM x_locks WHERE tabelle = @table AND zeile = @row
GO
CREATE PROCEDURE x_removeLock @table nvarchar(50), @row bigint
AS
BEGIN
 DELETE FROM x_locks WHERE tabelle = @table AND zeile = @row;
 SELECT @@ROWCOUNT;
END
GO
