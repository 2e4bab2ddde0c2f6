-- Profildatenbank.mdb: the profile database (006 Datensatzgenerator reads ProfilListe, Bearbeitungsdaten,
-- Stahldaten; 014 DatenbankEditor shows and edits these and HerstellerListe, NC-ParameterListe,
-- NC-ParameterNamen). Each part adds the tables its jobs use.
-- 053 projNetProfil (and 011's drawing): machinings are Bearbeitungsdaten rows keyed by IDParameter (their
-- parameter set in NC-ParameterListe), pointing at a contour (macro) of NC-ProgrammeListe by IDBearbeitung;
-- NC-StdParameter holds a contour's default parameters, FarbKorrekturListe/Stahldaten the colour and steel
-- corrections, Formeln/Formeleinsatz row 1 the formulas as XML; the views are the stored queries it reads.
CREATE TABLE HerstellerListe (
  IDHersteller INTEGER PRIMARY KEY AUTOINCREMENT,
  Hersteller TEXT(255) COLLATE NOCASE,
  ProfilHersteller TEXT(255) COLLATE NOCASE
);
CREATE TABLE ProfilListe (
  IDProfilname INTEGER PRIMARY KEY AUTOINCREMENT,
  IDHersteller INTEGER,
  Profilname TEXT(255) COLLATE NOCASE,
  Bezeichnung TEXT(255) COLLATE NOCASE,
  Rohlaenge DOUBLE,
  ProfilBreite DOUBLE,
  ProfilHoehe DOUBLE,
  Ueberschlag DOUBLE,
  ProfilKreisYPos DOUBLE,
  ProfilKreisZPos DOUBLE,
  ProfilKreisRadius DOUBLE
);
CREATE TABLE Bearbeitungsdaten (
  IDParameter INTEGER PRIMARY KEY AUTOINCREMENT,
  IDProfilname INT,
  IDBearbeitung INT,
  BNr INT,
  Wkz INT,
  YPos DOUBLE,
  ZPos DOUBLE,
  Tiefe DOUBLE,
  WkzWinkel DOUBLE,
  WkzLaenge DOUBLE,
  Station INT,
  Zusatzbemerkung TEXT(255) COLLATE NOCASE
);
CREATE TABLE Stahldaten (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  IDProfilname INTEGER,
  Stahlname TEXT(255) COLLATE NOCASE,
  Stahlbreite DOUBLE,
  Bezeichnung TEXT(255) COLLATE NOCASE
);
CREATE TABLE [NC-ParameterNamen] (
  IDParameterName INTEGER PRIMARY KEY AUTOINCREMENT,
  ParameterName TEXT(255) COLLATE NOCASE,
  Beschreibung TEXT(255) COLLATE NOCASE,
  Dim TEXT(20) COLLATE NOCASE,
  Sort INT
);
CREATE TABLE [NC-ParameterListe] (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  IDParameter INTEGER,
  IDParameterName INTEGER,
  Wert DOUBLE,
  Zusatzbemerkung TEXT(255) COLLATE NOCASE
);
CREATE TABLE [NC-ProgrammeListe] (
  IDBearbeitung INTEGER PRIMARY KEY,
  Bezeichnung TEXT(255) COLLATE NOCASE,
  Upr TEXT(255) COLLATE NOCASE,
  Beschreibung TEXT(255) COLLATE NOCASE,
  Visible BIT
);
CREATE TABLE [NC-StdParameter] (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  IDBearbeitung INT,
  IDParameterName INT,
  Wert TEXT(255) COLLATE NOCASE,
  Zusatzbemerkung TEXT(255) COLLATE NOCASE
);
CREATE TABLE FarbKorrekturListe (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  IDProfilname INT,
  Farbe TEXT(255) COLLATE NOCASE,
  Bezeichnung TEXT(255) COLLATE NOCASE
);
CREATE TABLE Formeln (ID INT, Formeln MEMO);
CREATE TABLE Formeleinsatz (ID INT, Formeleinsatz MEMO);
CREATE VIEW ProfilAuswahlListe AS SELECT ProfilListe.Profilname, HerstellerListe.ProfilHersteller, ProfilListe.Bezeichnung, ProfilListe.Rohlaenge, ProfilListe.ProfilBreite, ProfilListe.ProfilHoehe
  FROM HerstellerListe INNER JOIN ProfilListe ON HerstellerListe.IDHersteller = ProfilListe.IDHersteller;
