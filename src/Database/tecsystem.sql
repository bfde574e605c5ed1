-- The program's SQLite database, created by TradEConnectDC.DBHelper.EnsureDatabase when Database\tecsystem.db3 is missing.
CREATE TABLE IF NOT EXISTS ttec_schema_version (Version TEXT NOT NULL);

-- == Audit trail and error log (CalnoRix.Reports.Reports, TradEConnectDC.ErrorDatabase) ==
CREATE TABLE IF NOT EXISTS ttec_audit_trail (
  Audit_ID INTEGER PRIMARY KEY AUTOINCREMENT, CRNumber TEXT, UserID TEXT, Module_Name TEXT, Description TEXT,
  Audit_DateTime DATETIME, HostName TEXT);
CREATE TABLE IF NOT EXISTS ttec_error_log (
  Error_ID INTEGER PRIMARY KEY AUTOINCREMENT, Error_DateTime DATETIME, Error_Type TEXT, Error_Message TEXT,
  Error_Source TEXT, Stack_Trace TEXT);

-- == backup ==
CREATE TABLE IF NOT EXISTS ttec_ted_database_maintainence (
  Backup_Time DATETIME, Scan_Indicator INTEGER, BackUp_Location TEXT, ManualBK_Indicator INTEGER);
INSERT INTO ttec_ted_database_maintainence (Backup_Time, Scan_Indicator, BackUp_Location, ManualBK_Indicator) VALUES (NULL, 0, '', 0);
