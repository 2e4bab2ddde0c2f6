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
  FensterNr INT, WagenTyp SMALLINT, WagenNr TEXT(50) COLLATE NOCASE, FachNr TEXT(50) COLLATE NOCASE, Kommission TEXT(50) COLLATE NOCASE,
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
-- 001 NordaRa: lots written by the data server (CLS_Optidaten/CLS_Stabdaten/CLS_Teiledaten/CLS_Etikettendaten
-- .WriteProgMdb), and the offcut store ResteverwaltungSYRINEX (CLS_Rest).
ALTER TABLE LosNamen ADD COLUMN Freigabe DATETIME;
ALTER TABLE LosNamen ADD COLUMN Fertig DATETIME;
ALTER TABLE LosNamen ADD COLUMN Stornierung DATETIME;
ALTER TABLE StabDaten ADD COLUMN Kommentar TEXT(255) COLLATE NOCASE;
ALTER TABLE StabDaten ADD COLUMN Profilfarbe TEXT(50) COLLATE NOCASE;
ALTER TABLE StabDaten ADD COLUMN ProfilBreite DOUBLE;
ALTER TABLE StabDaten ADD COLUMN ProfilHoehe DOUBLE;
ALTER TABLE StabDaten ADD COLUMN ResteID INT;
ALTER TABLE StabDaten ADD COLUMN ResteTeileNr INT;
ALTER TABLE StabDaten ADD COLUMN Stueckzahl SMALLINT;
ALTER TABLE TeileDaten ADD COLUMN Kommentar TEXT(255) COLLATE NOCASE;
ALTER TABLE TeileDaten ADD COLUMN Stahlnr TEXT(50) COLLATE NOCASE;
ALTER TABLE TeileDaten ADD COLUMN Position TEXT(50) COLLATE NOCASE;
ALTER TABLE TeileDaten ADD COLUMN StahlLaenge DOUBLE;
ALTER TABLE Druckdaten ADD COLUMN LadeDatum DATETIME;
ALTER TABLE Druckdaten ADD COLUMN Tintendruckdaten MEMO;
CREATE TABLE ResteverwaltungSYRINEX (
  ID INTEGER PRIMARY KEY AUTOINCREMENT, ProfilName TEXT(50) COLLATE NOCASE, ProfilFarbe TEXT(50) COLLATE NOCASE,
  Laenge DOUBLE, VerplantLos TEXT(50) COLLATE NOCASE, VerplantStabNr INT, Benutzt TEXT(50) COLLATE NOCASE
);
ALTER TABLE Werkzeugdaten ADD COLUMN Laenge DOUBLE;
ALTER TABLE Werkzeugdaten ADD COLUMN Breite DOUBLE;
ALTER TABLE Werkzeugdaten ADD COLUMN Radius DOUBLE;
ALTER TABLE Werkzeugdaten ADD COLUMN Tiefe DOUBLE;
ALTER TABLE Werkzeugdaten ADD COLUMN Kommentar TEXT(255) COLLATE NOCASE;
ALTER TABLE Werkzeugdaten ADD COLUMN XOffset DOUBLE;
ALTER TABLE Werkzeugdaten ADD COLUMN YOffset DOUBLE;
ALTER TABLE Werkzeugdaten ADD COLUMN ZOffset DOUBLE;
-- 008 dalleRiaLoadingInfo / 017 lorriRen: the saved query SummenBeladungExtern whose fields group the bars
-- of a loading line (mode 1, PVCLoading.XML: bar number and count of the bars alike).
CREATE VIEW SummenBeladungExtern AS
  SELECT ProfilName, Farbe, RohLaenge FROM StabDaten GROUP BY ProfilName, Farbe, RohLaenge;
-- 047 valroLix (clsCommWithPLC, clsBarData) / 008 dalleRiaLoadingInfo: a bar's acknowledgement at the loading
-- station, its standard length and the pieces' order on it; the saved query BeladeProdMenge lists the released,
-- unfinished bars in loading order, its join's two IDs named with their tables as Jet names them (008's
-- loading state, 047's bar acknowledgement).
ALTER TABLE StabDaten ADD COLUMN BarInput TEXT(50) COLLATE NOCASE;
ALTER TABLE StabDaten ADD COLUMN Normlaenge DOUBLE;
ALTER TABLE TeileDaten ADD COLUMN TeilePos INT;
CREATE VIEW BeladeProdMenge AS
  SELECT LosNamen.ID AS [LosNamen.ID], StabDaten.ID AS [StabDaten.ID], StabDaten.LosName AS LosName, StabDaten.StabNr AS StabNr,
         StabDaten.ProfilName AS ProfilName, StabDaten.Farbe AS Farbe, StabDaten.RohLaenge AS RohLaenge, StabDaten.BarInput AS BarInput
  FROM LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName
  WHERE StabDaten.Freigabe IS NOT NULL AND StabDaten.Fertig IS NULL AND StabDaten.Stornierung IS NULL
  ORDER BY StabDaten.ID, StabDaten.StabNr;
-- 049 projAutostart (testProgMdb): the primary keys of lots, bars and pieces, and the indexes of their relations
-- (named "<table>|<index>", as the DAO stand-in reads Jet's index names).
CREATE UNIQUE INDEX [LosNamen|PrimaryKey] ON LosNamen (LosName);
CREATE UNIQUE INDEX [StabDaten|PrimaryKey] ON StabDaten (LosName, StabNr);
CREATE INDEX [StabDaten|LosNamenStabDaten] ON StabDaten (LosName);
CREATE UNIQUE INDEX [TeileDaten|PrimaryKey] ON TeileDaten (LosName, StabNr, TeileNr);
CREATE INDEX [TeileDaten|StabDatenTeileDaten] ON TeileDaten (LosName, StabNr);
CREATE INDEX [Werkzeugdaten|TeileDatenWerkzeugdaten] ON Werkzeugdaten (LosName, StabNr, TeileNr);
