' Prepares and performs a one-time switch of the harmonised system code tables to an AHTN 2022
' set, on either SQL Server Express or SQLite. CreateAHTN2022Tables adds empty _ahtn2022 copies of
' the HS code table and the product code link table. ImportAHTN2022HSCodes fills the HS code copy
' from a DataTable inside a caller's SQL Server transaction. AlterAHTN2022Tables then renames the
' live tables to _ahtn2017 and gives the _ahtn2022 tables the live names. Because the import
' writes to the _ahtn2022 name, it has to run after the create and before the rename. The create
' and rename steps each check for an empty marker file in the system directory and write it after
' their work, so once one has succeeded it does nothing on later calls.
Imports TradEConnect.TradEConnectDC
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Data.SqlClient
Imports System.IO
Imports System.Management
Imports System.DirectoryServices
Imports CalnoRix.ArchiveRestore
Imports CalnoRix.Utilities
Imports TradEConnect.Codes
Imports TradEConnect.Account
Imports TradEConnect.Configuration
Imports TradEConnect.Shared
Imports TradEConnect.TradEPermit.Outward
Imports TradEConnect.TradEPermit.InPayment
Imports TradEConnect.TradEPermit.InNonPayment
Imports TradEConnect.TradEPermit.TranshipmentMovement
Imports TradEConnect.TradEPermit.Refund
Imports TradEConnect.TradEPermit.Cancel
Imports TradEConnect.TradEPermit.CCP
Imports TradEPermit.Codes
Imports TradEConnect.TradEPermit.Shortcut
Imports TradEConnect.Codes.HarmoniseSystemCode
Imports System.Data.SQLite
Imports TradEConnect.UI
Imports CalnoRix.Windows.Control
Partial Public Class frmMain
    Inherits Form

