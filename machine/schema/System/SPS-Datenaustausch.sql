-- The four older PLC databases that 051 frmEditPLCComm.import reads: table SPS-Datenaustausch.
-- target: System/SPS-Maschdat.mdb
-- target: System/SPS-MaschKonfig.mdb
-- target: System/SPS-Handfunktionen.mdb
-- target: System/SPS-Meldungen.mdb
CREATE TABLE [SPS-Datenaustausch] (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  DBName TEXT(255) COLLATE NOCASE,
  DBTabelle TEXT(255) COLLATE NOCASE,
  DBFeldname TEXT(255) COLLATE NOCASE,
  SPSVarName TEXT(255) COLLATE NOCASE,
  Struktur TEXT(255) COLLATE NOCASE,
  Language TEXT(50) COLLATE NOCASE,
  SpsVarNameStatus TEXT(255) COLLATE NOCASE,
  SpsVarTabAnwahl TEXT(255) COLLATE NOCASE,
  SpsVarLineNr TEXT(255) COLLATE NOCASE,
  StringArgument TEXT(255) COLLATE NOCASE,
  PLCVar TEXT(255) COLLATE NOCASE
);
