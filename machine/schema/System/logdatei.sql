-- logdatei.mdb: the VB6 message log (table LogDatei) that 046 fenbeFen counts input messages from
-- (setting CodeLogging 2): MeldeArt '2' rows whose Meldetext names an input.
CREATE TABLE LogDatei (
  ID INTEGER PRIMARY KEY AUTOINCREMENT, Datum DATETIME, MeldeArt TEXT(10) COLLATE NOCASE,
  Meldetext TEXT(255) COLLATE NOCASE
);
