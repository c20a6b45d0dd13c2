-- Number-pool database (pmswt*.accdb beside the main file): one <table>invnolist per numbered
-- table, as pmsEssGbNetAll reads and writes it (usingstatus 0 free, 2 reserved, 1 accepted).
CREATE TABLE [journalinvnolist] (
  [invno] TEXT COLLATE NOCASE,
  [csno] INTEGER DEFAULT 0,
  [invdate] DATETIME,
  [seriesname] TEXT COLLATE NOCASE,
  [usingstatus] INTEGER DEFAULT 0,
  [windowid] TEXT COLLATE NOCASE,
  [cl] TEXT COLLATE NOCASE
);
CREATE TABLE [saleinvnolist] (
  [invno] TEXT COLLATE NOCASE,
  [csno] INTEGER DEFAULT 0,
  [invdate] DATETIME,
  [seriesname] TEXT COLLATE NOCASE,
  [usingstatus] INTEGER DEFAULT 0,
  [windowid] TEXT COLLATE NOCASE,
  [cl] TEXT COLLATE NOCASE
);