CREATE VIEW ProfilBearbeitungsdaten AS SELECT ProfilListe.Profilname, Bearbeitungsdaten.IDProfilname, [NC-ProgrammeListe].Bezeichnung, [NC-ProgrammeListe].Upr,
  Bearbeitungsdaten.IDBearbeitung, Bearbeitungsdaten.IDParameter, Bearbeitungsdaten.Wkz, Bearbeitungsdaten.BNr, Bearbeitungsdaten.YPos, Bearbeitungsdaten.ZPos,
  Bearbeitungsdaten.Tiefe, Bearbeitungsdaten.WkzWinkel, Bearbeitungsdaten.WkzLaenge, Bearbeitungsdaten.Station, Bearbeitungsdaten.Zusatzbemerkung
  FROM (Bearbeitungsdaten INNER JOIN ProfilListe ON Bearbeitungsdaten.IDProfilname = ProfilListe.IDProfilname)
  INNER JOIN [NC-ProgrammeListe] ON Bearbeitungsdaten.IDBearbeitung = [NC-ProgrammeListe].IDBearbeitung;
CREATE VIEW ProfilParameterdaten AS SELECT [NC-ParameterListe].ID, [NC-ParameterListe].IDParameter, [NC-ParameterListe].IDParameterName, [NC-ParameterNamen].ParameterName,
  [NC-ParameterNamen].Beschreibung, [NC-ParameterNamen].Dim, [NC-ParameterNamen].Sort, [NC-ParameterListe].Wert, [NC-ParameterListe].Zusatzbemerkung,
  [NC-StdParameter].Wert AS StdWert, [NC-StdParameter].Zusatzbemerkung AS StdZusatz
  FROM (([NC-ParameterListe] INNER JOIN [NC-ParameterNamen] ON [NC-ParameterListe].IDParameterName = [NC-ParameterNamen].IDParameterName)
  LEFT JOIN Bearbeitungsdaten ON [NC-ParameterListe].IDParameter = Bearbeitungsdaten.IDParameter)
  LEFT JOIN [NC-StdParameter] ON [NC-StdParameter].IDBearbeitung = Bearbeitungsdaten.IDBearbeitung AND [NC-StdParameter].IDParameterName = [NC-ParameterListe].IDParameterName;
CREATE VIEW [NC-ParameterListe Query] AS SELECT [NC-ParameterListe].IDParameter, [NC-ParameterNamen].ParameterName AS Parametername, [NC-ParameterListe].Wert
  FROM [NC-ParameterListe] INNER JOIN [NC-ParameterNamen] ON [NC-ParameterListe].IDParameterName = [NC-ParameterNamen].IDParameterName;
