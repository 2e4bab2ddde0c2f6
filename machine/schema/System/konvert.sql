-- konvert.mdb: the conversion table of the machinings per profile and colour, its formulas and macro
-- names (012 frmKonvert*, 023 frmKonvert*, 033 frmEditConvertData).
CREATE TABLE Konvert (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  ProfilName TEXT(50) COLLATE NOCASE,
  Farbe TEXT(50) COLLATE NOCASE,
  AVBearbNr INT,
  BearbNr INT,
  Bezeichnung TEXT(255) COLLATE NOCASE,
  Macro TEXT(50) COLLATE NOCASE,
  WerkzNr INT,
  XOffset TEXT(255) COLLATE NOCASE,
  Formelname TEXT(50) COLLATE NOCASE,
  Aktiv INT
);
CREATE TABLE Formeln (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  Formelname TEXT(50) COLLATE NOCASE,
  Formel TEXT(255) COLLATE NOCASE
);
CREATE TABLE MacroKonverter (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  Macro TEXT(50) COLLATE NOCASE
);
INSERT INTO Konvert (ProfilName, Farbe, AVBearbNr, BearbNr, Bezeichnung, Macro, WerkzNr, XOffset, Formelname, Aktiv) VALUES ('P70', 'weiss', 10, 110, 'Entwaesserung', 'ENTW', 1, 'XPos', 'Mitte', 1);
INSERT INTO Konvert (ProfilName, Farbe, AVBearbNr, BearbNr, Bezeichnung, Macro, WerkzNr, XOffset, Formelname, Aktiv) VALUES ('P70', 'weiss', 20, 120, 'Schloss', 'SCHL', 2, 'XPos', 'Mitte', 1);
INSERT INTO Konvert (ProfilName, Farbe, AVBearbNr, BearbNr, Bezeichnung, Macro, WerkzNr, XOffset, Formelname, Aktiv) VALUES ('P80', '', 10, 210, 'Entwaesserung', 'ENTW', 1, 'XPos', 'Mitte', 0);
INSERT INTO Formeln (Formelname, Formel) VALUES ('Mitte', 'L/2');
INSERT INTO MacroKonverter (Macro) VALUES ('ENTW');
INSERT INTO MacroKonverter (Macro) VALUES ('SCHL');
