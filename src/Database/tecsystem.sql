-- The program's SQLite database, created by TradEConnectDC.DBHelper.EnsureDatabase when Database\tecsystem.db3 is missing.
CREATE TABLE IF NOT EXISTS ttec_schema_version (Version TEXT NOT NULL);