CREATE VIEW ProfilFarbKorrektur AS SELECT FarbKorrekturListe.*, ProfilListe.Profilname FROM FarbKorrekturListe INNER JOIN ProfilListe ON FarbKorrekturListe.IDProfilname = ProfilListe.IDProfilname;
CREATE VIEW ProfilStahldaten AS SELECT Stahldaten.*, ProfilListe.Profilname FROM Stahldaten INNER JOIN ProfilListe ON Stahldaten.IDProfilname = ProfilListe.IDProfilname;
INSERT INTO HerstellerListe (Hersteller) VALUES ('Muster');
INSERT INTO HerstellerListe (Hersteller) VALUES ('Beispiel');
INSERT INTO ProfilListe (IDHersteller, Profilname, Bezeichnung, Rohlaenge, ProfilBreite, ProfilHoehe, Ueberschlag) VALUES (1, 'P70', 'Rahmen 70', 6500, 70, 80, 10);
INSERT INTO ProfilListe (IDHersteller, Profilname, Bezeichnung, Rohlaenge, ProfilBreite, ProfilHoehe, Ueberschlag) VALUES (1, 'F80', 'Fluegel 80', 6000, 80, 90, 8);
INSERT INTO ProfilListe (IDHersteller, Profilname, Bezeichnung, Rohlaenge, ProfilBreite, ProfilHoehe, Ueberschlag) VALUES (2, 'S50', 'Sprosse 50', 6000, 50, 40, 0);
INSERT INTO Bearbeitungsdaten (IDProfilname, IDParameter, BNr, Wkz, YPos, ZPos, Tiefe, Zusatzbemerkung) VALUES (1, 1, 12, 1, 20, 15, 5, 'Entwaesserung');
INSERT INTO Bearbeitungsdaten (IDProfilname, IDParameter, BNr, Wkz, YPos, ZPos, Tiefe, Zusatzbemerkung) VALUES (1, 2, 10, 2, 35, 0, 8, 'Griff');
INSERT INTO Bearbeitungsdaten (IDProfilname, IDParameter, BNr, Wkz, YPos, ZPos, Tiefe, Zusatzbemerkung) VALUES (2, 3, 20, 2, 40, 10, 6, 'Band');
INSERT INTO Stahldaten (IDProfilname, Stahlname, Stahlbreite) VALUES (1, 'ST-30', 30);
INSERT INTO Stahldaten (IDProfilname, Stahlname, Stahlbreite) VALUES (1, 'ST-40', 40);
INSERT INTO Stahldaten (IDProfilname, Stahlname, Stahlbreite) VALUES (2, 'ST-50', 50);
INSERT INTO [NC-ParameterNamen] (ParameterName) VALUES ('Drehzahl');
INSERT INTO [NC-ParameterNamen] (ParameterName) VALUES ('Vorschub');
INSERT INTO [NC-ParameterListe] (IDParameter, IDParameterName, Wert) VALUES (1, 1, 12000);
INSERT INTO [NC-ParameterListe] (IDParameter, IDParameterName, Wert) VALUES (1, 2, 2.5);
INSERT INTO [NC-ParameterListe] (IDParameter, IDParameterName, Wert) VALUES (2, 1, 9000);
INSERT INTO [NC-ParameterListe] (IDParameter, IDParameterName, Wert) VALUES (3, 1, 8000);
UPDATE HerstellerListe SET ProfilHersteller = Hersteller;
INSERT INTO [NC-ProgrammeListe] (IDBearbeitung, Bezeichnung, Upr, Visible) VALUES (1, 'Entwaesserung', 'ENTW', -1);
INSERT INTO [NC-ProgrammeListe] (IDBearbeitung, Bezeichnung, Upr, Visible) VALUES (2, 'Griffbohrung', 'GRIFF', -1);
UPDATE Bearbeitungsdaten SET IDBearbeitung = 1 WHERE IDParameter = 1;
UPDATE Bearbeitungsdaten SET IDBearbeitung = 2 WHERE IDParameter IN (2, 3);
INSERT INTO [NC-StdParameter] (IDBearbeitung, IDParameterName, Wert, Zusatzbemerkung) VALUES (1, 1, '12000', 'Std');
INSERT INTO [NC-StdParameter] (IDBearbeitung, IDParameterName, Wert, Zusatzbemerkung) VALUES (1, 2, '2.5', 'Std');
INSERT INTO FarbKorrekturListe (IDProfilname, Farbe, Bezeichnung) VALUES (1, 'RAL9016', 'Weiss');
INSERT INTO Formeln (ID, Formeln) VALUES (1, '<Formeln></Formeln>');
INSERT INTO Formeleinsatz (ID, Formeleinsatz) VALUES (1, '<Formeleinsatz></Formeleinsatz>');
-- Saw corrections (053 frmSaegeKorr; 047 reads Korrektur): the profile list offers them while the table
-- stands, and the lead-cut corrections (frmSaegeAnKorr, on System\konvert.mdb) while AnschnittKorrektur stands.
CREATE TABLE SaegeKorrektur (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  Bezeichnung TEXT(255) COLLATE NOCASE,
  Gehrung DOUBLE,
  WkzNr INT,
  BearbNr INT,
  FolgeGehrung DOUBLE,
  FolgeWkzNr INT,
  FolgeBearbNr INT,
  Korrektur TEXT(255) COLLATE NOCASE
);
CREATE TABLE AnschnittKorrektur (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  Bezeichnung TEXT(255) COLLATE NOCASE
);
INSERT INTO SaegeKorrektur (Bezeichnung, Gehrung, WkzNr, BearbNr, FolgeGehrung, FolgeWkzNr, FolgeBearbNr, Korrektur) VALUES ('Gehrung 45', 45, 1, 1, 45, 1, 1, '0.5');
-- 001 NordaRa (SYRINEX) reads the profile through the queries SYRINEX_ProfilKopf (header; every column not
-- read by name becomes a profile extension), SYRINEX_FarbKorrektur (cut offset and support per colour) and
-- SYRINEX_Bearbeitungsdaten (one row per machining and R parameter; names starting with the WB start tag: the
-- machine knows a machining by its WB number, here WB and the machining number BNr).
-- The SYRINEX header values of a profile stand in ProfilSYRINEX.
CREATE TABLE ProfilSYRINEX (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  IDProfilname INT,
  Anschnitt DOUBLE,
  ZwischenSchnitt DOUBLE,
  Zuschnittoffset DOUBLE,
  MindestRest DOUBLE,
  GrenzeRest DOUBLE,
  ProfilAuflage DOUBLE
);
ALTER TABLE FarbKorrekturListe ADD COLUMN Zuschnittoffset DOUBLE DEFAULT 0;
ALTER TABLE FarbKorrekturListe ADD COLUMN ProfilAuflage DOUBLE DEFAULT 0;
ALTER TABLE Bearbeitungsdaten ADD COLUMN QUAMEVEXLaenge DOUBLE DEFAULT 0;
ALTER TABLE Bearbeitungsdaten ADD COLUMN StartPosOffset DOUBLE DEFAULT 0;
ALTER TABLE Bearbeitungsdaten ADD COLUMN XPos DOUBLE DEFAULT 0;
CREATE VIEW SYRINEX_ProfilKopf AS SELECT HerstellerListe.ProfilHersteller AS Profilhersteller, ProfilListe.IDProfilname, ProfilListe.IDHersteller,
  ProfilListe.Profilname, ProfilListe.Bezeichnung, ProfilListe.ProfilBreite AS Profilbreite, ProfilListe.ProfilHoehe AS Profilhoehe, ProfilListe.Rohlaenge,
  ProfilSYRINEX.Anschnitt, ProfilSYRINEX.ZwischenSchnitt, ProfilSYRINEX.Zuschnittoffset, ProfilSYRINEX.MindestRest, ProfilSYRINEX.GrenzeRest, ProfilSYRINEX.ProfilAuflage
  FROM (HerstellerListe INNER JOIN ProfilListe ON HerstellerListe.IDHersteller = ProfilListe.IDHersteller)
  LEFT JOIN ProfilSYRINEX ON ProfilListe.IDProfilname = ProfilSYRINEX.IDProfilname;
