-- Profildatenbank.mdb: the profile database (006 Datensatzgenerator reads ProfilListe, Bearbeitungsdaten,
-- Stahldaten; 014 DatenbankEditor shows and edits these and HerstellerListe, NC-ParameterListe,
-- NC-ParameterNamen). Each part adds the tables its jobs use.
CREATE TABLE HerstellerListe (
  IDHersteller INTEGER PRIMARY KEY AUTOINCREMENT,
  Hersteller TEXT(255) COLLATE NOCASE
);
CREATE TABLE ProfilListe (
  IDProfilname INTEGER PRIMARY KEY AUTOINCREMENT,
  IDHersteller INTEGER,
  Profilname TEXT(255) COLLATE NOCASE,
  Bezeichnung TEXT(255) COLLATE NOCASE,
  Rohlaenge DOUBLE,
  ProfilBreite DOUBLE,
  ProfilHoehe DOUBLE,
  Ueberschlag DOUBLE
);
CREATE TABLE Bearbeitungsdaten (
  IDBearbeitung INTEGER PRIMARY KEY AUTOINCREMENT,
  IDProfilname INTEGER,
  IDParameter INTEGER,
  BNr INTEGER,
  Wkz TEXT(50) COLLATE NOCASE,
  YPos DOUBLE,
  ZPos DOUBLE,
  Tiefe DOUBLE,
  Zusatzbemerkung TEXT(255) COLLATE NOCASE
);
CREATE TABLE Stahldaten (
  IDProfilname INTEGER,
  Stahlname TEXT(255) COLLATE NOCASE,
  Stahlbreite DOUBLE
);
CREATE TABLE [NC-ParameterNamen] (
  IDParameterName INTEGER PRIMARY KEY AUTOINCREMENT,
  ParameterName TEXT(255) COLLATE NOCASE
);
CREATE TABLE [NC-ParameterListe] (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  IDParameter INTEGER,
  IDParameterName INTEGER,
  Wert DOUBLE
);
INSERT INTO HerstellerListe (Hersteller) VALUES ('Muster');
INSERT INTO HerstellerListe (Hersteller) VALUES ('Beispiel');
INSERT INTO ProfilListe (IDHersteller, Profilname, Bezeichnung, Rohlaenge, ProfilBreite, ProfilHoehe, Ueberschlag) VALUES (1, 'P70', 'Rahmen 70', 6500, 70, 80, 10);
INSERT INTO ProfilListe (IDHersteller, Profilname, Bezeichnung, Rohlaenge, ProfilBreite, ProfilHoehe, Ueberschlag) VALUES (1, 'F80', 'Fluegel 80', 6000, 80, 90, 8);
INSERT INTO ProfilListe (IDHersteller, Profilname, Bezeichnung, Rohlaenge, ProfilBreite, ProfilHoehe, Ueberschlag) VALUES (2, 'S50', 'Sprosse 50', 6000, 50, 40, 0);
INSERT INTO Bearbeitungsdaten (IDProfilname, IDParameter, BNr, Wkz, YPos, ZPos, Tiefe, Zusatzbemerkung) VALUES (1, 1, 12, 'Fraeser', 20, 15, 5, 'Entwaesserung');
INSERT INTO Bearbeitungsdaten (IDProfilname, IDParameter, BNr, Wkz, YPos, ZPos, Tiefe, Zusatzbemerkung) VALUES (1, 2, 10, 'Bohrer', 35, 0, 8, 'Griff');
INSERT INTO Bearbeitungsdaten (IDProfilname, IDParameter, BNr, Wkz, YPos, ZPos, Tiefe, Zusatzbemerkung) VALUES (2, 3, 20, 'Bohrer', 40, 10, 6, 'Band');
INSERT INTO Stahldaten (IDProfilname, Stahlname, Stahlbreite) VALUES (1, 'ST-30', 30);
INSERT INTO Stahldaten (IDProfilname, Stahlname, Stahlbreite) VALUES (1, 'ST-40', 40);
INSERT INTO Stahldaten (IDProfilname, Stahlname, Stahlbreite) VALUES (2, 'ST-50', 50);
INSERT INTO [NC-ParameterNamen] (ParameterName) VALUES ('Drehzahl');
INSERT INTO [NC-ParameterNamen] (ParameterName) VALUES ('Vorschub');
INSERT INTO [NC-ParameterListe] (IDParameter, IDParameterName, Wert) VALUES (1, 1, 12000);
INSERT INTO [NC-ParameterListe] (IDParameter, IDParameterName, Wert) VALUES (1, 2, 2.5);
INSERT INTO [NC-ParameterListe] (IDParameter, IDParameterName, Wert) VALUES (2, 1, 9000);
INSERT INTO [NC-ParameterListe] (IDParameter, IDParameterName, Wert) VALUES (3, 1, 8000);
