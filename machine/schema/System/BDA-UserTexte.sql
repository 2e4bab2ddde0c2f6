-- BDA texts (050 projNetBDA): appPath\System\BDA-UserTexte.mdb. The tables start empty;
-- modQuery.generateBDATexte fills each empty one with its default texts.
CREATE TABLE UserReasons (ID INT PRIMARY KEY, MsgText TEXT(255) COLLATE NOCASE DEFAULT '', MsgId SMALLINT DEFAULT 10);
CREATE TABLE MsgId (MsgId INT DEFAULT 0, Text TEXT(255) COLLATE NOCASE DEFAULT '');
CREATE TABLE ResourceTexte (ID INT DEFAULT 0, MsgText TEXT(255) COLLATE NOCASE DEFAULT '');
