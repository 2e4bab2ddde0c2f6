-- BDA production log (050 projNetBDA, 013 projMasterBdaVisu): appPath\System\ProductionLog.mdb.
-- ProductionLog: one row per PLC/status/user message; BarReady: one row per finished bar;
-- ToolReady: tool treatments with counters and limits (maintenance); toolReadyList: counts per shift.
CREATE TABLE ProductionLog (
  MsgDate DATETIME, MsgTime DATETIME,
  UserName TEXT(50) COLLATE NOCASE, ShiftNo SMALLINT,
  Machine TEXT(50) COLLATE NOCASE, Area TEXT(50) COLLATE NOCASE,
  LogType TEXT(50) COLLATE NOCASE, MsgType TEXT(10) COLLATE NOCASE, MsgId INT,
  MsgText TEXT(255) COLLATE NOCASE, MsgDescription TEXT(255) COLLATE NOCASE,
  Counter INT, Duration INT, AutomaticDuration INT, StopDuration INT, FaultDuration INT,
  PauseDuration INT, ReasonedDuration INT, PieceCounter INT);
CREATE TABLE BarReady (
  MsgDate DATETIME, MsgTime DATETIME,
  UserName TEXT(50) COLLATE NOCASE, ShiftNo SMALLINT,
  Machine TEXT(50) COLLATE NOCASE, Area TEXT(50) COLLATE NOCASE,
  Job TEXT(50) COLLATE NOCASE, BarNo INT, ProfileName TEXT(50) COLLATE NOCASE, Color TEXT(50) COLLATE NOCASE,
  BarLength DOUBLE, PieceLength DOUBLE, Pieces INT, RestLength DOUBLE, WasteLength DOUBLE,
  Duration INT, AutomaticDuration INT, StopDuration INT, FaultDuration INT, PauseDuration INT, ReasonedDuration INT);
CREATE TABLE ToolReady (
  Machine TEXT(50) COLLATE NOCASE, Area TEXT(50) COLLATE NOCASE,
  ToolNo INT, ToolDescription TEXT(255) COLLATE NOCASE,
  TreatmentNo INT, TreatmentDescription TEXT(255) COLLATE NOCASE,
  TreatmentCounter INT, MaxTreatmentCounter INT, TreatmentTime INT, MaxTreatmentTime INT,
  UserName TEXT(50) COLLATE NOCASE, ShiftNo SMALLINT,
  MsgDate TEXT(20) COLLATE NOCASE, MsgTime TEXT(20) COLLATE NOCASE, DeleteDate DATETIME,
  Visible BIT, HelpFile TEXT(255) COLLATE NOCASE, ToolPicture TEXT(255) COLLATE NOCASE);
CREATE TABLE toolReadyList (
  MsgDate DATETIME, MsgTime DATETIME,
  UserName TEXT(50) COLLATE NOCASE, ShiftNo SMALLINT,
  Machine TEXT(50) COLLATE NOCASE, Area TEXT(50) COLLATE NOCASE,
  ToolNo INT, ToolDescription TEXT(255) COLLATE NOCASE,
  TreatmentNo INT, TreatmentDescription TEXT(255) COLLATE NOCASE,
  TreatmentCounter INT, TreatmentTime INT);