#Region "AHTN 2022"
    ''' <summary>
    ''' Replaces the whole contents of ttec_harmonise_system_code_ahtn2022 with the rows of dtTable,
    ''' using the caller's open connection and transaction. It never commits or rolls back, so the
    ''' caller decides whether the truncate and the inserts are kept. Column k of each row feeds
    ''' parameter k, so dtTable must hold the values in the same order as the INSERT column list,
    ''' with at least 46 columns. Column 27 is never read. Returns True when every row up to the
    ''' stop row is inserted, and False after logging any exception.
    ''' </summary>
    Private Function ImportAHTN2022HSCodes(ByVal dtTable As DataTable, ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction) As Boolean
        Dim destCmd As SqlCommand
        Dim j As Integer
        Try
            destCmd = New SqlCommand
            ' TRUNCATE runs in the same transaction as the inserts. On SQL Server, a rollback by
            ' the caller therefore restores the previous rows as well.
            destCmd = New SqlCommand("truncate table ttec_harmonise_system_code_ahtn2022", destConnection)
            destCmd.Transaction = trans
            destCmd.ExecuteNonQuery()
            destCmd = Nothing

            ' The column list, the VALUES list and the parameters added below must stay in the
            ' same order, because the loop sets parameters by position rather than by name.
            Dim sqlQuery As String = "INSERT INTO ttec_harmonise_system_code_ahtn2022 ( Inhouse_Short_Code, " & _
            "HS_Code, SITC_Code, Description_1, Description_2, Description_3, Description_4, HS_UOM, " & _
            "HS_Type, Six_Digit_AHTN_Indicator, Brand, Model, Controlled_Indicator, Import_Indicator, " & _
            "Export_Indicator, Transhipment_Indicator, Duty_Rate_Description, Duty_Rate_UOM, " & _
            "Duty_Rate_Type, Duty_Rate_1_Full, Duty_Rate_2_Excise, Duty_Rate_3, Preferential_Rate, " & _
            "PO_Import_Indicator, PO_Export_Indicator, PO_Both_Indicator, PO_Description, " & _
            "Time_Stamp, Other_Tax_Rate, IM_CA_Description, EX_CA_Description, TP_CA_Description, " & _
            "ReleaseNumber, ReleaseDate, PreviousReleaseNumber, PreviousReleaseDate, ReferenceID, " & _
            "Description_5, Description_6,  Description_7, Description_8, Description_9, " & _
            "Description_10, Description_11,EffectiveDate, ExpiryDate)  " & _
            "VALUES ( @Inhouse_Short_Code, @HS_Code, @SITC_Code, @Description_1, @Description_2, " & _
            "@Description_3, @Description_4, @HS_UOM, @HS_Type, @Six_Digit_AHTN_Indicator, @Brand, " & _
            "@Model, @Controlled_Indicator, @Import_Indicator, @Export_Indicator, @Transhipment_Indicator, " & _
            "@Duty_Rate_Description, @Duty_Rate_UOM, @Duty_Rate_Type, @Duty_Rate_1_Full, @Duty_Rate_2_Excise, " & _
            "@Duty_Rate_3, @Preferential_Rate,  @PO_Import_Indicator, @PO_Export_Indicator, @PO_Both_Indicator, " & _
            " @PO_Description, @Time_Stamp, @Other_Tax_Rate, @IM_CA_Description, @EX_CA_Description, " & _
            "@TP_CA_Description, @ReleaseNumber, @ReleaseDate, @PreviousReleaseNumber, @PreviousReleaseDate, " & _
            "@ReferenceID, @Description_5, @Description_6, @Description_7,  @Description_8, @Description_9, " & _
            "@Description_10, @Description_11,@EffectiveDate, @ExpiryDate)"

            destCmd = New SqlCommand(sqlQuery, destConnection)
            destCmd.Transaction = trans
            ' A timeout of 0 lets each command wait without limit, so a slow server does not abort
            ' a long import partway.
            destCmd.CommandTimeout = 0
            destCmd.CommandType = CommandType.Text

            ' These calls create the 46 parameters in position order. The loop overwrites every
            ' one of them for each row, except Time_Stamp at position 27. Adding or removing a
            ' column means changing the INSERT text, this list and the case positions together.
            destCmd.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@HS_Code", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@SITC_Code", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Description_1", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Description_2", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Description_3", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Description_4", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@HS_UOM", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@HS_Type", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Six_Digit_AHTN_Indicator", SqlDbType.TinyInt)
            destCmd.Parameters.AddWithValue("@Brand", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Model", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Controlled_Indicator", SqlDbType.TinyInt)
            destCmd.Parameters.AddWithValue("@Import_Indicator", SqlDbType.TinyInt)
            destCmd.Parameters.AddWithValue("@Export_Indicator", SqlDbType.TinyInt)
            destCmd.Parameters.AddWithValue("@Transhipment_Indicator", SqlDbType.TinyInt)
            destCmd.Parameters.AddWithValue("@Duty_Rate_Description", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Duty_Rate_UOM", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Duty_Rate_Type", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Duty_Rate_1_Full", SqlDbType.Decimal)
            destCmd.Parameters.AddWithValue("@Duty_Rate_2_Excise", SqlDbType.Decimal)
            destCmd.Parameters.AddWithValue("@Duty_Rate_3", SqlDbType.Decimal)
            destCmd.Parameters.AddWithValue("@Preferential_Rate", SqlDbType.Decimal)
            destCmd.Parameters.AddWithValue("@PO_Import_Indicator", SqlDbType.TinyInt)
            destCmd.Parameters.AddWithValue("@PO_Export_Indicator", SqlDbType.TinyInt)
            destCmd.Parameters.AddWithValue("@PO_Both_Indicator", SqlDbType.TinyInt)
            destCmd.Parameters.AddWithValue("@PO_Description", SqlDbType.VarChar)
            ' Date.Now is read once, here, so every row of one import carries the same Time_Stamp:
            ' the moment the command was built.
            destCmd.Parameters.AddWithValue("@Time_Stamp", Date.Now)
            destCmd.Parameters.AddWithValue("@Other_Tax_Rate", SqlDbType.Decimal)
            destCmd.Parameters.AddWithValue("@IM_CA_Description", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@EX_CA_Description", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@TP_CA_Description", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
            destCmd.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
            destCmd.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Description_5", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Description_6", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Description_7", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Description_8", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Description_9", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Description_10", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@Description_11", SqlDbType.VarChar)
            destCmd.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
            destCmd.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)
            ' The same command is reused for every row. A failure on row n leaves the rows before
            ' it inside the caller's transaction.
            Dim k As Integer = 0
            For Each row As DataRow In dtTable.Rows
                ' The comparison matches both a DBNull cell and an empty text cell. The first row
                ' whose first cell is null or empty ends the import, and later rows are ignored
                ' even if they are filled.
                If row(0).ToString = DBNull.Value.ToString Then
                    Exit For
                End If
                ' k restarts at 0 for each row and steps to 45, one pass per parameter. Select
                ' Case compares the integer k with the quoted labels as numbers, so k = 19 matches
                ' "19".
                k = 0
                Do
                    Select Case k
                        ' Positions 19 to 22 are the four duty and preferential rates, converted
                        ' with CDec. An empty or non-numeric cell throws, which ends the import
                        ' with False. SQL Server stores these as decimal(8,4), so 5 is kept as
                        ' 5.0000, and a value of 10000 or more fails with an overflow.
                        Case "19", "20", "21", "22"
                            destCmd.Parameters(k).Value = CDec(Trim(row(k)))
                        ' Positions 0 and 1 are Inhouse_Short_Code and HS_Code. A code shorter
                        ' than eight characters is zero-padded on the left, so a trimmed "1234567"
                        ' becomes "01234567" and an empty HS_Code becomes "00000000". A code of
                        ' eight or more characters is sent trimmed, and the varchar(10) columns
                        ' reject anything over ten.
                        Case "0", "1"
                            If Trim(row(k).ToString).Length < 8 Then
                                destCmd.Parameters(k).Value = Trim(row(k).ToString).PadLeft(8, "0"c)
                            Else
                                destCmd.Parameters(k).Value = Trim(row(k))
                            End If
                        ' Position 27 is Time_Stamp. It is skipped, so the Date.Now given when
                        ' the parameter was added is kept.
                        ' Positions 33, 35, 44 and 45 are the release, previous release,
                        ' effective and expiry dates. An empty cell is sent as a database NULL,
                        ' because CDate cannot convert an empty string.
                        Case "27"
                        Case "33", "35", "44", "45"
                            If Trim(row(k).ToString) = String.Empty Then
                                destCmd.Parameters(k).Value = DBNull.Value
                            Else
                                ' CDate parses text with the current culture, so the same cell
                                ' text can give a different date, or fail, on machines with
                                ' different regional settings.
                                destCmd.Parameters(k).Value = CDate(Trim(row(k)))
                            End If
                        ' Position 28 is Other_Tax_Rate. An empty cell is sent as a database
                        ' NULL, because an empty string cannot convert to a decimal.
                        Case "28"
                            If Trim(row(k).ToString) = String.Empty Then
                                destCmd.Parameters(k).Value = DBNull.Value
                            Else
                                destCmd.Parameters(k).Value = Trim(row(k))
                            End If
                        ' Every other position is sent as
                        ' trimmed text. A null cell becomes an empty string rather than a
                        ' database NULL, so column defaults such as the indicator zeros are
                        ' not applied.
                        Case Else
                            If row(k).ToString = DBNull.Value.ToString Then
                                destCmd.Parameters(k).Value = String.Empty
                            Else
                                destCmd.Parameters(k).Value = Trim(row(k))
                            End If

                    End Select
                    ' The loop ends after k = 45. This bound must match the number of parameters
                    ' added above.
                    k += 1
                Loop Until k > 45

                ' One INSERT per row. Inhouse_Short_Code is the table's primary key, so "1234567"
                ' and "01234567" collide after padding: the second insert fails and the method
                ' returns False. Text longer than a column's size, such as over 50 characters in a
                ' Description, also makes the insert fail.
                destCmd.ExecuteNonQuery()
                j += 1
            Next
            destCmd = Nothing
            ' True is returned without committing. The truncate and the inserts become permanent
            ' only when the caller commits trans.
            Return True
        Catch ex As Exception
            ' The exception is logged and reported as False. Whatever the transaction already
            ' holds is left for the caller to roll back or keep.
            TradEConnectDC.ErrorDatabase.LogException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates empty ttec_casc_product_code_link_hs_ahtn2022 and
    ''' ttec_harmonise_system_code_ahtn2022 tables in the configured database. The empty file
    ''' AHTN2022CreateTables.txt in the system directory records success. If that file exists, the
    ''' method returns True without connecting, and it is written only when isCreated ends True. A
    ''' database type other than SQLEXPRESS or SQLite leaves isCreated at its default False, so
    ''' nothing is created, no marker is written and False is returned.
    ''' </summary>
    Private Function CreateAHTN2022Tables() As Boolean
        If Not File.Exists(CalnoRixRegReader.getSystemDirectory() & "AHTN2022CreateTables.txt") Then
            Dim database As String = CalnoRixRegReader.getDatabaseType
            Dim retVal As Integer
            Dim isCreated As Boolean
            Dim sqlConnection As SqlConnection
            Dim sqlCmd As SqlCommand
            Dim sqlTrans As SqlTransaction
            Dim Query As String
            Select Case database
                Case "SQLEXPRESS"
                    Dim connection As String = CalnoRixRegReader.getConnString(database, "")
                    sqlConnection = New SqlConnection(connection)
                    sqlCmd = New SqlCommand
                    Try
                        sqlConnection.Open()
                        ' Both tables are created in one transaction. If either CREATE fails,
                        ' disposing the connection rolls back both, so the next run starts clean.
                        sqlTrans = sqlConnection.BeginTransaction()
                        With sqlCmd
                            .Connection = sqlConnection
                            .Transaction = sqlTrans
                            .CommandTimeout = 120
                            ' The link table is keyed on the pair Inhouse_Short_Code and
                            ' CASC_Product_Code. One short code may therefore link to many product
                            ' codes, but each pair only once. FILLFACTOR 80 leaves a fifth of each
                            ' index leaf page free when the index is built.
                            Query = "CREATE TABLE [ttec_casc_product_code_link_hs_ahtn2022](" &
                            "[Inhouse_Short_Code] [varchar](10) NOT NULL," &
                            "[CASC_Product_Code] [varchar](17) NOT NULL," &
                            "[CASC_Product_Quantity] [decimal](16, 4) NULL," &
                            "[CASC_Product_UOM] [varchar](3) NULL," &
                            "[Time_Stamp] [datetime] NULL," &
                            "	[Description_1] [varchar](1024) NULL," &
                            "[Import_Indicator] [tinyint] NULL," &
                            "[IM_Control_Departement] [varchar](512) NULL," &
                            "[IM_CD_Description] [varchar](1024) NULL," &
                            "[Export_Indicator] [tinyint] NULL," &
                            "[Ex_Control_Departement] [varchar](512) NULL," &
                            "[Ex_CD_Description] [varchar](1024) NULL," &
                            "	[Transhipment_Indicator] [tinyint] NULL," &
                            "[TP_Control_Departement] [varchar](512) NULL," &
                            "	[TP_CD_Description] [varchar](1024) NULL," &
                            "[ReleaseNumber] [varchar](5) NULL," &
                            "[ReleaseDate] [datetime] NULL," &
                            "[PreviousReleaseNumber] [varchar](5) NULL," &
                            "[PreviousReleaseDate] [datetime] NULL," &
                            "[ReferenceID] [varchar](35) NULL," &
                            "[EffectiveDate] [datetime] NULL," &
                            "[ExpiryDate] [datetime] NULL," &
                            "CONSTRAINT [PK_ttec_casc_product_code_link_hs_ahtn2022] PRIMARY KEY CLUSTERED " &
                            "(" &
                            "[Inhouse_Short_Code] ASC, " &
                            "[CASC_Product_Code] ASC" &
                            ") WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON, FILLFACTOR = 80) ON [PRIMARY]" &
                            ") ON [PRIMARY]"
                            .CommandText = Query
                            retVal = .ExecuteNonQuery
                        End With
                        ' ExecuteNonQuery returns -1 for a DDL statement, so -1 here means the
                        ' CREATE ran. isCreated is set by either table, and the Catch clears it
                        ' if either CREATE throws.
                        If retVal = -1 Then
                            isCreated = True
                        End If
                        ' A fresh command runs the second CREATE, still on the same connection and
                        ' transaction, so both tables commit or fail together.
                        sqlCmd = New SqlCommand
                        With sqlCmd
                            .Connection = sqlConnection
                            .Transaction = sqlTrans
                            .CommandTimeout = 120
                            ' The HS code table is keyed on Inhouse_Short_Code alone, which is why
                            ' the import cannot load two rows with the same padded short code. The
                            ' sizes here (varchar(50) descriptions, decimal(8,4) rates) are the
                            ' limits the import's values must fit.
                            Query = "CREATE TABLE [ttec_harmonise_system_code_ahtn2022](" &
                            "[Inhouse_Short_Code] [varchar](10) NOT NULL," &
                            "[HS_Code] [varchar](10) NOT NULL," &
                            "[SITC_Code] [varchar](10) NULL," &
                            "[Description_1] [varchar](50) NULL," &
                            "[Description_2] [varchar](50) NULL," &
                            "[Description_3] [varchar](50) NULL," &
                            "[Description_4] [varchar](50) NULL," &
                            "[HS_UOM] [varchar](3) NULL," &
                            "[HS_Type] [varchar](1) NULL," &
                            "[Six_Digit_AHTN_Indicator] [tinyint] NULL CONSTRAINT [DF_ttec_harmonise_system_code_AHTN2022_Six_Digit_AHTN_Indicator]  DEFAULT ((0))," &
                            "[Brand] [varchar](35) NULL," &
                            "[Model] [varchar](35) NULL," &
                            "[Controlled_Indicator] [tinyint] NULL CONSTRAINT [DF_ttec_harmonise_system_code_AHTN2022_Controlled_Indicator]  DEFAULT ((0))," &
                            "[Import_Indicator] [tinyint] NULL CONSTRAINT [DF_ttec_harmonise_system_code_AHTN2022_Import_Indicator]  DEFAULT ((0))," &
                            "[Export_Indicator] [tinyint] NULL CONSTRAINT [DF_ttec_harmonise_system_code_AHTN2022_Export_Indicator]  DEFAULT ((0))," &
                            "[Transhipment_Indicator] [tinyint] NULL CONSTRAINT [DF_ttec_harmonise_system_code_AHTN2022_Transhipment_Indicator]  DEFAULT ((0))," &
                            "[Duty_Rate_Description] [varchar](35) NULL," &
                            "[Duty_Rate_UOM] [varchar](3) NULL," &
                            "[Duty_Rate_Type] [varchar](1) NULL," &
                            "[Duty_Rate_1_Full] [decimal](8, 4) NULL," &
                            "[Duty_Rate_2_Excise] [decimal](8, 4) NULL," &
                            "[Duty_Rate_3] [decimal](8, 4) NULL," &
                            "[Preferential_Rate] [decimal](8, 4) NULL," &
                            "[PO_Import_Indicator] [tinyint] NULL CONSTRAINT [DF_ttec_harmonise_system_code_AHTN2022_PO_Import_Indicator]  DEFAULT ((0))," &
                            "[PO_Export_Indicator] [tinyint] NULL CONSTRAINT [DF_ttec_harmonise_system_code_AHTN2022_PO_Export_Indicator]  DEFAULT ((0))," &
                            "[PO_Both_Indicator] [tinyint] NULL CONSTRAINT [DF_ttec_harmonise_system_code_AHTN2022_PO_Both_Indicator]  DEFAULT ((0))," &
                            "[PO_Description] [varchar](500) NULL," &
                            "[Time_Stamp] [datetime] NULL," &
                            "[Other_Tax_Rate] [decimal](8, 4) NULL," &
                            "[IM_CA_Description] [varchar](1024) NULL," &
                            "[EX_CA_Description] [varchar](1024) NULL," &
                            "[TP_CA_Description] [varchar](1024) NULL," &
                            "[ReleaseNumber] [varchar](5) NULL," &
                            "[ReleaseDate] [datetime] NULL," &
                            "[PreviousReleaseNumber] [varchar](5) NULL," &
                            "[PreviousReleaseDate] [datetime] NULL," &
                            "[ReferenceID] [varchar](35) NULL," &
                            "[Description_5] [varchar](50) NULL," &
                            "[Description_6] [varchar](50) NULL," &
                            "[Description_7] [varchar](50) NULL," &
                            "[Description_8] [varchar](50) NULL," &
                            "[Description_9] [varchar](50) NULL," &
                            "[Description_10] [varchar](50) NULL," &
                            "[Description_11] [varchar](50) NULL," &
                            "[EffectiveDate] [datetime] NULL," &
                            "[ExpiryDate] [datetime] NULL," &
                            "CONSTRAINT [PK_ttec_harmonise_system_code_ahtn2022] PRIMARY KEY CLUSTERED " &
                            "(" &
                            "[Inhouse_Short_Code] Asc" &
                            ") WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON, FILLFACTOR = 80) ON [PRIMARY]" &
                            ") ON [PRIMARY]"
                            .CommandText = Query
                            retVal = .ExecuteNonQuery
                        End With
                        If retVal = -1 Then
                            isCreated = True
                        End If
                        ' The commit is reached only after both CREATEs succeed. An exception
                        ' before this point skips it and goes to the Catch.
                        sqlTrans.Commit()
                        sqlConnection.Close()
                        sqlCmd.Dispose()
                    Catch ex As Exception
                        isCreated = False
                        ' The exception is logged only when the current user is in the built-in
                        ' Administrators role. For anyone else, the failure shows only as the
                        ' False result.
                        If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                            CalnoRixExceptionEvent.LogNoPrompt(ex)
                        End If
                    Finally
                        sqlConnection.Dispose()
                    End Try
                Case "SQLite"
                    Dim sqLiteConnection As SQLiteConnection
                    Dim connString As String = CalnoRixRegReader.getConnString(database, "")
                    sqLiteConnection = New SQLiteConnection(connString)
                    Dim sqlCommand As New SQLiteCommand
                    Dim sqLiteTrans As SQLiteTransaction
                    Try
                        sqLiteConnection.Open()
                        sqLiteTrans = sqLiteConnection.BeginTransaction()
                        With sqlCommand
                            .Connection = sqLiteConnection
                            .Transaction = sqLiteTrans
                            .CommandTimeout = 120
                            ' The SQLite tables keep the same column names and keys, but use CHAR,
                            ' INTEGER and FLOAT types. SQLite does not enforce declared CHAR
                            ' lengths, so the size limits of the SQL Server tables do not apply
                            ' here.
                            .CommandText = "CREATE TABLE [ttec_casc_product_code_link_hs_ahtn2022] " &
                "([Inhouse_Short_Code] CHAR(10) NOT NULL," &
                "[CASC_Product_Code] CHAR(17) NOT NULL, " &
                "[CASC_Product_Quantity] FLOAT, " &
                "[CASC_Product_UOM] CHAR(3), " &
                "[Time_Stamp] DATETIME," &
                "[Description_1] CHAR," &
                "[Import_Indicator] INTEGER, " &
                "[IM_Control_Departement] CHAR(512), " &
                "[IM_CD_Description] CHAR, " &
                "[Export_Indicator] INTEGER, " &
                "[Ex_Control_Departement] CHAR(512), " &
                "[Ex_CD_Description] CHAR, " &
                "[Transhipment_Indicator] INTEGER, " &
                "[TP_Control_Departement] CHAR(512), " &
                "[TP_CD_Description] CHAR, " &
                "[ReleaseNumber] CHAR(5), " &
                "[ReleaseDate] DATETIME, " &
                "[PreviousReleaseNumber] CHAR(5), " &
                "[PreviousReleaseDate] DATETIME, " &
                "[ReferenceID] CHAR(35), " &
                "[EffectiveDate] DATETIME, " &
                "[ExpiryDate] DATETIME, " &
                "CONSTRAINT [PK_ttec_casc_product_code_link_hs_ahtn2022] PRIMARY KEY ([Inhouse_Short_Code], [CASC_Product_Code]))"
                            .ExecuteNonQuery()
                        End With
                        If retVal = -1 Then
                            isCreated = True
                        End If
                        sqlCommand = New SQLiteCommand
                        With sqlCommand
                            .Connection = sqLiteConnection
                            .Transaction = sqLiteTrans
                            .CommandTimeout = 120
                            ' Unlike the SQL Server table, the indicator columns here have no
                            ' DEFAULT 0. A row inserted without them gets NULL.
                            .CommandText = "CREATE TABLE [ttec_harmonise_system_code_ahtn2022] " &
                "([Inhouse_Short_Code] CHAR(10) NOT NULL, " &
                "[HS_Code] CHAR(10) NOT NULL, " &
                "[SITC_Code] CHAR(10), [Description_1] CHAR(50), " &
                "[Description_2] CHAR(50)," &
                "[Description_3] CHAR(50)," &
                "[Description_4] CHAR(50)," &
                "[HS_UOM] CHAR(3)," &
                "[HS_Type] CHAR(1), " &
                "[Six_Digit_AHTN_Indicator] INTEGER, " &
                "[Brand] CHAR(35), " &
                "[Model] CHAR(35), " &
                "[Controlled_Indicator] INTEGER, " &
                "[Import_Indicator] INTEGER, " &
                "[Export_Indicator] INTEGER, " &
                "[Transhipment_Indicator] INTEGER, " &
                "[Duty_Rate_Description] CHAR(35), " &
                "[Duty_Rate_UOM] CHAR(3), " &
                "[Duty_Rate_Type] CHAR(1), " &
                "[Duty_Rate_1_Full] FLOAT, " &
                "[Duty_Rate_2_Excise] FLOAT, " &
                "[Duty_Rate_3] FLOAT, " &
                "[Preferential_Rate] FLOAT, " &
                "[PO_Import_Indicator] INTEGER, " &
                "[PO_Export_Indicator] INTEGER," &
                "[PO_Both_Indicator] INTEGER, " &
                "[PO_Description] CHAR(500)," &
                "[Time_Stamp] DATETIME, " &
                "[Other_Tax_Rate] FLOAT, " &
                "[IM_CA_Description] CHAR, " &
                "[EX_CA_Description] CHAR, " &
                "[TP_CA_Description] CHAR, " &
                "[ReleaseNumber] CHAR(5), " &
                "[ReleaseDate] DATETIME, " &
                "[PreviousReleaseNumber] CHAR(5), " &
                "[PreviousReleaseDate] DATETIME, " &
                "[ReferenceID] CHAR(35), " &
                "[Description_5] CHAR(50), " &
                "[Description_6] CHAR(50), " &
                "[Description_7] CHAR(50), " &
                "[Description_8] CHAR(50), " &
                "[Description_9] CHAR(50), " &
                "[Description_10] CHAR(50)," &
                "[Description_11] CHAR(50)," &
                "[EffectiveDate] DATETIME," &
                "[ExpiryDate] DATETIME," &
                "CONSTRAINT [PK_ttec_harmonise_system_code_ahtn2022] PRIMARY KEY ([Inhouse_Short_Code]))"
                            .ExecuteNonQuery()
                        End With
                        ' SQLite's DDL returns 0, not -1: reaching this line means both CREATEs ran.
                        isCreated = True
                        sqLiteTrans.Commit()
                        sqLiteConnection.Close()
                        sqlCommand.Dispose()
                    Catch ex As Exception
                        isCreated = False
                        ' The same Administrator-only logging rule applies as in the SQL Server
                        ' branch. The SQLite transaction is left uncommitted when either CREATE
                        ' fails.
                        If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                            CalnoRixExceptionEvent.LogNoPrompt(ex)
                        End If
                    Finally
                        sqLiteConnection.Dispose()
                    End Try
            End Select


            ' If either table already exists, its CREATE throws and isCreated is False, so the
            ' marker is not written. Every later call then tries again and returns False until the
            ' marker exists.
            If isCreated Then
                ' File.Create opens a stream to a new empty file. Dispose closes it at once, so
                ' the marker is not held open.
                File.Create(CalnoRixRegReader.getSystemDirectory() & "AHTN2022CreateTables.txt").Dispose()
            End If
            Return isCreated
        End If
        ' Reached only when the marker already exists. The tables are taken as created, and no
        ' connection is opened.
        Return True
    End Function
    ''' <summary>
    ''' Switches the live tables to the AHTN 2022 set by renaming. ttec_harmonise_system_code and
    ''' ttec_casc_product_code_link_hs gain an _ahtn2017 suffix, and their _ahtn2022 copies take the
    ''' plain names. All four source names must exist beforehand, so CreateAHTN2022Tables and any
    ''' loading into the _ahtn2022 tables have to come first. Returns True after the swap and the
    ''' marker write, and False on a rename error or any other exception.
    ''' </summary>
    Private Function AlterAHTN2022Tables() As Boolean
        Try

            ' The marker AHTN2022BigBangCutOver.txt guards the swap. When it exists, nothing runs
            ' and control falls to the final Return False, the same result as a failed swap.
            If Not File.Exists(CalnoRixRegReader.getSystemDirectory() & "AHTN2022BigBangCutOver.txt") Then
                Dim database As String = CalnoRixRegReader.getDatabaseType
                Dim retVal As Integer
                Dim Query As String
                ' Only SQLEXPRESS and SQLite are handled. For any other type, no rename runs, yet
                ' the marker below is still written and True is returned.
                Select Case database
                    Case "SQLEXPRESS"
                        Dim connection As String = CalnoRixRegReader.getConnString(database, "")
                        Dim sqlConnection As New SqlConnection(connection)
                        Dim sqlCmd As New SqlCommand
                        Dim sqlTrans As SqlTransaction
                        Try
                            sqlConnection.Open()
                            ' The four renames share one transaction. If one fails, disposing the
                            ' connection rolls back the others, so no table is left half-switched.
                            sqlTrans = sqlConnection.BeginTransaction()
                            With sqlCmd
                                .Connection = sqlConnection
                                .Transaction = sqlTrans
                                .CommandTimeout = 120
                                ' Each live table is renamed away before its _ahtn2022 copy takes
                                ' the name, because two tables cannot hold the same name at once;
                                ' reversing the order makes the second rename fail. sp_rename
                                ' changes only the table name, so the primary key and default
                                ' constraints keep the names they were created with.
                                Query = "EXEC sp_rename" & _
                        " 'ttec_harmonise_system_code', 'ttec_harmonise_system_code_ahtn2017'"
                                .CommandText = Query
                                retVal = .ExecuteNonQuery
                            End With
                            sqlCmd = New SqlCommand
                            With sqlCmd
                                .Connection = sqlConnection
                                .Transaction = sqlTrans
                                .CommandTimeout = 120
                                Query = "EXEC sp_rename" & _
                            " 'ttec_harmonise_system_code_ahtn2022', 'ttec_harmonise_system_code'"
                                .CommandText = Query
                                .ExecuteNonQuery()
                            End With
                            sqlCmd = New SqlCommand
                            With sqlCmd
                                .Connection = sqlConnection
                                .Transaction = sqlTrans
                                .CommandTimeout = 120
                                Query = "EXEC sp_rename" & _
                        " 'ttec_casc_product_code_link_hs', 'ttec_casc_product_code_link_hs_ahtn2017'"
                                .CommandText = Query
                                .ExecuteNonQuery()
                            End With
                            sqlCmd = New SqlCommand
                            With sqlCmd
                                .Connection = sqlConnection
                                .Transaction = sqlTrans
                                .CommandTimeout = 120
                                Query = "EXEC sp_rename" & _
                            " 'ttec_casc_product_code_link_hs_ahtn2022', 'ttec_casc_product_code_link_hs'"
                                .CommandText = Query
                                .ExecuteNonQuery()
                            End With
                            ' The commit makes all four renames permanent together.
                            sqlTrans.Commit()
                            sqlConnection.Close()
                            sqlCmd.Dispose()
                        Catch ex As Exception
                            ' The same Administrator-only logging rule applies. Returning here
                            ' skips the marker, so the swap is tried again on the next call, and
                            ' the Finally block still disposes the connection.
                            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                                CalnoRixExceptionEvent.LogNoPrompt(ex)
                            End If
                            Return False
                        Finally
                            sqlConnection.Dispose()
                        End Try
                    Case "SQLite"
                        Dim connString As String = CalnoRixRegReader.getConnString(database, "")
                        Dim sqLiteConnection As New SQLiteConnection(connString)
                        Dim sqlCommand As New SQLiteCommand
                        Dim sqLiteTrans As SQLiteTransaction
                        Try
                            sqLiteConnection.Open()
                            sqLiteTrans = sqLiteConnection.BeginTransaction()
                            With sqlCommand
                                .Connection = sqLiteConnection
                                .Transaction = sqLiteTrans
                                .CommandTimeout = 120
                                ' SQLite renames with ALTER TABLE ... RENAME TO, in the same order
                                ' as the SQL Server branch: each live table is moved aside before
                                ' its _ahtn2022 copy takes the name, all inside one transaction.
                                Query = "ALTER TABLE ttec_harmonise_system_code RENAME TO ttec_harmonise_system_code_ahtn2017"
                                .CommandText = Query
                                .ExecuteNonQuery()
                            End With
                            sqlCommand = New SQLiteCommand
                            With sqlCommand
                                .Connection = sqLiteConnection
                                .Transaction = sqLiteTrans
                                .CommandTimeout = 120
                                Query = "ALTER TABLE ttec_harmonise_system_code_ahtn2022 RENAME TO ttec_harmonise_system_code"
                                .CommandText = Query
                                .ExecuteNonQuery()
                            End With
                            sqlCommand = New SQLiteCommand
                            With sqlCommand
                                .Connection = sqLiteConnection
                                .Transaction = sqLiteTrans
                                .CommandTimeout = 120
                                Query = "ALTER TABLE ttec_casc_product_code_link_hs RENAME TO ttec_casc_product_code_link_hs_ahtn2017"
                                .CommandText = Query
                                .ExecuteNonQuery()
                            End With
                            sqlCommand = New SQLiteCommand
                            With sqlCommand
                                .Connection = sqLiteConnection
                                .Transaction = sqLiteTrans
                                .CommandTimeout = 120
                                Query = "ALTER TABLE ttec_casc_product_code_link_hs_ahtn2022 RENAME TO ttec_casc_product_code_link_hs"
                                .CommandText = Query
                                .ExecuteNonQuery()
                            End With

                            ' Committing the SQLite transaction applies all four renames together.
                            ' Any earlier exception skips this commit.
                            sqLiteTrans.Commit()
                            sqLiteConnection.Close()
                            sqlCommand.Dispose()
                        Catch ex As Exception
                            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                                CalnoRixExceptionEvent.LogNoPrompt(ex)
                            End If
                            Return False
                        Finally
                            sqLiteConnection.Dispose()
                        End Try
                End Select

                ' The marker is written whenever this line is reached, because the inner Catch
                ' blocks return False on rename errors. Once it exists, the swap is never tried again.
                File.Create(CalnoRixRegReader.getSystemDirectory() & "AHTN2022BigBangCutOver.txt").Dispose()
                ' True means that control reached this point without an inner failure, and the
                ' marker now blocks any further swap.
                Return True
            End If
        Catch ex As Exception
        End Try
        ' Reached when the marker already existed, or when something outside the inner Try blocks
        ' threw, such as reading the configuration or creating the marker. That exception is
        ' discarded without logging.
        Return False
    End Function
#End Region

End Class
