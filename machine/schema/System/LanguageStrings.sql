-- LanguageStrings.mdb: the resource texts per language (051 modResource, frmEditResource, Modmdb).
CREATE TABLE Resources (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  ResourceKey TEXT(255) NOT NULL UNIQUE COLLATE NOCASE,
  LastAccess DATETIME,
  Area TEXT(50) COLLATE NOCASE,
  German MEMO,
  English MEMO
);
INSERT INTO Resources (ResourceKey, LastAccess, Area, German, English) VALUES ('Save', '2024-01-15 08:00:00', 'Menu', 'Speichern', 'Save');
INSERT INTO Resources (ResourceKey, LastAccess, Area, German, English) VALUES ('Cancel', '2024-01-16 08:00:00', 'Menu', 'Abbrechen', 'Cancel');
