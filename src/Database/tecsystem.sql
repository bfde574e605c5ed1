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
-- Users (TradEConnectUC.Account). User_Login_Status .. User_Last_Logout_DateTime are the columns frmMain.DatabaseUpgrades adds to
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
-- == model ==
-- TradEPermit.UC: one table per part class (PermitRecord maps JobNumber -> Job_Number), keyed by Job_Number, CR_Number, User_ID.
CREATE TABLE IF NOT EXISTS ttec_ted_trade_net_message (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Message_Type TEXT, Message_Status TEXT, Date_Created DATETIME,
  Permit_Print_Indicator INTEGER, Received_Interchange_Number TEXT, Task_ID TEXT);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_trade_net_message ON ttec_ted_trade_net_message (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_header (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Additional_Recipient_ID1 TEXT, Additional_Recipient_ID2 TEXT,
  Additional_Recipient_ID3 TEXT, Application_Type TEXT, Banker_Guarantee_Code TEXT,
  Certificate_Additional_Information1 TEXT, Certificate_Additional_Information2 TEXT,
  Certificate_Additional_Information3 TEXT, Certificate_Additional_Information4 TEXT,
  Certificate_Additional_Information5 TEXT, Declarant_ID TEXT, Declaration_Indicator INTEGER,
  Declaration_Type TEXT, Issuing_Authority_ID TEXT, Message_Reference TEXT, Message_Type TEXT,
  Previous_Permit_Number TEXT, Submission_Datetime DATETIME, UCR_Date TEXT, UCRID TEXT, UCR_Sequence TEXT,
  Duty_Exemption_Indicator INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_header ON ttec_ted_header (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_cargo (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Cargo_Packing_Type TEXT,
  Exhibition_Temporary_Import_Period DATETIME, Exhibition_Temporary_Import_Period_Start DATETIME,
  Receipt_Location_Code TEXT, Receipt_Location_Name_Address TEXT, Release_Location_Code TEXT,
  Release_Location_Name_Address TEXT, Removal_Start_Date DATETIME, Storage_Location_Code TEXT,
  Supply_Indicator INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_cargo ON ttec_ted_cargo (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_certificate (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Application_Product_Type TEXT, Currency_Code TEXT,
  Entry_Year INTEGER, GSP_Donor_Country TEXT, Preference_Content_Percent INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_certificate ON ttec_ted_certificate (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_certificate_details (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Certificate_Type TEXT, Copies_Numeric INTEGER,
  Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_certificate_details ON ttec_ted_certificate_details (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_certificate_details_others (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Details_Item TEXT, Details_Type TEXT, Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_certificate_details_others ON ttec_ted_certificate_details_others (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_summary (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Number_Of_Items INTEGER, Total_Amount_Payable REAL,
  Total_CIFFOB_Amount REAL, Total_Customs_Duty_Amount REAL, Total_Customs_Duty_Refund_Amount REAL,
  Total_Excise_Duty_Amount REAL, Total_Excise_Duty_Refund_Amount REAL, Total_Goods_Services_Tax_Amount REAL,
  Total_Goods_Services_Tax_Refund_Amount REAL, Total_Gross_Weight_UOM TEXT, Total_Gross_Weight_Value REAL,
  Total_Other_Tax_Amount REAL, Total_Other_Tax_Refund_Amount REAL, Total_Outer_Pack_UOM TEXT,
  Total_Outer_Pack_Value REAL);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_summary ON ttec_ted_summary (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_header_remarks (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Remarks TEXT, Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_header_remarks ON ttec_ted_header_remarks (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_header_customs_procedure_code (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Customs_Procedure_Code TEXT, Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_header_customs_procedure_code ON ttec_ted_header_customs_procedure_code (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_header_customs_processing_code (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Additional_Sequence_Number INTEGER, Processing_Code_One TEXT,
  Processing_Code_Three TEXT, Processing_Code_Two TEXT, Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_header_customs_processing_code ON ttec_ted_header_customs_processing_code (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_cargo_transport_equipment (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Equipment_ID TEXT, Equipment_Weight_Measure_Numeric INTEGER,
  Sequence_Number INTEGER, Size_Code TEXT, Size_Type_Code TEXT, Transport_Equipment_Seal_ID TEXT,
  Type_Code TEXT);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_cargo_transport_equipment ON ttec_ted_cargo_transport_equipment (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_transport (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Arrival_Date DATETIME, Departure_Date DATETIME,
  Direction TEXT, Discharge_Port TEXT, Final_Destination_Country TEXT, Loading_Final_Port TEXT,
  Loading_Next_Port TEXT, Loading_Port TEXT, MAWBOUCROBL_Number TEXT, Net_Register_Tonnage REAL,
  Sequence_Number INTEGER, Towing_Vessel_ID TEXT, Towing_Vessel_Name TEXT, Transport_ID TEXT,
  Transport_Mode_Code TEXT, Vessel_Location_Code TEXT, Vessel_Location_Name TEXT, Vessel_Name TEXT,
  Vessel_Nationality TEXT, Vessel_Type TEXT);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_transport ON ttec_ted_transport (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_party (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, City_Name TEXT, Country_Code TEXT, Country_Subentity TEXT,
  Country_Subentity_Code TEXT, IC_Number TEXT, Name1 TEXT, Party_Address1 TEXT, Party_Address2 TEXT,
  Party_Address3 TEXT, Party_CR_Number TEXT, Party_Name1 TEXT, Party_Name2 TEXT, Party_Name3 TEXT,
  Postal_Zone TEXT, Telephone_Number TEXT, Type TEXT);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_party ON ttec_ted_party (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_licence (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, ID_Number TEXT, Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_licence ON ttec_ted_licence (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_supporting_doc_ref (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Document_ID TEXT, File_Name TEXT, Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_supporting_doc_ref ON ttec_ted_supporting_doc_ref (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_invoice (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Freight_Charge_Amount REAL, Freight_Charge_Currency_Code TEXT,
  Freight_Charge_Exchange_Rate REAL, Freight_Charge_Percent REAL, Insurance_Charge_Amount REAL,
  Insurance_Charge_Currency_Code TEXT, Insurance_Charge_Exchange_Rate REAL, Insurance_Charge_Percent REAL,
  Invoice_Date DATETIME, Invoice_Number TEXT, Other_Taxable_Charge_Amount REAL,
  Other_Taxable_Charge_Currency_Code TEXT, Other_Taxable_Charge_Exchange_Rate REAL,
  Other_Taxable_Charge_Percent REAL, Sequence_Number INTEGER, Supplier_Manufacturer_Code TEXT,
  Supplier_Manufacturer_Name1 TEXT, Supplier_Manufacturer_Name2 TEXT, Total_Invoice_Amount REAL,
  Total_Invoice_Currency_Code TEXT, Total_Invoice_Exchange_Rate REAL, Unit_Price_Term_Type TEXT);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_invoice ON ttec_ted_invoice (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_item (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Alcohol_Percent_Quantity REAL, Brand_Name TEXT,
  CIFFOB_Amount REAL, Country_Origin TEXT, Current_Lot_Number TEXT, Customs_Duty_Rate_Amount REAL,
  Customs_Duty_Rate_UOM TEXT, Customs_Duty_Rate_Value REAL, Customs_Duty_Refund_Amount REAL,
  Dangerous_Goods_Indicator TEXT, Dutiable_Quantity REAL, Dutiable_UOM TEXT, Engine_Capacity_Code TEXT,
  Engine_Capacity_Value REAL, Excise_Duty_Rate_Amount REAL, Excise_Duty_Rate_UOM TEXT,
  Excise_Duty_Rate_Value REAL, Excise_Duty_Refund_Amount REAL, Goods_Services_Tax_Amount REAL,
  Goods_Services_Tax_Percent INTEGER, Goods_Services_Tax_Refund_Amount REAL, HS_Code TEXT,
  In_HAWBHUCRHBL_Number TEXT, In_MAWBOUCROBL_Number TEXT, In_Pack_Quantity INTEGER, In_Pack_UOM TEXT,
  Inmost_Pack_Quantity INTEGER, Inmost_Pack_UOM TEXT, Inner_Pack_Quantity INTEGER, Inner_Pack_UOM TEXT,
  Item_Invoice_Number TEXT, Item_Quantity REAL, Item_UOM TEXT, Last_Selling_Price_Amount REAL, Marking TEXT,
  Model_Description TEXT, Optional_Item_Charge_Amount REAL, Optional_Item_Charge_Currency_Code TEXT,
  Optional_Item_Charge_Exchange_Rate REAL, Original_Registration_Date DATETIME, Other_Tax_Amount REAL,
  Other_Tax_Rate_UOM TEXT, Other_Tax_Rate_Value REAL, Other_Tax_Refund_Amount REAL,
  Out_HAWBHUCRHBL_Number TEXT, Out_MAWBOUCROBL_Number TEXT, Outer_Pack_Quantity INTEGER, Outer_Pack_UOM TEXT,
  Preferential_Code TEXT, Previous_Lot_Number TEXT, Sequence_Number INTEGER, Total_Dutiable_Quantity REAL,
  Total_Dutiable_UOM TEXT, Unit_Price_Amount REAL, Unit_Price_Currency_Code TEXT,
  Unit_Price_Exchange_Rate REAL);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_item ON ttec_ted_item (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_item_certificate (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Item_Number INTEGER, Certificate_HS_Code TEXT,
  Content_Percent INTEGER, Item_Certificate_Quantity REAL, Item_Certificate_UOM TEXT,
  Item_Invoice_Date DATETIME, Item_Invoice_Number TEXT, Item_Value REAL, Manufacturing_Cost_Date DATETIME,
  Origin_Criterion1 TEXT, Origin_Criterion2 TEXT, Origin_Criterion3 TEXT, Textile_Category_Code TEXT,
  Textile_Quota_Quantity REAL, Textile_Quota_UOM TEXT);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_item_certificate ON ttec_ted_item_certificate (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_item_certificate_description (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Description1 TEXT, Description2 TEXT, Description3 TEXT,
  Description4 TEXT, Description5 TEXT, Description_Type TEXT, Item_Number INTEGER, Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_item_certificate_description ON ttec_ted_item_certificate_description (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_item_casc_product (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, CASC_Product_Code TEXT, CASC_Product_Quantity REAL,
  CASC_Product_UOM TEXT, Item_Number INTEGER, Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_item_casc_product ON ttec_ted_item_casc_product (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_item_casc_product_additional (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Additional_Sequence_Number INTEGER, CASC_Code_One TEXT,
  CASC_Code_Three TEXT, CASC_Code_Two TEXT, CASC_Product_Code TEXT, End_Use_Description1 TEXT,
  Item_Number INTEGER, Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_item_casc_product_additional ON ttec_ted_item_casc_product_additional (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_item_description (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Description1 TEXT, Description10 TEXT, Description11 TEXT,
  Description2 TEXT, Description3 TEXT, Description4 TEXT, Description5 TEXT, Description6 TEXT,
  Description7 TEXT, Description8 TEXT, Description9 TEXT, Description_Type TEXT, Item_Number INTEGER,
  Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_item_description ON ttec_ted_item_description (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_item_marks_and_numbers (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Item_Number INTEGER, Marks_And_Numbers TEXT,
  Sequence_Number INTEGER);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_item_marks_and_numbers ON ttec_ted_item_marks_and_numbers (Job_Number, CR_Number, User_ID);
CREATE TABLE IF NOT EXISTS ttec_ted_declaration_update (
  Job_Number TEXT, CR_Number TEXT, User_ID TEXT, Update_Indicator_Code TEXT);
CREATE INDEX IF NOT EXISTS ix_ttec_ted_declaration_update ON ttec_ted_declaration_update (Job_Number, CR_Number, User_ID);

-- == panels ==
-- Code tables (column names and order as frmMain.AHTN2022Tables' AHTN2022 tables and the code-update SQL use them); each _temp twin
-- stages TradeNet code updates with their OperationCode (ADD, UPD, DEL). The _ahtn2022/_ahtn2017 twins are made by the
-- start-up upgrade itself (frmMain.AHTN2022Tables CreateAHTN2022Tables and AlterAHTN2022Tables).
CREATE TABLE IF NOT EXISTS [ttec_casc_product_code_link_hs] ([Inhouse_Short_Code] CHAR(10) NOT NULL, [CASC_Product_Code] CHAR(17) NOT NULL, [CASC_Product_Quantity] FLOAT, [CASC_Product_UOM] CHAR(3), [Time_Stamp] DATETIME, [Description_1] CHAR, [Import_Indicator] INTEGER, [IM_Control_Departement] CHAR(512), [IM_CD_Description] CHAR, [Export_Indicator] INTEGER, [Ex_Control_Departement] CHAR(512), [Ex_CD_Description] CHAR, [Transhipment_Indicator] INTEGER, [TP_Control_Departement] CHAR(512), [TP_CD_Description] CHAR, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, PRIMARY KEY ([Inhouse_Short_Code], [CASC_Product_Code]));
CREATE TABLE IF NOT EXISTS [ttec_casc_product_code_link_hs_temp] ([Inhouse_Short_Code] CHAR(10), [CASC_Product_Code] CHAR(17), [CASC_Product_Quantity] FLOAT, [CASC_Product_UOM] CHAR(3), [Time_Stamp] DATETIME, [Description_1] CHAR, [Import_Indicator] INTEGER, [IM_Control_Departement] CHAR(512), [IM_CD_Description] CHAR, [Export_Indicator] INTEGER, [Ex_Control_Departement] CHAR(512), [Ex_CD_Description] CHAR, [Transhipment_Indicator] INTEGER, [TP_Control_Departement] CHAR(512), [TP_CD_Description] CHAR, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, [OperationCode] CHAR(3));
CREATE TABLE IF NOT EXISTS [ttec_harmonise_system_code] ([Inhouse_Short_Code] CHAR(10) NOT NULL, [HS_Code] CHAR(10) NOT NULL, [SITC_Code] CHAR(10), [Description_1] CHAR(50), [Description_2] CHAR(50), [Description_3] CHAR(50), [Description_4] CHAR(50), [HS_UOM] CHAR(3), [HS_Type] CHAR(1), [Six_Digit_AHTN_Indicator] INTEGER, [Brand] CHAR(35), [Model] CHAR(35), [Controlled_Indicator] INTEGER, [Import_Indicator] INTEGER, [Export_Indicator] INTEGER, [Transhipment_Indicator] INTEGER, [Duty_Rate_Description] CHAR(35), [Duty_Rate_UOM] CHAR(3), [Duty_Rate_Type] CHAR(1), [Duty_Rate_1_Full] FLOAT, [Duty_Rate_2_Excise] FLOAT, [Duty_Rate_3] FLOAT, [Preferential_Rate] FLOAT, [PO_Import_Indicator] INTEGER, [PO_Export_Indicator] INTEGER, [PO_Both_Indicator] INTEGER, [PO_Description] CHAR(500), [Time_Stamp] DATETIME, [Other_Tax_Rate] FLOAT, [IM_CA_Description] CHAR, [EX_CA_Description] CHAR, [TP_CA_Description] CHAR, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [Description_5] CHAR(50), [Description_6] CHAR(50), [Description_7] CHAR(50), [Description_8] CHAR(50), [Description_9] CHAR(50), [Description_10] CHAR(50), [Description_11] CHAR(50), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, PRIMARY KEY ([Inhouse_Short_Code]));
CREATE TABLE IF NOT EXISTS [ttec_harmonise_system_code_temp] ([Inhouse_Short_Code] CHAR(10), [HS_Code] CHAR(10), [SITC_Code] CHAR(10), [Description_1] CHAR(50), [Description_2] CHAR(50), [Description_3] CHAR(50), [Description_4] CHAR(50), [HS_UOM] CHAR(3), [HS_Type] CHAR(1), [Six_Digit_AHTN_Indicator] INTEGER, [Brand] CHAR(35), [Model] CHAR(35), [Controlled_Indicator] INTEGER, [Import_Indicator] INTEGER, [Export_Indicator] INTEGER, [Transhipment_Indicator] INTEGER, [Duty_Rate_Description] CHAR(35), [Duty_Rate_UOM] CHAR(3), [Duty_Rate_Type] CHAR(1), [Duty_Rate_1_Full] FLOAT, [Duty_Rate_2_Excise] FLOAT, [Duty_Rate_3] FLOAT, [Preferential_Rate] FLOAT, [PO_Import_Indicator] INTEGER, [PO_Export_Indicator] INTEGER, [PO_Both_Indicator] INTEGER, [PO_Description] CHAR(500), [Time_Stamp] DATETIME, [Other_Tax_Rate] FLOAT, [IM_CA_Description] CHAR, [EX_CA_Description] CHAR, [TP_CA_Description] CHAR, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [Description_5] CHAR(50), [Description_6] CHAR(50), [Description_7] CHAR(50), [Description_8] CHAR(50), [Description_9] CHAR(50), [Description_10] CHAR(50), [Description_11] CHAR(50), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, [OperationCode] CHAR(3));
CREATE TABLE IF NOT EXISTS [ttec_country_code] ([Country_Code] CHAR(2) NOT NULL, [Country_Name] CHAR(35), [PO_Import_Indicator] INTEGER, [PO_Export_Indicator] INTEGER, [PO_Both_Indicator] INTEGER, [PO_Description] CHAR(500), [Time_Stamp] DATETIME, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, PRIMARY KEY ([Country_Code]));
CREATE TABLE IF NOT EXISTS [ttec_country_code_temp] ([Country_Code] CHAR(2), [Country_Name] CHAR(35), [PO_Import_Indicator] INTEGER, [PO_Export_Indicator] INTEGER, [PO_Both_Indicator] INTEGER, [PO_Description] CHAR(500), [Time_Stamp] DATETIME, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, [OperationCode] CHAR(3));
CREATE TABLE IF NOT EXISTS [ttec_international_port_code] ([Port_Code] CHAR(5) NOT NULL, [Port_Name] CHAR(35), [PO_Import_Indicator] INTEGER, [PO_Export_Indicator] INTEGER, [PO_Both_Indicator] INTEGER, [PO_Description] CHAR(500), [Time_Stamp] DATETIME, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, PRIMARY KEY ([Port_Code]));
CREATE TABLE IF NOT EXISTS [ttec_international_port_code_temp] ([Port_Code] CHAR(5), [Port_Name] CHAR(35), [PO_Import_Indicator] INTEGER, [PO_Export_Indicator] INTEGER, [PO_Both_Indicator] INTEGER, [PO_Description] CHAR(500), [Time_Stamp] DATETIME, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, [OperationCode] CHAR(3));
CREATE TABLE IF NOT EXISTS [ttec_customs_procedure_code_link_hs] ([Inhouse_Short_Code] CHAR(10) NOT NULL, [AdditionalProcedureCode] CHAR(3) NOT NULL, [CustomsProcedureCode] CHAR(3) NOT NULL, [Description] CHAR(512), [Time_Stamp] DATETIME, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, PRIMARY KEY ([Inhouse_Short_Code], [AdditionalProcedureCode], [CustomsProcedureCode]));
CREATE TABLE IF NOT EXISTS [ttec_customs_procedure_code_link_hs_temp] ([Inhouse_Short_Code] CHAR(10), [AdditionalProcedureCode] CHAR(3), [CustomsProcedureCode] CHAR(3), [Description] CHAR(512), [Time_Stamp] DATETIME, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, [OperationCode] CHAR(3));
CREATE TABLE IF NOT EXISTS [ttec_singapore_place_code] ([Inhouse_Short_Code] CHAR(10) NOT NULL, [Place_Code] CHAR(10) NOT NULL, [Place_Description] CHAR(70), [Place_Name_Address_1] CHAR(35), [Place_Name_Address_2] CHAR(35), [Place_Name_Address_3] CHAR(35), [Place_Category] CHAR(10), [Time_Stamp] DATETIME, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, PRIMARY KEY ([Inhouse_Short_Code], [Place_Code]));
CREATE TABLE IF NOT EXISTS [ttec_singapore_place_code_temp] ([Inhouse_Short_Code] CHAR(10), [Place_Code] CHAR(10), [Place_Description] CHAR(70), [Place_Name_Address_1] CHAR(35), [Place_Name_Address_2] CHAR(35), [Place_Name_Address_3] CHAR(35), [Place_Category] CHAR(10), [Time_Stamp] DATETIME, [ReleaseNumber] CHAR(5), [ReleaseDate] DATETIME, [PreviousReleaseNumber] CHAR(5), [PreviousReleaseDate] DATETIME, [ReferenceID] CHAR(35), [EffectiveDate] DATETIME, [ExpiryDate] DATETIME, [OperationCode] CHAR(3));
CREATE TABLE IF NOT EXISTS [ttec_customs_processing_code_link_hs] ([Inhouse_Short_Code] CHAR(10) NOT NULL, [AdditionalProcedureCode] CHAR(3) NOT NULL, [CustomsProcedureCode] CHAR(3) NOT NULL, [ProcessingCodeOne] CHAR(3) NOT NULL, [ProcessingCodeTwo] CHAR(3), [ProcessingCodeThree] CHAR(3), [Time_Stamp] DATETIME, PRIMARY KEY ([Inhouse_Short_Code], [AdditionalProcedureCode], [CustomsProcedureCode], [ProcessingCodeOne]));
CREATE TABLE IF NOT EXISTS [ttec_permit_approval_code] ([CASC_Permit_Code] CHAR(3) NOT NULL PRIMARY KEY, [CASC_Permit_Condition] CHAR(60), [Time_Stamp] DATETIME);
CREATE TABLE IF NOT EXISTS [ttec_prohibition_order_type] ([PO_Type_Code] CHAR(3) NOT NULL PRIMARY KEY, [PO_Type_Description] CHAR(100), [Time_Stamp] DATETIME);
CREATE TABLE IF NOT EXISTS [ttec_unit_of_measurement_code] ([UOM_Code] CHAR(3) NOT NULL PRIMARY KEY, [UOM_Description] CHAR(100), [Time_Stamp] DATETIME);
CREATE TABLE IF NOT EXISTS [ttec_textile_category_code] ([Category_Code] CHAR(10) NOT NULL, [Country] CHAR(2) NOT NULL, [UOM] CHAR(3), [Quota_Indicator] INTEGER, [Desc_1] CHAR(50), [Desc_2] CHAR(50), [Desc_3] CHAR(50), [Desc_4] CHAR(50), [Desc_5] CHAR(50), [Desc_6] CHAR(50), [Desc_7] CHAR(50), [Desc_8] CHAR(50), [Desc_9] CHAR(50), [Desc_10] CHAR(50), [Desc_11] CHAR(50), [Desc_12] CHAR(50), [Desc_13] CHAR(50), [Time_Stamp] DATETIME, PRIMARY KEY ([Category_Code], [Country]));
CREATE TABLE IF NOT EXISTS [ttec_party_trader] ([Inhouse_Short_Code] CHAR(17) NOT NULL PRIMARY KEY, [Company_CR_Number] CHAR(12), [Company_Name_1] CHAR(35), [Company_Name_2] CHAR(35), [Company_Name_3] CHAR(35), [Company_Address_1] CHAR(35), [Company_Address_2] CHAR(35), [Company_Address_3] CHAR(35), [ME_Indicator] INTEGER, [BG_Indicator] CHAR(1), [IBG_Indicator] INTEGER, [Sea_Carrier_Indicator] INTEGER, [Air_Carrier_Indicator] INTEGER, [Consignee_Indicator] INTEGER, [Importer_Indicator] INTEGER, [Exporter_Indicator] INTEGER, [Supplier_Manufacturer_Indicator] INTEGER, [Claimant_Indicator] INTEGER, [End_User_Indicator] INTEGER, [Freight_Forwarder_Indicator] INTEGER, [Supplier_Importer_Relationship] CHAR(1), [Supplier_Manufacturer_Code] CHAR(17), [Contact_Person_Title] CHAR(35), [Contact_Person_Name_1] CHAR(35), [Contact_Person_Name_2] CHAR(35), [Contact_Person_Name_3] CHAR(35), [Contact_Person_Nationality] CHAR(2), [Contact_Person_IC_Number] CHAR(20), [Contact_Person_Telephone_Number] CHAR(20), [Contact_Person_Handphone_Number] CHAR(20), [Contact_Person_Fax_Number] CHAR(20), [Contact_Person_Mailbox] CHAR(20), [Contact_Person_Email] CHAR(70), [Remarks] CHAR(512), [Time_Stamp] DATETIME);
CREATE TABLE IF NOT EXISTS [ttec_uen_party_trader] ([Inhouse_Short_Code] CHAR(17) NOT NULL PRIMARY KEY, [Company_CR_Number] CHAR(12), [Company_Name_1] CHAR(35), [Company_Name_2] CHAR(35), [Company_Name_3] CHAR(35), [Company_Address_1] CHAR(35), [Company_Address_2] CHAR(35), [Company_Address_3] CHAR(35), [ME_Indicator] INTEGER, [BG_Indicator] CHAR(1), [IBG_Indicator] INTEGER, [Sea_Carrier_Indicator] INTEGER, [Air_Carrier_Indicator] INTEGER, [Consignee_Indicator] INTEGER, [Importer_Indicator] INTEGER, [Exporter_Indicator] INTEGER, [Supplier_Manufacturer_Indicator] INTEGER, [Claimant_Indicator] INTEGER, [End_User_Indicator] INTEGER, [Freight_Forwarder_Indicator] INTEGER, [Supplier_Importer_Relationship] CHAR(1), [Supplier_Manufacturer_Code] CHAR(17), [Contact_Person_Title] CHAR(35), [Contact_Person_Name_1] CHAR(35), [Contact_Person_Name_2] CHAR(35), [Contact_Person_Name_3] CHAR(35), [Contact_Person_Nationality] CHAR(2), [Contact_Person_IC_Number] CHAR(20), [Contact_Person_Telephone_Number] CHAR(20), [Contact_Person_Handphone_Number] CHAR(20), [Contact_Person_Fax_Number] CHAR(20), [Contact_Person_Mailbox] CHAR(20), [Contact_Person_Email] CHAR(70), [Remarks] CHAR(512), [Time_Stamp] DATETIME);
-- Exchange rates: the current list, and the rates it replaced (Time_Stamp = when they moved to the old list).
CREATE TABLE IF NOT EXISTS [ttec_currency_exchange_rate] ([Currency_Code] CHAR(3) NOT NULL PRIMARY KEY, [Currency_Name] CHAR(50), [Exchange_Rate] FLOAT, [EffectiveDate] DATETIME, [Time_Stamp] DATETIME);
CREATE TABLE IF NOT EXISTS [ttec_currency_exchange_rate_old] ([Currency_Code] CHAR(3) NOT NULL, [Currency_Name] CHAR(50), [Exchange_Rate] FLOAT, [EffectiveDate] DATETIME, [Time_Stamp] DATETIME);
-- == backup ==
CREATE TABLE IF NOT EXISTS ttec_ted_database_maintainence (
  Backup_Time DATETIME, Scan_Indicator INTEGER, BackUp_Location TEXT, ManualBK_Indicator INTEGER);
INSERT INTO ttec_ted_database_maintainence (Backup_Time, Scan_Indicator, BackUp_Location, ManualBK_Indicator) VALUES (NULL, 0, '', 0);
-- == shell ==
-- The main menu of the administrator's account type: captions exactly as frmMain.mnuTradEConnect_Click routes them.
INSERT INTO ttec_menu (Account_Type, menu_id, menu_caption, menu_under_id, Menu_Order, menu_shortcut, enabled) VALUES
  ('Admin', 1, '&File', NULL, 1, '', 1),
  ('Admin', 2, 'E&xit', 1, 1, 'CtrlQ', 1),
  ('Admin', 3, '&Declaration', NULL, 3, '', 1),
  ('Admin', 4, '&IPTDEC - In Payment Declaration', 3, 1, '', 1),
  ('Admin', 5, 'I&NPDEC - In Non Payment Declaration', 3, 2, '', 1),
  ('Admin', 6, '&OUTDEC - Outward Declaration', 3, 3, '', 1),
  ('Admin', 7, '&TNPDEC - Transhipment/Movement Declaration', 3, 4, '', 1),
  ('Admin', 8, '&COODEC - Stand-alone Certificate of Origin Declaration', 3, 5, '', 1),
  ('Admin', 9, '&Update Permit', NULL, 9, '', 1),
  ('Admin', 10, '&IPTUPD - In Payment Permit Amendment', 9, 1, '', 1),
  ('Admin', 11, 'I&NPUPD - In Non Payment Permit Amendment', 9, 2, '', 1),
  ('Admin', 12, '&OUTUPD - Outward Permit Amendment', 9, 3, '', 1),
  ('Admin', 13, '&TNPUPD - Transhipment/Movement Permit Amendment', 9, 4, '', 1),
  ('Admin', 14, '&IPTUPD - In Payment Permit Refund', 9, 5, '', 1),
  ('Admin', 15, '&IPTUPD - In Payment Permit Amendment and Refund', 9, 6, '', 1),
  ('Admin', 16, '&IPTUPD - In Payment Permit Cancellation', 9, 7, '', 1),
  ('Admin', 17, 'I&NPUPD - In Non Payment Permit Cancellation', 9, 8, '', 1),
  ('Admin', 18, '&OUTUPD - Outward Permit Cancellation', 9, 9, '', 1),
  ('Admin', 19, '&TNPUPD - Transhipment Permit Cancellation', 9, 10, '', 1),
  ('Admin', 20, '&Explorer', NULL, 20, '', 1),
  ('Admin', 21, 'IPTDEC - In Payment Declaration Explorer', 20, 1, '', 1),
  ('Admin', 22, 'IPTUPD - In Payment Update Declaration Explorer', 20, 2, '', 1),
  ('Admin', 23, 'IPTPMT - In Payment Permit Explorer', 20, 3, '', 1),
  ('Admin', 24, 'IPTUPT - In Payment Update Permit Explorer', 20, 4, '', 1),
  ('Admin', 25, 'INPDEC - In Non Payment Declaration Explorer', 20, 5, '', 1),
  ('Admin', 26, 'INPUPD - In Non Payment Update Declaration Explorer', 20, 6, '', 1),
  ('Admin', 27, 'INPPMT - In Non Payment Permit Explorer', 20, 7, '', 1),
  ('Admin', 28, 'INPUPT - In Non Payment Update Permit Explorer', 20, 8, '', 1),
  ('Admin', 29, 'OUTDEC - Outward Declaration Explorer', 20, 9, '', 1),
  ('Admin', 30, 'OUTUPD - Outward Update Declaration Explorer', 20, 10, '', 1),
  ('Admin', 31, 'OUTPMT - Outward Permit Explorer', 20, 11, '', 1),
  ('Admin', 32, 'OUTUPT - Outward Update Permit Explorer', 20, 12, '', 1),
  ('Admin', 33, 'TNPDEC - Transhipment/Movement Declaration Explorer', 20, 13, '', 1),
  ('Admin', 34, 'TNPUPD - Transhipment/Movement Update Declaration Explorer', 20, 14, '', 1),
  ('Admin', 35, 'TNPPMT - Transhipment/Movement Permit Explorer', 20, 15, '', 1),
  ('Admin', 36, 'TNPUPT - Transhipment/Movement Update Permit Explorer', 20, 16, '', 1),
  ('Admin', 37, 'COODEC - Certificate of Origin Declaration Explorer', 20, 17, '', 1),
  ('Admin', 38, 'COODCI - Certificate of Origin Permit Explorer', 20, 18, '', 1),
  ('Admin', 39, 'Duplicate IPTDEC/IPTPMT', 20, 19, '', 1),
  ('Admin', 40, 'Duplicate INPDEC/INPPMT', 20, 20, '', 1),
  ('Admin', 41, 'Duplicate OUTDEC/OUTPMT', 20, 21, '', 1),
  ('Admin', 42, 'Duplicate TNPDEC/TNPPMT', 20, 22, '', 1),
  ('Admin', 43, 'IPT CCP Explorer', 20, 23, '', 1),
  ('Admin', 44, 'INP CCP Explorer', 20, 24, '', 1),
  ('Admin', 45, 'OUT CCP Explorer', 20, 25, '', 1),
  ('Admin', 46, 'TNP CCP Explorer', 20, 26, '', 1),
  ('Admin', 47, 'COO CCP Explorer', 20, 27, '', 1),
  ('Admin', 48, 'CCP Status Explorer', 20, 28, '', 1),
  ('Admin', 49, '&In-Tray Explorer', 20, 29, '', 1),
  ('Admin', 50, 'TradeNet Messages', 20, 30, '', 1),
  ('Admin', 51, '&Communication', NULL, 51, '', 1),
  ('Admin', 52, '&Send', 51, 1, '', 1),
  ('Admin', 53, '&Receive', 51, 2, '', 1),
  ('Admin', 54, 'Reset &Send Status', 51, 3, '', 1),
  ('Admin', 55, '&Communication Program', 51, 4, '', 1),
  ('Admin', 56, 'CC&N Export', 51, 5, '', 1),
  ('Admin', 57, '&Maintenance', NULL, 57, '', 1),
  ('Admin', 58, 'Party/Trader Profile', 57, 1, '', 1),
  ('Admin', 59, 'UEN Party/Trader Profile', 57, 2, '', 1),
  ('Admin', 60, 'Current Exchange Rate', 57, 3, '', 1),
  ('Admin', 61, 'Old Exchange Rate', 57, 4, '', 1),
  ('Admin', 62, 'Harmonise System Code', 57, 5, '', 1),
  ('Admin', 63, 'Singapore Place Code', 57, 6, '', 1),
  ('Admin', 64, 'Textile Category Code', 57, 7, '', 1),
  ('Admin', 65, 'Country Code', 57, 8, '', 1),
  ('Admin', 66, 'Unit of Measurement Code', 57, 9, '', 1),
  ('Admin', 67, 'Port Code', 57, 10, '', 1),
  ('Admin', 68, 'PO Type Code', 57, 11, '', 1),
  ('Admin', 69, 'CASC Product Code', 57, 12, '', 1),
  ('Admin', 70, 'Permit Condition Code', 57, 13, '', 1),
  ('Admin', 71, 'Customs Procedure Code', 57, 14, '', 1),
  ('Admin', 72, 'User Profile', 57, 15, '', 1),
  ('Admin', 73, '&System Configuration', 57, 16, '', 1),
  ('Admin', 74, '&User Maintenance', 57, 17, '', 1),
  ('Admin', 75, '&Reports', NULL, 75, '', 1),
  ('Admin', 76, '&GST/Duty Payment Report', 75, 1, '', 1),
  ('Admin', 77, '&Submitted Declaration Report', 75, 2, '', 1),
  ('Admin', 78, '&Update Report', 75, 3, '', 1),
  ('Admin', 79, '&Audit Trail Report', 75, 4, '', 1),
  ('Admin', 80, 'User S&tatistics Report', 75, 5, '', 1),
  ('Admin', 81, '&Permit Conditions Report', 75, 6, '', 1),
  ('Admin', 82, '&Reply Status Report', 75, 7, '', 1),
  ('Admin', 83, '&Customs Common Codes Report', 75, 8, '', 1),
  ('Admin', 84, '&Tools', NULL, 84, '', 1),
  ('Admin', 85, '&Archive/Restore', 84, 1, '', 1),
  ('Admin', 103, '&Archive', 85, 1, '', 1),
  ('Admin', 104, '&Restore', 85, 2, '', 1),
  ('Admin', 86, '&Database Backup/Tuning', 84, 2, '', 1),
  ('Admin', 87, '&Deletion By Date', 84, 3, '', 1),
  ('Admin', 88, '&Guidance', NULL, 88, '', 1),
  ('Admin', 89, 'IPT Message', 88, 1, '', 1),
  ('Admin', 90, '1. Overview of TradeNet ver 4.0', 88, 2, '', 1),
  ('Admin', 91, '2. Diagram for Import/Export/Transhipment In General', 88, 3, '', 1),
  ('Admin', 92, '3a. Flow Chart for Payment of GST or Duty/GST', 88, 4, '', 1),
  ('Admin', 93, '3b. Legend of Flow Chart for Payment of GST or Duty/GST', 88, 5, '', 1),
  ('Admin', 94, '4a. Chart for TradeNet ver 4.0 Message Processing', 88, 6, '', 1),
  ('Admin', 95, '4b. Legend of Chart for TradeNet ver 4.0 Message Processing', 88, 7, '', 1),
  ('Admin', 96, '5. Use of CASC Product Code/Sub CASC Product Code', 88, 8, '', 1),
  ('Admin', 97, '6. Mapping of TradeNet ver 3 to ver 4 Messages', 88, 9, '', 1),
  ('Admin', 98, '&Help', NULL, 98, '', 1),
  ('Admin', 99, '&Activation Key', 98, 1, '', 1),
  ('Admin', 100, 'Change &Program Password', 98, 2, '', 1),
  ('Admin', 101, '&Technical Support', 98, 3, '', 1),
  ('Admin', 102, '&About iTradeConnect', 98, 4, '', 1);
-- The tree rights (MenuDC.GetRightByID: account type base + offset); all granted to the administrator's type.
INSERT INTO ttec_menu_rights (Right_ID, Account_Type, Right_Caption, Enabled) VALUES
  (29, 'Admin', '&IPTDEC/IPTPMT - In Payment Declaration/Permit', 1),
  (30, 'Admin', 'I&NPDEC/INPPMT - In Non Payment Declaration/Permit', 1),
  (31, 'Admin', '&OUTDEC/OUTPMT - Outward Declaration/Permit', 1),
  (32, 'Admin', '&TNPDEC/TNPPMT - Transhipment Declaration/Permit', 1),
  (35, 'Admin', '&IPTDEC/IPTUPD - In Payment Declaration/ Update Permit', 1),
  (36, 'Admin', 'I&NPDEC/INPUPD - In Non Payment Declaration/ Update Permit', 1),
  (37, 'Admin', '&OUTDEC/OUTUPD - Outward Declaration/ Update Permit', 1),
  (38, 'Admin', '&TNPDEC/TNPUPD - Transhipment Declaration/ Update Permit', 1),
  (39, 'Admin', '&COODEC/COODCI - Stand-alone Certificate Of Origin Declaration/Permit', 1);
