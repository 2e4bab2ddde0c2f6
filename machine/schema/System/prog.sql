-- prog.mdb: the production database. Each part adds the tables its jobs use.
CREATE TABLE LosNamen (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  LosName TEXT(255) COLLATE NOCASE
);
