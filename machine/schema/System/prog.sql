-- prog.mdb: the production database. Each part adds the tables its jobs use.
CREATE TABLE LosNamen (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  LosName TEXT(255) COLLATE NOCASE
);
-- 052 projNetProd: the production lots, bars, pieces, tools and labels (frmNetProd, frmEditProd,
-- frmNachfertigung, frmReorderJob, frmFlexProdanzeige, modNetProd.delJob/delSelectedTermin).
ALTER TABLE LosNamen ADD COLUMN LadeDatum DATETIME;
CREATE TABLE StabDaten (
  ID INT, LosName TEXT(50) COLLATE NOCASE, StabNr INT, Laufbahn SMALLINT,
  Bezeichnung TEXT(255) COLLATE NOCASE, ProfilName TEXT(50) COLLATE NOCASE, Farbe TEXT(50) COLLATE NOCASE,
  RohLaenge DOUBLE, ResteLaenge DOUBLE, ResteKennung SMALLINT,
  Freigabe DATETIME, Stornierung DATETIME, Fertig DATETIME
);
CREATE TABLE TeileDaten (
  LosName TEXT(50) COLLATE NOCASE, StabNr INT, TeileNr INT, Bezeichnung TEXT(255) COLLATE NOCASE,
  TeileLaenge DOUBLE, AnGehrung DOUBLE, AbGehrung DOUBLE, Barcode TEXT(50) COLLATE NOCASE,
  FensterNr INT, WagenTyp SMALLINT, WagenNr INT, FachNr INT, Kommission TEXT(50) COLLATE NOCASE,
  StahlAnwahl SMALLINT, StahlTeileNr INT, Fertig DATETIME
);
CREATE TABLE Werkzeugdaten (
  LosName TEXT(50) COLLATE NOCASE, StabNr INT, TeileNr INT, WerkzNr INT, BearbNr INT, WerkzPos DOUBLE,
  UPR TEXT(50) COLLATE NOCASE, Bezeichnung TEXT(255) COLLATE NOCASE
);
CREATE TABLE Druckdaten (
  LosName TEXT(50) COLLATE NOCASE, StabNr INT, TeileNr INT, Etikettendaten MEMO
);
CREATE TABLE StahlLosNamen (
  ID INTEGER PRIMARY KEY AUTOINCREMENT, LosName TEXT(50) COLLATE NOCASE, LadeDatum DATETIME
);
CREATE TABLE StahlStabDaten (
  ID INT, LosName TEXT(50) COLLATE NOCASE, StabNr INT, Bezeichnung TEXT(255) COLLATE NOCASE,
  ProfilName TEXT(50) COLLATE NOCASE, RohLaenge DOUBLE, Freigabe DATETIME, Stornierung DATETIME, Fertig DATETIME
);
CREATE TABLE StahlTeileDaten (
  LosName TEXT(50) COLLATE NOCASE, StabNr INT, TeileNr INT, PVCLosName TEXT(50) COLLATE NOCASE, PVCTeileNr INT,
  Bezeichnung TEXT(255) COLLATE NOCASE, TeileLaenge DOUBLE, Fertig DATETIME
);
CREATE TABLE StahlWerkzeugdaten (
  LosName TEXT(50) COLLATE NOCASE, StabNr INT, TeileNr INT, WerkzNr INT, BearbNr INT, WerkzPos DOUBLE,
  UPR TEXT(50) COLLATE NOCASE, Bezeichnung TEXT(255) COLLATE NOCASE
);
-- 056 projWebServiceAlmetra: the bar barcode of a bar (rest feedback reads Stabdaten.Barcode), and the
-- saved query FeedbackData (setting PieceFeedbackQueryname) that gives a finished piece's bar barcode,
-- barcode and length in mm by LosName and TeileNr.
ALTER TABLE StabDaten ADD COLUMN Barcode TEXT(50) COLLATE NOCASE;
CREATE VIEW FeedbackData AS
  SELECT T.LosName AS LosName, T.StabNr AS StabNr, T.TeileNr AS TeileNr, S.Barcode AS BarBarcode,
         T.Barcode AS Barcode, T.TeileLaenge AS LengthHundredthMM, T.Fertig AS Fertig
  FROM TeileDaten T LEFT JOIN StabDaten S ON S.LosName = T.LosName AND S.StabNr = T.StabNr;
