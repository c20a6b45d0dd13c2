-- User-log database (pmsur*.accdb beside the main file), written by SK_ModGlobal.WriteUserlog.
CREATE TABLE [USERLOG] (
  [Username] TEXT COLLATE NOCASE,
  [Udate] DATETIME,
  [Utime] TEXT COLLATE NOCASE,
  [Rtype] TEXT COLLATE NOCASE,
  [Recno] TEXT COLLATE NOCASE,
  [Cname] TEXT COLLATE NOCASE,
  [ValueText] TEXT COLLATE NOCASE
);
