' Loads reference-code sheets held in DataTables into SQL Server tables for countries, ports,
' customs procedure codes and place codes, using one parameterised INSERT per row inside a
' transaction that the caller opens and passes in. Each import except the place-code one first
' deletes every row of its table, so a committed run replaces the table's contents. All of them
' check UpdateWorker.CancellationPending on each row and, when it is set, roll back, close the
' connection and return without raising an error. CodeUpdates drives a run: for each downloaded
' workbook that exists and is not empty it updates the status label and calls
' fn_DirectFetchExcelFile and ImportToDataTable with a target name, and at the end it calls
' ShrinkDatabase and reports completion. FormClosed deletes the two downloaded workbooks and asks
' both workers to cancel, while FormatFileSize turns a byte count into a readable size string.
Imports System.IO
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Math
Imports CalnoRix.Utilities
Imports System.Globalization

Partial Public Class frmCodeUpdates
    Inherits System.Windows.Forms.Form

#Region "Variables "
#End Region

    ''' <summary>
    ''' This fills ttec_country_code from a two-column sheet: code in column 0, name in column 1.
    ''' The three indicators are always "0" and the description repeats the name. Any exception is
    ''' passed on to the caller, which still holds the transaction.
    ''' </summary>
    Public Sub UpdateCountryCodes(ByVal DtExcelTable As Data.DataTable, ByVal destConnection As System.Data.SqlClient.SqlConnection, ByVal trans As System.Data.SqlClient.SqlTransaction)
        Try

            ''create import table 
            Dim dtImportTable As New System.Data.DataTable
            ' The copy gets an invariant locale so that sorting and comparisons on it do not
            ' follow the user's regional settings, and Merge brings in both the sheet's columns
            ' and its rows.
            dtImportTable.Locale = CultureInfo.InvariantCulture
            dtImportTable.Merge(DtExcelTable)
            ' Setting this sort needs a column named Country Code in the merged table, and it
            ' orders DefaultView only; the insert loop below walks Rows in their merged order.
            dtImportTable.DefaultView.Sort = "Country Code ASC"
            dtImportTable.AcceptChanges()

            ' Every existing row is removed in the same transaction before inserting, so the
            ' import is a full replace and a rollback by the caller brings the old rows back.
            Dim scmdDelete As New Data.SqlClient.SqlCommand("DELETE FROM ttec_country_code", destConnection)
            scmdDelete.Transaction = trans
            scmdDelete.ExecuteNonQuery()
            scmdDelete = Nothing

            ' The column list, the VALUES list and the parameter adds below share one order,
            ' because the loop fills parameters by index: slot i of the parameters is slot i of
            ' the INSERT.
            Dim strInsertQuery As String = "INSERT INTO ttec_country_code ([Country_Code],[Country_Name],[PO_Import_Indicator],[PO_Export_Indicator],[PO_Both_Indicator],[PO_Description],[Time_Stamp])" & _
                    "VALUES " & _
                    "(@Country_Code,@Country_Name,@PO_Import_Indicator,@PO_Export_Indicator,@PO_Both_Indicator,@PO_Description,@Time_Stamp) "
            Dim importCommand As New SqlClient.SqlCommand(strInsertQuery, destConnection)
            importCommand.Transaction = trans
            importCommand.CommandType = CommandType.Text

            ' The second argument only becomes an initial value and is overwritten for every row
            ' before executing, so what these seven adds fix is the order of the parameters.
            importCommand.Parameters.AddWithValue("@Country_Code", SqlDbType.VarChar)
            importCommand.Parameters.AddWithValue("@Country_Name", SqlDbType.VarChar)
            importCommand.Parameters.AddWithValue("@PO_Import_Indicator", SqlDbType.TinyInt)
            importCommand.Parameters.AddWithValue("@PO_Export_Indicator", SqlDbType.TinyInt)
            importCommand.Parameters.AddWithValue("@PO_Both_Indicator", SqlDbType.TinyInt)
            importCommand.Parameters.AddWithValue("@PO_Description", SqlDbType.VarChar)
            importCommand.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)

            Dim i As Integer = 0


            ' As a worked example, a sheet row (AA, Alpha) gives the parameters AA, Alpha, 0, 0,
            ' 0, Alpha and the current time. Only sheet columns 0 and 1 are read, so any further
            ' columns are ignored.
            For Each importRow As DataRow In dtImportTable.Rows
                For i = 0 To 6
                    Select Case i
                        ' The string cases are compared numerically with the Integer i, so case
                        ' "2" matches i = 2. Slots 2 to 4 are the three indicators, and each gets
                        ' 0.
                        Case "2", "3", "4"
                            importCommand.Parameters(i).Value = "0"

                        Case "5"
                            importCommand.Parameters(i).Value = importRow(1) 'since i use [PO_Import_Indicator],[PO_Export_Indicator],[PO_Both_Indicator] add empty cells..

                        Case "6"
                            importCommand.Parameters(i).Value = Date.Now

                        Case Else
                            importCommand.Parameters(i).Value = importRow(i)
                    End Select
                Next
                ' Here the row is sent before the cancellation check, so on cancel the row just
                ' inserted is undone by the rollback along with everything else.
                importCommand.ExecuteNonQuery()

                ' CancelAsync in FormClosed sets this flag. Because trans is passed ByVal, setting
                ' it to Nothing clears only the local copy, and the caller still holds the
                ' rolled-back transaction. This Sub then returns normally, and the closed
                ' connection is the only sign of the cancel.
                If UpdateWorker.CancellationPending = True Then
                    trans.Rollback()
                    trans = Nothing

                    destConnection.Close()
                    Exit Sub
                End If
            Next
            importCommand = Nothing

        Catch ex As Exception
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' This is the fourteen-column form of the country import. Sheet columns 0, 1 and 7 to 13 go to
    ''' the parameters with the same number, while sheet columns 2 to 6 are never read and their
    ''' slots get the zero indicators, the name again as description, and the current time. Rows go
    ''' in sheet order with no sorted copy, and there is no Try, so errors reach the caller
    ''' directly.
    ''' </summary>
    Public Sub ImportCountryCodes(ByVal DtExcelTable As Data.DataTable, ByVal destConnection As System.Data.SqlClient.SqlConnection, ByVal trans As System.Data.SqlClient.SqlTransaction)
        Dim scmdDelete As New Data.SqlClient.SqlCommand("DELETE FROM ttec_country_code", destConnection)
        scmdDelete.Transaction = trans
        scmdDelete.ExecuteNonQuery()
        scmdDelete = Nothing

        Dim strInsertQuery As String = "INSERT INTO ttec_country_code " & _
                        "([Country_Code],[Country_Name],[PO_Import_Indicator],[PO_Export_Indicator],[PO_Both_Indicator],[PO_Description],[Time_Stamp],ReleaseNumber,ReleaseDate,PreviousReleaseNumber,PreviousReleaseDate,ReferenceID,EffectiveDate,ExpiryDate)" & _
                        "VALUES " & _
                        "(@Country_Code,@Country_Name,@PO_Import_Indicator,@PO_Export_Indicator,@PO_Both_Indicator,@PO_Description,@Time_Stamp,@ReleaseNumber,@ReleaseDate,@PreviousReleaseNumber,@PreviousReleaseDate,@ReferenceID,@EffectiveDate,@ExpiryDate) "
        Dim importCommand As New SqlClient.SqlCommand(strInsertQuery, destConnection)
        importCommand.Transaction = trans
        ' A timeout of 0 removes the time limit for each INSERT. The DELETE above keeps the
        ' default timeout of its own command.
        importCommand.CommandTimeout = 0
        importCommand.CommandType = CommandType.Text

        importCommand.Parameters.AddWithValue("@Country_Code", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Country_Name", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@PO_Import_Indicator", SqlDbType.TinyInt)
        importCommand.Parameters.AddWithValue("@PO_Export_Indicator", SqlDbType.TinyInt)
        importCommand.Parameters.AddWithValue("@PO_Both_Indicator", SqlDbType.TinyInt)
        importCommand.Parameters.AddWithValue("@PO_Description", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)

        Dim i As Integer = 0

        ' The sheet needs at least 14 columns. On a shorter row, importRow throws at the first
        ' missing index and the exception reaches the caller with the transaction not yet rolled
        ' back.
        For Each importRow As DataRow In DtExcelTable.Rows
            For i = 0 To 13
                Select Case i
                    Case "2", "3", "4"
                        importCommand.Parameters(i).Value = "0"

                    Case "5"
                        importCommand.Parameters(i).Value = importRow(1) 'since i use [PO_Import_Indicator],[PO_Export_Indicator],[PO_Both_Indicator] add empty cells..

                    Case "6"
                        importCommand.Parameters(i).Value = Date.Now

                    Case Else
                        importCommand.Parameters(i).Value = importRow(i)
                End Select
            Next

            ' The check comes before ExecuteNonQuery, so on cancel the row just built is never
            ' sent.
            If UpdateWorker.CancellationPending = True Then
                trans.Rollback()
                trans = Nothing

                destConnection.Close()
                Exit Sub
            End If

            importCommand.ExecuteNonQuery()
        Next

        importCommand = Nothing
    End Sub

    ''' <summary>
    ''' This replaces ttec_customs_procedure_code_link_hs from a 12-column sheet. Every parameter
    ''' takes the sheet cell with the same index, except slot 4 (Time_Stamp), which gets the current
    ''' time.
    ''' </summary>
    Private Sub ImportCustomsProcedureCodes(ByVal DtExcelTable As Data.DataTable, ByVal destConnection As System.Data.SqlClient.SqlConnection, ByVal trans As System.Data.SqlClient.SqlTransaction)

        Dim scmdDelete As New Data.SqlClient.SqlCommand("DELETE FROM ttec_customs_procedure_code_link_hs", destConnection)
        scmdDelete.Transaction = trans
        scmdDelete.ExecuteNonQuery()
        scmdDelete = Nothing

        Dim strInsertQuery As String = "INSERT INTO ttec_customs_procedure_code_link_hs " & _
                        "([Inhouse_Short_Code],[AdditionalProcedureCode],[CustomsProcedureCode],[Description],[Time_Stamp],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber],[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate]) " & _
                        "VALUES " & _
                        "(@Inhouse_Short_Code,@AdditionalProcedureCode,@CustomsProcedureCode,@Description,@Time_Stamp,@ReleaseNumber,@ReleaseDate,@PreviousReleaseNumber,@PreviousReleaseDate,@ReferenceID,@EffectiveDate,@ExpiryDate) "
        Dim importCommand As New SqlClient.SqlCommand(strInsertQuery, destConnection)
        importCommand.Transaction = trans
        importCommand.CommandTimeout = 0
        importCommand.CommandType = CommandType.Text

        importCommand.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@AdditionalProcedureCode", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@CustomsProcedureCode", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Description", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)
        Dim i As Integer = 0


        ' Sheet cell 4 is never read, and cells 0 to 3 and 5 to 11 pass through unchanged, so a
        ' row with fewer than 12 cells throws when i reaches the first missing index.
        For Each importRow As DataRow In DtExcelTable.Rows
            For i = 0 To 11
                Select Case i
                    Case "4"
                        importCommand.Parameters(i).Value = Date.Now

                    Case Else
                        importCommand.Parameters(i).Value = importRow(i)
                End Select
            Next

            ' A cancel here also undoes the DELETE above, since it ran in the same transaction.
            If UpdateWorker.CancellationPending = True Then
                trans.Rollback()
                trans = Nothing

                destConnection.Close()
                Exit Sub
            End If

            importCommand.ExecuteNonQuery()
        Next


        importCommand = Nothing
    End Sub

    ''' <summary>
    ''' This is the port-code version of UpdateCountryCodes with the same two-column mapping. Errors
    ''' are likewise passed on to the caller.
    ''' </summary>
    Private Sub UpdatePortCodes(ByVal DtExcelTable As Data.DataTable, ByVal destConnection As System.Data.SqlClient.SqlConnection, ByVal trans As System.Data.SqlClient.SqlTransaction)
        Try
            ''create import table 
            Dim dtImportTable As New System.Data.DataTable
            dtImportTable.Locale = CultureInfo.InvariantCulture
            dtImportTable.Merge(DtExcelTable)
            ' As in the country version, this sort needs a column named Port Code and orders
            ' DefaultView only, not the Rows the loop reads.
            dtImportTable.DefaultView.Sort = "Port Code ASC"
            dtImportTable.AcceptChanges()

            ' This is the same full-replace pattern on the port table, so a rollback by the caller
            ' restores the deleted rows.
            Dim scmdDelete As New Data.SqlClient.SqlCommand("DELETE FROM ttec_international_port_code", destConnection)
            scmdDelete.Transaction = trans
            scmdDelete.ExecuteNonQuery()
            scmdDelete = Nothing

            Dim strInsertQuery As String = "INSERT INTO ttec_international_port_code ([Port_Code],[Port_Name],[PO_Import_Indicator],[PO_Export_Indicator],[PO_Both_Indicator],[PO_Description],[Time_Stamp])" & _
                     "VALUES " & _
                     "(@Port_Code,@Port_Name,@PO_Import_Indicator,@PO_Export_Indicator,@PO_Both_Indicator,@PO_Description,@Time_Stamp) "
            Dim importCommand As New SqlClient.SqlCommand(strInsertQuery, destConnection)
            importCommand.Transaction = trans
            importCommand.CommandType = CommandType.Text

            importCommand.Parameters.AddWithValue("@Port_Code", SqlDbType.VarChar)
            importCommand.Parameters.AddWithValue("@Port_Name", SqlDbType.VarChar)
            importCommand.Parameters.AddWithValue("@PO_Import_Indicator", SqlDbType.TinyInt)
            importCommand.Parameters.AddWithValue("@PO_Export_Indicator", SqlDbType.TinyInt)
            importCommand.Parameters.AddWithValue("@PO_Both_Indicator", SqlDbType.TinyInt)
            importCommand.Parameters.AddWithValue("@PO_Description", SqlDbType.VarChar)
            importCommand.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)

            Dim i As Integer = 0


            ' Unlike UpdateCountryCodes, the cancellation check below runs before the insert, so a
            ' cancelled row is never sent.
            For Each importRow As DataRow In dtImportTable.Rows
                For i = 0 To 6
                    Select Case i
                        Case "2", "3", "4"
                            importCommand.Parameters(i).Value = "0"

                        Case "5"
                            importCommand.Parameters(i).Value = importRow(1) 'since i use [PO_Import_Indicator],[PO_Export_Indicator],[PO_Both_Indicator] add empty cells..

                        Case "6"
                            importCommand.Parameters(i).Value = Date.Now

                        Case Else
                            importCommand.Parameters(i).Value = importRow(i)
                    End Select
                Next
                If UpdateWorker.CancellationPending = True Then
                    trans.Rollback()
                    trans = Nothing

                    destConnection.Close()
                    Exit Sub
                End If
                importCommand.ExecuteNonQuery()
            Next
            importCommand = Nothing

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' This is the port counterpart of ImportCountryCodes with the same 14-slot mapping. Slots 2 to
    ''' 4 are 0, slot 5 repeats the port name from sheet column 1, slot 6 is the current time, and
    ''' the rest come from the sheet columns with the same number.
    ''' </summary>
    Private Sub ImportPortCodes(ByVal DtExcelTable As Data.DataTable, ByVal destConnection As System.Data.SqlClient.SqlConnection, ByVal trans As System.Data.SqlClient.SqlTransaction)

        Dim scmdDelete As New Data.SqlClient.SqlCommand("DELETE FROM ttec_international_port_code", destConnection)
        scmdDelete.Transaction = trans
        scmdDelete.ExecuteNonQuery()
        scmdDelete = Nothing

        Dim strInsertQuery As String = "INSERT INTO ttec_international_port_code " & _
                  "([Port_Code],[Port_Name],[PO_Import_Indicator],[PO_Export_Indicator],[PO_Both_Indicator],[PO_Description],[Time_Stamp],ReleaseNumber,ReleaseDate,PreviousReleaseNumber,PreviousReleaseDate,ReferenceID,EffectiveDate,ExpiryDate)" & _
                  "VALUES " & _
                  "(@Port_Code,@Port_Name,@PO_Import_Indicator,@PO_Export_Indicator,@PO_Both_Indicator,@PO_Description,@Time_Stamp,@ReleaseNumber,@ReleaseDate,@PreviousReleaseNumber,@PreviousReleaseDate,@ReferenceID,@EffectiveDate,@ExpiryDate) "
        Dim importCommand As New SqlClient.SqlCommand(strInsertQuery, destConnection)
        importCommand.Transaction = trans
        importCommand.CommandTimeout = 0
        importCommand.CommandType = CommandType.Text

        importCommand.Parameters.AddWithValue("@Port_Code", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Port_Name", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@PO_Import_Indicator", SqlDbType.TinyInt)
        importCommand.Parameters.AddWithValue("@PO_Export_Indicator", SqlDbType.TinyInt)
        importCommand.Parameters.AddWithValue("@PO_Both_Indicator", SqlDbType.TinyInt)
        importCommand.Parameters.AddWithValue("@PO_Description", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)

        Dim i As Integer = 0

        ' As an example, a row with cells 0 to 13 gives Port_Code = cell 0, Port_Name = cell 1,
        ' PO_Description = cell 1 and ReleaseNumber = cell 7, up to ExpiryDate = cell 13, and
        ' cells 2 to 6 are skipped.
        For Each importRow As DataRow In DtExcelTable.Rows
            For i = 0 To 13
                Select Case i
                    Case "2", "3", "4"
                        importCommand.Parameters(i).Value = "0"

                    Case "5"
                        importCommand.Parameters(i).Value = importRow(1) 'since i use [PO_Import_Indicator],[PO_Export_Indicator],[PO_Both_Indicator] add empty cells..

                    Case "6"
                        importCommand.Parameters(i).Value = Date.Now

                    Case Else
                        importCommand.Parameters(i).Value = importRow(i)
                End Select
            Next
            ' On cancel nothing is written for this row, and the earlier DELETE and inserts are
            ' rolled back.
            If UpdateWorker.CancellationPending = True Then
                trans.Rollback()
                trans = Nothing

                destConnection.Close()
                Exit Sub
            End If

            importCommand.ExecuteNonQuery()
        Next

        importCommand = Nothing
    End Sub

    ''' <summary>
    ''' This appends place codes from a 15-column table, where each slot takes the cell with the
    ''' same index except slot 7 (Time_Stamp), which gets the current time. No DELETE runs first, so
    ''' rows already in ttec_singapore_place_code stay and the new rows are added to them.
    ''' </summary>
    Private Sub ImportSGPlaceCode(ByVal dtImportTable As DataTable, ByVal destConnection As System.Data.SqlClient.SqlConnection, ByVal trans As System.Data.SqlClient.SqlTransaction)
        Dim strInsertQuery As String = "INSERT INTO ttec_singapore_place_code " & _
              "([Inhouse_Short_Code],[Place_Code],[Place_Description],[Place_Name_Address_1],[Place_Name_Address_2],[Place_Name_Address_3],[Place_Category],[Time_Stamp],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber],[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate])" & _
              "VALUES " & _
              "(@Inhouse_Short_Code,@Place_Code,@Place_Description,@Place_Name_Address_1,@Place_Name_Address_2,@Place_Name_Address_3,@Place_Category,@Time_Stamp,@ReleaseNumber,@ReleaseDate,@PreviousReleaseNumber,@PreviousReleaseDate,@ReferenceID,@EffectiveDate,@ExpiryDate) "

        Dim importCommand As New SqlCommand(strInsertQuery, destConnection)
        importCommand.Transaction = trans
        importCommand.CommandTimeout = 0
        importCommand.CommandType = CommandType.Text

        importCommand.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Place_Code", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Place_Description", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Place_Name_Address_1", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Place_Name_Address_2", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Place_Name_Address_3", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Place_Category", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
        importCommand.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
        importCommand.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)

        Dim i As Integer = 0

        ' Cell 7 of each row is never read, and a row with fewer than 15 cells throws when i
        ' reaches the first missing index.
        For Each importRow As DataRow In dtImportTable.Rows
            For i = 0 To 14
                Select Case i
                    Case "7"
                        importCommand.Parameters(i).Value = Date.Now

                    Case Else
                        importCommand.Parameters(i).Value = importRow(i)
                End Select
            Next
            If UpdateWorker.CancellationPending = True Then
                trans.Rollback()
                trans = Nothing

                destConnection.Close()
                Exit Sub
            End If
            importCommand.ExecuteNonQuery()
        Next
        importCommand = Nothing
    End Sub

    ''' <summary>
    ''' This scales a byte count by powers of 1024 and formats it with the N specifier, which uses
    ''' the current culture's separators and two decimals by default. The band is chosen from the KB
    ''' value but cut at 1000, so 1000 to 1023 KB already shows in MB: 1,024,000 bytes is 1000 KB
    ''' and prints as 0.98MB.
    ''' </summary>
    Public Shared Function FormatFileSize(ByVal Size As Long) As String
        Dim FileSize As String = String.Empty
        Try
            Dim KB As Int32 = 1024
            Dim MB As Int32 = KB * KB
            ' Below 1024 the exact count is printed, so 512 gives 512 bytes. Negative sizes also
            ' land here.
            If (Size < KB) Then
                FileSize = Size.ToString("D") + " bytes"
            Else
                ' Each band is tested on the KB value. For example, 1536 bytes is 1.5 KB and
                ' prints 1.50KB, 5,000,000 bytes is about 4882.8 KB and prints 4.77MB, and
                ' 2,147,483,648 bytes is 2,097,152 KB and prints 2.00GB.
                Select Case ((CDbl(Size) / CDbl(KB)))
                    Case Is < 1000
                        FileSize = (CDbl(Size) / CDbl(KB)).ToString("N") + "KB"
                    Case Is < 1000000
                        FileSize = (CDbl(Size) / CDbl(MB)).ToString("N") + "MB"
                    ' At 10,000,000 KB or more no case matches, and FileSize keeps the
                    ' String.Empty it started with.
                    Case Is < 10000000
                        FileSize = ((CDbl(Size) / CDbl(MB)) / KB).ToString("N") + "GB"
                End Select
            End If
        Catch ex As Exception
            ' If formatting throws, the raw byte count is returned as plain text instead.
            FileSize = Size.ToString
        End Try
        Return FileSize
    End Function

    ' To shrink the Size of database accordingly
    Private Sub ShrinkDatabase()
        ' Only the SQLEXPRESS database type does any work; every other value falls to the empty
        ' Case Else.
        Dim strDatabaseType As String = CalnoRixRegReader.getDatabaseType
        Dim oConn As System.Data.SqlClient.SqlConnection
        Dim ocmd As System.Data.SqlClient.SqlCommand
        Dim strConnString As String
        ' Doubling ] lets the name sit inside [ ] brackets in the T-SQL below without ending the
        ' identifier early, so a]b becomes [a]]b].
        Dim strSafeDatabaseName As String = Replace(mstrDatabaseName, "]", "]]")

        Select Case strDatabaseType
            Case "SQLEXPRESS"
                strConnString = CalnoRixRegReader.getConnString(strDatabaseType, "")
                ' This opens a new SqlConnection of its own rather than using a connection passed
                ' in from the imports.
                oConn = New System.Data.SqlClient.SqlConnection(strConnString)
                ocmd = New System.Data.SqlClient.SqlCommand
                Try
                    oConn.Open()
                    With ocmd
                        .Connection = oConn
                        ' Each statement gets 120 seconds. If one statement fails, the statements
                        ' after it in this block do not run, except that recovery is set back to
                        ' FULL once it has been set to SIMPLE.
                        .CommandTimeout = 120
                        ' The value 10 asks DBCC SHRINKDATABASE to leave 10 percent free space in
                        ' the database files after shrinking.
                        .CommandText = "DBCC SHRINKDATABASE ([" & strSafeDatabaseName & "], 10)"
                        .ExecuteNonQuery()
                    End With
                    With ocmd
                        .Connection = oConn
                        .CommandTimeout = 120
                        ' Under SIMPLE recovery the log can be truncated at checkpoints, which
                        ' lets the log-file shrink below release space.
                        .CommandText = "ALTER DATABASE [" & strSafeDatabaseName & "] SET RECOVERY SIMPLE;"
                        .ExecuteNonQuery()
                    End With
                    Try
                        With ocmd
                            .Connection = oConn
                            .CommandTimeout = 120
                            ' The log file is named by the fixed logical name TECSYSTEM_LOG rather
                            ' than being derived from mstrDatabaseName, and 0 is the target size
                            ' in MB.
                            .CommandText = "DBCC SHRINKFILE ([TECSYSTEM_LOG], 0)"
                            .ExecuteNonQuery()
                        End With
                    Finally
                        With ocmd
                            .Connection = oConn
                            .CommandTimeout = 120
                            .CommandText = "ALTER DATABASE [" & strSafeDatabaseName & "] SET RECOVERY FULL;"
                            .ExecuteNonQuery()
                        End With
                    End Try

                    ocmd.Dispose()
                    oConn.Dispose()
                Catch ex As Exception
                    ' Any failure is swallowed after the connection is closed, so CodeUpdates goes
                    ' on to report completion either way.
                    oConn.Close()
                End Try
            Case Else
        End Select


    End Sub


    ''' <summary>
    ''' This clean-up runs when the form closes: it removes the two downloaded workbooks from the
    ''' database directory and asks both background workers to stop.
    ''' </summary>
    Private Sub frmCodeUpdates_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Dim DirInfo As New IO.DirectoryInfo(CalnoRixRegReader.getDatabaseDirectory)
            Dim aryFI() As IO.FileInfo = DirInfo.GetFiles("*.xls")
            For Each fi As IO.FileInfo In aryFI
                ' Only these two exact file names are deleted, and every other .xls file in the
                ' directory stays.
                Select Case fi.Name
                    Case "AllProductCode.xls"
                        fi.Delete()
                    Case "CountryPortCode.xls"
                        fi.Delete()
                End Select
            Next
            ' CancelAsync only raises the cancellation flag. The import methods check
            ' UpdateWorker.CancellationPending on each row and roll back when they see it.
            DownloadWorker.CancelAsync()
            UpdateWorker.CancelAsync()
            If DownloadWorker.IsBusy = False Then
                Me.Close()
            End If

        Catch ex As Exception
            ' If listing or deleting a file throws, for example while a workbook is still open,
            ' the cancel requests above are skipped and only Close runs.
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' This runs the update from the downloaded workbooks in mstrDatabasePath: product codes first,
    ''' then country and port codes, then the database shrink. The path is joined to each file name
    ''' with +, so it has to end with a path separator.
    ''' </summary>
    Private Sub CodeUpdates()
        Dim FInfo As FileInfo
        If File.Exists(mstrDatabasePath + "AllProductCode.xls") = True Then
            FInfo = My.Computer.FileSystem.GetFileInfo(mstrDatabasePath + "AllProductCode.xls")
            ' A zero-length download falls into the empty Then branch, so that workbook is skipped
            ' and the controls are left as they were.
            If FInfo.Length = 0 Then
            Else
                btnUpdate.Enabled = False
                lblDownload.Text = ""
                ' Update repaints the label at once instead of waiting for the message loop, so
                ' the new status is visible before the long fetch and import below start.
                lblDownload.Update()

                lblStatusinfo.Text = "Updating CASCProductCode ..."
                lblStatusinfo.ForeColor = Color.Black
                lblStatusinfo.Update()
                Me.Invalidate()

                fn_DirectFetchExcelFile(mstrDatabasePath + "AllProductCode.xls", Nothing)
                ImportToDataTable(dtExcelList, "CASCProductCode")
            End If
        End If
        If File.Exists(mstrDatabasePath + "CountryPortCode.xls") = True Then
            FInfo = My.Computer.FileSystem.GetFileInfo(mstrDatabasePath + "CountryPortCode.xls")
            If FInfo.Length = 0 Then
            Else
                btnUpdate.Enabled = False
                lblDownload.Text = ""
                lblDownload.Update()

                lblStatusinfo.Text = "Updating CountryCode ..."
                lblStatusinfo.ForeColor = Color.Black
                lblStatusinfo.Update()
                Me.Invalidate()

                ' The same workbook is fetched again before each of the country and port imports,
                ' and only the target name passed to ImportToDataTable differs.
                fn_DirectFetchExcelFile(mstrDatabasePath + "CountryPortCode.xls", Nothing)
                ImportToDataTable(dtExcelList, "CountryCode")

                lblStatusinfo.Text = "Updating PortCode ..."
                lblStatusinfo.ForeColor = Color.Black
                lblStatusinfo.Update()
                Me.Invalidate()

                fn_DirectFetchExcelFile(mstrDatabasePath + "CountryPortCode.xls", Nothing)
                ImportToDataTable(dtExcelList, "PortCode")
            End If
        End If

        ' ShrinkDatabase runs, and the completion text below is shown, even when neither workbook
        ' existed or had any content.
        ShrinkDatabase()

        lblStatusinfo.Text = "Download Status :" & vbNewLine & _
                             "Code Maintenance Update Complete Sucessfully."
        lblStatusinfo.ForeColor = Color.Black
        lblStatusinfo.Update()

        TradeEProgressBar.Visible = False
        ' The ampersand makes C the Alt-key mnemonic for the button.
        btnCancel.Text = "&Close"
        btnCancel.Update()
        Me.Invalidate()
    End Sub
End Class
