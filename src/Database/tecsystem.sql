-- The program's SQLite database, created by TradEConnectDC.DBHelper.EnsureDatabase when Database\tecsystem.db3 is missing.
CREATE TABLE IF NOT EXISTS ttec_schema_version (Version TEXT NOT NULL);

-- == Audit trail and error log (CalnoRix.Reports.Reports, TradEConnectDC.ErrorDatabase) ==
CREATE TABLE IF NOT EXISTS ttec_audit_trail (
  Audit_ID INTEGER PRIMARY KEY AUTOINCREMENT, CRNumber TEXT, UserID TEXT, Module_Name TEXT, Description TEXT,
  Audit_DateTime DATETIME, HostName TEXT);
CREATE TABLE IF NOT EXISTS ttec_error_log (
  Error_ID INTEGER PRIMARY KEY AUTOINCREMENT, Error_DateTime DATETIME, Error_Type TEXT, Error_Message TEXT,
  Error_Source TEXT, Stack_Trace TEXT);

-- == core ==
-- Users (TradEConnectUC.Account). User_Login_Status .. User_Last_Logout_DateTime are the columns frmMain.14 adds to
-- older databases; here they are part of the table, so its probes find them and add nothing.
CREATE TABLE IF NOT EXISTS ttec_account (
  User_ID VARCHAR(20) NOT NULL PRIMARY KEY, Password VARCHAR(64), Name_1 VARCHAR(35), Name_2 VARCHAR(35),
  Name_3 VARCHAR(35), Address_1 VARCHAR(35), Address_2 VARCHAR(35), Telephone_Number VARCHAR(20),
  Fax_Number VARCHAR(20), Email VARCHAR(50), Password_Change_Date DATETIME, Role VARCHAR(3),
  Account_Type_For_Menu VARCHAR(10), Department VARCHAR(35), Nationality VARCHAR(35), IC_Number VARCHAR(20),
  Mailbox_ID VARCHAR(20), Mailbox_Type_For_Sequence VARCHAR(10), Registration_Date DATETIME, CR_Number VARCHAR(20),
  Serial_Key VARCHAR(100), DB_Ext_Path VARCHAR(255), Time_Stamp DATETIME, User_Login_Status SMALLINT,
  User_Last_Login_DateTime DATETIME, User_Last_Login_HostName VARCHAR(30), User_Last_Login_HostIP VARCHAR(30),
  User_Last_Logout_DateTime DATETIME);
-- Job-number ranges of a company (TradEConnectUC.SequenceNumber), one row per range SEQRANGE_A .. SEQRANGE_U.
CREATE TABLE IF NOT EXISTS ttec_sequence_number (
  Company_CR_Number VARCHAR(20) NOT NULL, Sequence_Range_Type VARCHAR(10) NOT NULL, Permit_Start_Sequence INTEGER,
  Permit_End_Sequence INTEGER, Permit_Sequence INTEGER, Permit_Sequence_Date DATETIME, Time_Stamp DATETIME,
  PRIMARY KEY (Company_CR_Number, Sequence_Range_Type));
-- System configuration of a company (TradEConnectUC.Configuration, TradEConnectDC.ConfigurationDC).
CREATE TABLE IF NOT EXISTS ttec_configuration_code (
  Company_CR_Number VARCHAR(20) NOT NULL PRIMARY KEY, Company_Name_1 VARCHAR(35), Company_Name_2 VARCHAR(35),
  Communication_Directory VARCHAR(255), GST_Rate VARCHAR(5), Time_Stamp DATETIME);
-- Main menu per account type (TradEConnectUC.UIMenu); menu_under_id is the parent item's menu_id, NULL at the top.
CREATE TABLE IF NOT EXISTS ttec_menu (
  Account_Type VARCHAR(10) NOT NULL, menu_id INTEGER NOT NULL, menu_caption VARCHAR(100), menu_under_id INTEGER,
  Menu_Order INTEGER, menu_shortcut VARCHAR(20), enabled INTEGER NOT NULL DEFAULT 1,
  PRIMARY KEY (Account_Type, menu_id));
-- Rights by number (TradEConnectDC.MenuDC.GetRightByID): Right_ID = the account type's base + the right's offset.
-- A right with Enabled = 0 is withheld: GetRightByID then answers its caption, and frmMain greys its tree nodes.
CREATE TABLE IF NOT EXISTS ttec_menu_rights (
  Right_ID INTEGER NOT NULL PRIMARY KEY, Account_Type VARCHAR(10), Right_Caption VARCHAR(100),
  Enabled INTEGER NOT NULL DEFAULT 1);
-- TradeNet mailbox that receives each kind of message (TradEConnectUC.RecipientMailbox).
CREATE TABLE IF NOT EXISTS ttec_recipient_mailbox (
  Module_Name VARCHAR(10) NOT NULL PRIMARY KEY, Primary_Recipient_Mailbox VARCHAR(20), Time_Stamp DATETIME);

-- First run: no company yet (IsConfigured is False until the administrator saves the system configuration).
INSERT INTO ttec_configuration_code (Company_CR_Number, Company_Name_1, Company_Name_2, Communication_Directory, GST_Rate)
  VALUES ('', '', '', NULL, '9');
INSERT INTO ttec_recipient_mailbox (Module_Name, Primary_Recipient_Mailbox) VALUES
  ('IPTDEC', 'TRADENET'), ('INPDEC', 'TRADENET'), ('OUTDEC', 'TRADENET'), ('TNPDEC', 'TRADENET'), ('COODEC', 'TRADENET');
-- The administrator: the password is stored as CalnoRixPassword.EncryptPassword of "ADMIN" (the login box upper-cases).
INSERT INTO ttec_account (User_ID, Password, Name_1, Role, Account_Type_For_Menu, Mailbox_ID, Mailbox_Type_For_Sequence,
  CR_Number, Serial_Key, DB_Ext_Path, User_Login_Status)
  VALUES ('ADMIN', '835D6DC88B708BC646D6DB82C853EF4182FABBD4A8DE59C213F2B5AB3AE7D9BE', 'Administrator', 'ADM', 'Admin',
  '', 'SEQRANGE_A', '', '', '', 0);
