-- konvert.mdb: the conversion table of the machinings per profile and colour, its formulas and macro
-- names (012 frmKonvert*, 023 frmKonvert*, 033 frmEditConvertData).
-- ID comes last: 033 copies rows with a parameter for each column in table order (the AutoNumber ID is not in
-- the built INSERT) and writes column 1 of Formeln and MacroKonverter; 012 and 023 move ID to the front.
CREATE TABLE Konvert (
  ProfilName TEXT(50) COLLATE NOCASE,
  Farbe TEXT(50) COLLATE NOCASE,
  AVBearbNr INT,
  BearbNr INT,
  Bezeichnung TEXT(255) COLLATE NOCASE,
  Macro TEXT(50) COLLATE NOCASE,
  WerkzNr INT,
  XOffset TEXT(255) COLLATE NOCASE,
  Formelname TEXT(50) COLLATE NOCASE,
  Aktiv INT,
  ID INTEGER PRIMARY KEY AUTOINCREMENT
);
CREATE TABLE Formeln (
  Formelname TEXT(50) COLLATE NOCASE,
  Formel TEXT(255) COLLATE NOCASE,
  ID INTEGER PRIMARY KEY AUTOINCREMENT
);
CREATE TABLE MacroKonverter (
  Macro TEXT(50) COLLATE NOCASE,
  AVBearbNr INT,
  ID INTEGER PRIMARY KEY AUTOINCREMENT
);
INSERT INTO Konvert (ProfilName, Farbe, AVBearbNr, BearbNr, Bezeichnung, Macro, WerkzNr, XOffset, Formelname, Aktiv) VALUES ('P70', 'weiss', 10, 110, 'Entwaesserung', 'ENTW', 1, 'XPos', 'Mitte', 1);
INSERT INTO Konvert (ProfilName, Farbe, AVBearbNr, BearbNr, Bezeichnung, Macro, WerkzNr, XOffset, Formelname, Aktiv) VALUES ('P70', 'weiss', 20, 120, 'Schloss', 'SCHL', 2, 'XPos', 'Mitte', 1);
INSERT INTO Konvert (ProfilName, Farbe, AVBearbNr, BearbNr, Bezeichnung, Macro, WerkzNr, XOffset, Formelname, Aktiv) VALUES ('P80', '', 10, 210, 'Entwaesserung', 'ENTW', 1, 'XPos', 'Mitte', 0);
INSERT INTO Formeln (Formelname, Formel) VALUES ('Mitte', 'L/2');
INSERT INTO MacroKonverter (Macro, AVBearbNr) VALUES ('ENTW', 10);
INSERT INTO MacroKonverter (Macro, AVBearbNr) VALUES ('SCHL', 20);