CREATE VIEW SYRINEX_FarbKorrektur AS SELECT ProfilListe.Profilname, FarbKorrekturListe.Farbe, FarbKorrekturListe.Zuschnittoffset, FarbKorrekturListe.ProfilAuflage
  FROM FarbKorrekturListe INNER JOIN ProfilListe ON FarbKorrekturListe.IDProfilname = ProfilListe.IDProfilname;
CREATE VIEW SYRINEX_Bearbeitungsdaten AS SELECT ProfilListe.Profilname, 'WB' || Bearbeitungsdaten.BNr AS [NC-ProgrammeListe.Bezeichnung], [NC-ProgrammeListe].Beschreibung,
  Bearbeitungsdaten.BNr, Bearbeitungsdaten.Wkz, Bearbeitungsdaten.QUAMEVEXLaenge, Bearbeitungsdaten.StartPosOffset, Bearbeitungsdaten.XPos, Bearbeitungsdaten.YPos,
  Bearbeitungsdaten.ZPos, [NC-ParameterNamen].ParameterName, [NC-ParameterNamen].Beschreibung AS [NC-ParameterNamen.Bezeichnung], [NC-ParameterListe].Wert, [NC-ParameterNamen].Dim
  FROM (((Bearbeitungsdaten INNER JOIN ProfilListe ON Bearbeitungsdaten.IDProfilname = ProfilListe.IDProfilname)
  INNER JOIN [NC-ProgrammeListe] ON Bearbeitungsdaten.IDBearbeitung = [NC-ProgrammeListe].IDBearbeitung)
  INNER JOIN [NC-ParameterListe] ON Bearbeitungsdaten.IDParameter = [NC-ParameterListe].IDParameter)
  INNER JOIN [NC-ParameterNamen] ON [NC-ParameterListe].IDParameterName = [NC-ParameterNamen].IDParameterName;
