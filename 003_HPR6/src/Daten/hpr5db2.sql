-- Daten\hpr5db2.accdb: individuelle Richttafeln (hpr5db2Conn). Der Build macht daraus die SQLite-Datei
-- Daten\hpr5db2.accdb. Richttafeln listet die Tafeln, die der Anwender anlegt; jede liegt als eigene
-- Tabelle mit den Spalten von Muster vor (frmSterbetafeln: SELECT Muster.* INTO [Name] FROM Muster).
-- Muster ist die leere Vorlage: Alter (Jahr) 0..120, alle Werte 0; die Spalten folgen dem
-- Eingabegitter (x = Mann, y = Frau), id steht zuletzt, weil das Gitter die letzte Spalte nicht schreibt.

CREATE TABLE Properties (id INTEGER PRIMARY KEY, Release INT, Datum DATETIME, Bemerkung VARCHAR(255));
INSERT INTO Properties (Release, Datum, Bemerkung) VALUES (158, '2024-12-31 00:00:00', 'individuelle Richttafeln');

CREATE TABLE Richttafeln (id INTEGER PRIMARY KEY, Name VARCHAR(255));

CREATE TABLE Muster (Jahr INT, qxaa DOUBLE, ix DOUBLE, qxi DOUBLE, qxg DOUBLE, qxr DOUBLE, yx DOUBLE, hx DOUBLE, qxw DOUBLE,
 qyaa DOUBLE, iy DOUBLE, qyi DOUBLE, qyg DOUBLE, qyr DOUBLE, xy DOUBLE, hy DOUBLE, qyw DOUBLE, qz DOUBLE, id INTEGER PRIMARY KEY);
WITH RECURSIVE a(x) AS (SELECT 0 UNION ALL SELECT x + 1 FROM a WHERE x < 120)
INSERT INTO Muster (Jahr, qxaa, ix, qxi, qxg, qxr, yx, hx, qxw, qyaa, iy, qyi, qyg, qyr, xy, hy, qyw, qz)
 SELECT x, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0 FROM a;
