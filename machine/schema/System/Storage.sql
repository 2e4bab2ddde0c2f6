-- Storage.mdb: the store of loaded jobs. 049 projAutostart deletes jobs loaded more than DelTage
-- days ago (delTermin: JoData by JobName and LoadDate) and compacts the file.
CREATE TABLE JoData (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  JobName TEXT(50) COLLATE NOCASE,
  LoadDate DATETIME
);
