' Keeps code tables and job data in a SQL Server Express database within length limits, and
' reloads code lists from Excel workbooks while reporting progress through the form's captions and
' progress bar. Sheets are read into the shared dtExcelDatas table and then handed, with an open
' connection and transaction, to a per-code import routine. ImportCodeSheets does this for six
' named sheets of one workbook, and ImportExcelData does it for Sheet1 of a single-code file.
' PerformCodeMaintainenceUpdates runs the six-sheet import and writes a marker file so that later
' calls skip it. AlterTableColumnValues shortens over-long values in four job tables, with one
' transaction per table, and the SQLite branches here write nothing.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Threading
Imports CalnoRix.Utilities

Partial Public NotInheritable Class frmTradeNetUpdates
    Inherits System.Windows.Forms.Form

#Region "Alter Table Column Values to truncate data"
    ''' <summary>
    ''' Returns True only after every result set has been processed and committed. It returns False
    ''' with no change when the batch yields no result sets, and for any database type other than
    ''' SQLEXPRESS, because only that branch does any work.
    ''' </summary>
    Private Function AlterTableColumnValues() As Boolean
        Dim strDBType As String = CalnoRixRegReader.getDatabaseType()

        Select Case strDBType
            Case "SQLEXPRESS"
                Dim strSQL As String = CalnoRixRegReader.getConnString(strDBType, "")

                'open the connection
                Dim SQLConn As New SqlConnection(strSQL)
                'create the sqlcommand
                Dim SQLCmd As New SqlCommand
                ' Declared before the Try so that both catch blocks can roll back whichever
                ' table's transaction is open when an error occurs.
                Dim SQLTrans As SqlTransaction = Nothing

                'create the sql adaptor
                Dim SQLAdaptor As New SqlDataAdapter(SQLCmd)
                'create the dataset to fill
                Dim SQLDataSet As New DataSet
                Dim i As Integer

                Try
                    SQLConn.Open()
                    ' The four SELECTs come back as four result sets in this order, and the loop
                    ' below depends on it: index 0 is summary, 1 is party, 2 is invoice and 3 is
                    ' CASC product. The summary query has no length filter, so every summary row
                    ' is revisited, while the others return only values longer than 17 characters.
                    With SQLCmd
                        .Connection = SQLConn
                        '***Get Data

                        .CommandText = "SELECT Job_Number,Total_Outer_Pack_Value from ttec_ted_summary  ;" & _
                        "SELECT Job_Number,IC_Number,Party_CR_Number from ttec_ted_party where len(IC_Number) > 17 or len(Party_CR_Number) > 17;;" & _
                        "SELECT Job_Number,Supplier_Manufacturer_Code from ttec_ted_invoice  where len(Supplier_Manufacturer_Code) > 17;" & _
                        "SELECT Job_Number,CASC_Product_Code from ttec_ted_item_casc_product where len(CASC_Product_Code) > 17;"

                        ' The results of this call are discarded. The rows used below come only
                        ' from the adapter's Fill on the next step.
                        .ExecuteNonQuery()
                    End With

                    'fill the dataset with data from table 1,2,3
                    SQLAdaptor.Fill(SQLDataSet)

                    SQLCmd.Dispose()
                    SQLAdaptor.Dispose()

                    ' A batch with no result sets leaves the function at this point, returning
                    ' False.
                    If SQLDataSet.Tables.Count = 0 Then
                        Exit Function
                    End If

                    ' Tables(i) follows the SELECT order, so i alone decides which table and which
                    ' columns each update targets.
                    For i = 0 To SQLDataSet.Tables.Count - 1
                        ' A transaction is opened only for a result set that has rows, and it is
                        ' committed after that set's last row. Each table's changes therefore
                        ' stand or fall together, and a later table's failure does not undo an
                        ' earlier table's commit.
                        If SQLDataSet.Tables(i).Rows.Count <> 0 Then
                            'begin the transaction
                            SQLTrans = SQLConn.BeginTransaction

                            For Each row As DataRow In SQLDataSet.Tables(i).Rows
                                ' Column 0 of every result set is Job_Number, so the job number is
                                ' always read from the same position.
                                Dim strJobNumber As String = row(0).ToString()
                                Dim strColumn1ToTruncate As String = String.Empty
                                Dim strColumn2ToTruncate As String = String.Empty

                                If i = 0 Then
                                    ' Cuts to 8 characters, or to the whole integer part when that
                                    ' is longer, and then strips ".0000". For example,
                                    ' "12.0000" (7 characters) becomes "12". "12345.0000" is cut
                                    ' to "12345.00", which no longer contains ".0000" and is
                                    ' written as "12345.00".
                                    If row(1).ToString().Length > 8 Then
                                        ' IndexOf gives the number of characters before the
                                        ' decimal point, or -1 when there is none. In that case
                                        ' the whole length is used, so the integer part is never
                                        ' cut.
                                        Dim intIntegerLength As Integer = row(1).ToString().IndexOf("."c)
                                        If intIntegerLength < 0 Then intIntegerLength = row(1).ToString().Length
                                        strColumn1ToTruncate = row(1).ToString().Substring(0, Math.Max(8, intIntegerLength))
                                        strColumn1ToTruncate = strColumn1ToTruncate.Replace(".0000", "")
                                    Else
                                        strColumn1ToTruncate = row(1).ToString()
                                        strColumn1ToTruncate = strColumn1ToTruncate.Replace(".0000", "")
                                    End If

                                    With SQLCmd
                                        .Connection = SQLConn
                                        .Transaction = SQLTrans

                                        '****Update DATA
                                        .CommandText = "update ttec_ted_summary set Total_Outer_Pack_Value = @Column1 where Job_Number = @JobNumber and Total_Outer_Pack_Value = @Original1 "
                                        .Parameters.Clear()
                                        ' Matching on the original value as well as the job number
                                        ' limits the update to rows that still hold that value.
                                        ' Every summary row with the same job and value gets the
                                        ' same shortened text.
                                        .Parameters.AddWithValue("@Original1", row(1))
                                        .Parameters.AddWithValue("@Column1", strColumn1ToTruncate)
                                        .Parameters.AddWithValue("@JobNumber", strJobNumber)
                                        .ExecuteNonQuery()
                                    End With
                                ElseIf i = 1 Then
                                    ' Keeps the first 17 characters, so a 20-character IC number
                                    ' loses its last 3. A row is returned when either column
                                    ' exceeds 17, so the other column may pass through unchanged.
                                    If row(1).ToString().Length > 17 Then
                                        strColumn1ToTruncate = row(1).ToString().Substring(0, 17)
                                    Else
                                        strColumn1ToTruncate = row(1).ToString()
                                    End If

                                    If row(2).ToString().Length > 17 Then
                                        strColumn2ToTruncate = row(2).ToString().Substring(0, 17)
                                    Else
                                        strColumn2ToTruncate = row(2).ToString()
                                    End If

                                    With SQLCmd
                                        .Connection = SQLConn
                                        .Transaction = SQLTrans

                                        '****Update DATA
                                        .CommandText = "update ttec_ted_party set IC_Number = @Column1,Party_CR_Number = @Column2 where Job_Number = @JobNumber and isnull(IC_Number,'') = @Original1 and isnull(Party_CR_Number,'') = @Original2 "
                                        .Parameters.Clear()
                                        ' A DBNull column gives "" through ToString, and
                                        ' isnull(...,'') in the WHERE turns NULL into '', so rows
                                        ' with a NULL column still match. The same "" then goes
                                        ' back as the new value, so such a NULL column ends up as
                                        ' an empty string.
                                        .Parameters.AddWithValue("@Original1", row(1).ToString())
                                        .Parameters.AddWithValue("@Original2", row(2).ToString())
                                        .Parameters.AddWithValue("@Column1", strColumn1ToTruncate)
                                        .Parameters.AddWithValue("@Column2", strColumn2ToTruncate)
                                        .Parameters.AddWithValue("@JobNumber", strJobNumber)
                                        .ExecuteNonQuery()
                                    End With
                                ElseIf i = 2 Then
                                    ' Uses the same 17-character cut as the party columns. The
                                    ' WHERE compares the column without isnull, which is enough
                                    ' because the query returns only values longer than 17, and
                                    ' those cannot be NULL.
                                    If row(1).ToString().Length > 17 Then
                                        strColumn1ToTruncate = row(1).ToString().Substring(0, 17)
                                    Else
                                        strColumn1ToTruncate = row(1).ToString()
                                    End If

                                    With SQLCmd
                                        .Connection = SQLConn
                                        .Transaction = SQLTrans

                                        '****Update DATA
                                        .CommandText = "update ttec_ted_invoice set Supplier_Manufacturer_Code = @Column1 where Job_Number = @JobNumber and Supplier_Manufacturer_Code = @Original1 "
                                        .Parameters.Clear()
                                        .Parameters.AddWithValue("@Original1", row(1).ToString())
                                        .Parameters.AddWithValue("@Column1", strColumn1ToTruncate)
                                        .Parameters.AddWithValue("@JobNumber", strJobNumber)
                                        .ExecuteNonQuery()
                                    End With
                                ElseIf i = 3 Then
                                    ' Applies the same 17-character cut and the same
                                    ' original-value match as the invoice branch, here to
                                    ' CASC_Product_Code.
                                    If row(1).ToString().Length > 17 Then
                                        strColumn1ToTruncate = row(1).ToString().Substring(0, 17)
                                    Else
                                        strColumn1ToTruncate = row(1).ToString()
                                    End If

                                    With SQLCmd
                                        .Connection = SQLConn
                                        .Transaction = SQLTrans

                                        '****Update DATA
                                        .CommandText = "update ttec_ted_item_casc_product set CASC_Product_Code = @Column1 where Job_Number = @JobNumber and CASC_Product_Code = @Original1 "
                                        .Parameters.Clear()
                                        .Parameters.AddWithValue("@Original1", row(1).ToString())
                                        .Parameters.AddWithValue("@Column1", strColumn1ToTruncate)
                                        .Parameters.AddWithValue("@JobNumber", strJobNumber)
                                        .ExecuteNonQuery()
                                    End With
                                End If

                                ' The bar advances one step per updated row across all four result
                                ' sets. Its Maximum and Value are not set in this method.
                                Me.TradeEProgressBar.PerformStep()
                            Next

                            SQLTrans.Commit()
                        End If
                    Next

                    SQLCmd = Nothing
                    SQLConn.Close()

                    ' True is set only after every result set that had rows has been committed.
                    AlterTableColumnValues = True

                Catch ex As SqlException
                    ' Rolls back only the transaction of the table being processed, so tables
                    ' already committed keep their shortened values. The error is then rethrown to
                    ' the caller.
                    If SQLTrans IsNot Nothing Then SQLTrans.Rollback()
                    SQLTrans = Nothing

                    SQLConn.Close()

                    Throw ex
                Catch ex As Exception
                    If SQLTrans IsNot Nothing Then SQLTrans.Rollback()
                    SQLTrans = Nothing

                    SQLConn.Close()

                    Throw ex
                End Try

            ' The SQLite branch is empty, so for that database type nothing is shortened and the
            ' result is False.
            Case "SQLite"
        End Select

    End Function
#End Region

#Region "Perform Code Maintainence Updates"
    ''' <summary>
    ''' Runs the six-sheet code import once, and a marker file in the system directory records a
    ''' successful run. While the marker exists, calls do nothing. Nothing happens either when
    ''' AllCuscomCodes.xls is missing from the database directory.
    ''' </summary>
    Private Function PerformCodeMaintainenceUpdates() As Boolean
        ' An existing marker means the import already succeeded, which is why the Then branch is
        ' empty.
        If File.Exists(CalnoRixRegReader.getSystemDirectory() & "UpdateCodeMaintainencev4.1.txt") = True Then
        Else
            Me.PaneCaption3.Caption = "By SG CUSTOMS - CUSCOM CODES Updates Available"
            Me.PaneCaption3.Update()

            If File.Exists(CalnoRixRegReader.getDatabaseDirectory() & "AllCuscomCodes.xls") = True Then
                ' The sheet and table names come from the list inside ImportCodeSheets. The empty
                ' TableName only appears in its failure caption.
                If Me.ImportCodeSheets(CalnoRixRegReader.getDatabaseDirectory() & "AllCuscomCodes.xls", "", "", False) Then
                    Me.PaneCaption1.Caption = "CUSCOM CodeMaintainence updates succesfully done."
                    Me.PaneCaption1.Update()
                    ' The one-second pause keeps the success caption on screen before the marker
                    ' is written and control returns.
                    Thread.Sleep(1000)
                    ' ImportCodeSheets catches sheet read and SQL errors and shows them in the
                    ' caption. A sheet read failure still lets this marker be written, while an SQL
                    ' failure leaves it unwritten. Once written, later runs skip the import.
                    File.Create(CalnoRixRegReader.getSystemDirectory() & "UpdateCodeMaintainencev4.1.txt").Close()
                End If
            End If
        End If
    End Function
#End Region

#Region "Verify whether ExcelFile has correct data"
    ''' <summary>
    ''' Returns True when Sheet1 has rows, its header names match one of six known column pairs, and
    ''' the file is not zero bytes long. The pairs are tried in order and only the first match
    ''' counts, so a sheet holding both "Inhouse Short Code" and "AdditionalProcedureCode" is judged
    ''' by that pair even if it also has "HS Code". An empty sheet, unknown headers or a read error
    ''' each give False.
    ''' </summary>
    Private Function VerifyExcelFile(ByVal strFileName As String) As Boolean
        Dim objFileInfo As System.IO.FileInfo

        ' This fresh Exception is never thrown. Its Source only carries a message for the log
        ' entry.
        Dim ExceptionEvent As System.Exception = New System.Exception

        Dim ExcelDataSet As New DataTable
        ' The first sheet row supplies the column names checked below.
        Dim OleDBConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
        "Data Source=" & strFileName & ";" & _
        "Extended Properties=Excel 8.0;"
        Dim OleDBConnectionObject As OleDbConnection = Nothing

        PaneCaption1.Caption = "Verifying Excel data file for ..." & Path.GetFileName(strFileName)
        PaneCaption1.Update()
        Thread.Sleep(1000)

        Try
            ' The sheet's first row supplies the column names, and the remaining rows become the
            ' table's rows.
            CalnoRixExcelUtilities.fn_DirectFetchExcelFile(strFileName, "Sheet1", ExcelDataSet) ' ExcelDataReader in place of Jet OLE DB

            ' An empty sheet returns the default False without any log entry.
            If ExcelDataSet.Rows.Count = 0 Then
                Exit Function
            End If

            If ExcelDataSet.Columns.Contains("Inhouse short code") = True And ExcelDataSet.Columns.Contains("CASC Product Code") = True Then

                objFileInfo = My.Computer.FileSystem.GetFileInfo(strFileName)

                ' File length is checked only after the headers match. A zero-length file falls
                ' out of the If chain, so the function returns False.
                If objFileInfo.Length = 0 Then
                    ExceptionEvent.Source = "Error at VerifyExcelFile, Details: CASCProductCode file not valid."
                    ' A log entry is written only when the user is in the Administrator role, and
                    ' other users leave no record.
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ExceptionEvent)
                Else
                    VerifyExcelFile = True
                    Exit Function
                End If

            ElseIf ExcelDataSet.Columns.Contains("Country Code") = True And ExcelDataSet.Columns.Contains("Country Name") = True Then

                objFileInfo = My.Computer.FileSystem.GetFileInfo(strFileName)

                If objFileInfo.Length = 0 Then
                    ExceptionEvent.Source = "Error at VerifyExcelFile, Details: CountryCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ExceptionEvent)
                Else
                    VerifyExcelFile = True
                    Exit Function
                End If
            ElseIf ExcelDataSet.Columns.Contains("Inhouse Short Code") = True And ExcelDataSet.Columns.Contains("AdditionalProcedureCode") = True Then

                objFileInfo = My.Computer.FileSystem.GetFileInfo(strFileName)

                If objFileInfo.Length = 0 Then
                    ExceptionEvent.Source = "Error at VerifyExcelFile, Details: AdditionalProcedureCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ExceptionEvent)
                Else
                    VerifyExcelFile = True
                    Exit Function
                End If
            ElseIf ExcelDataSet.Columns.Contains("Inhouse Short Code") = True And ExcelDataSet.Columns.Contains("HS Code") = True Then

                objFileInfo = My.Computer.FileSystem.GetFileInfo(strFileName)

                If objFileInfo.Length = 0 Then
                    ExceptionEvent.Source = "Error at VerifyExcelFile, Details: HSCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ExceptionEvent)
                Else
                    VerifyExcelFile = True
                    Exit Function
                End If
            ElseIf ExcelDataSet.Columns.Contains("Port Code") = True And ExcelDataSet.Columns.Contains("Port Name") = True Then

                objFileInfo = My.Computer.FileSystem.GetFileInfo(strFileName)

                If objFileInfo.Length = 0 Then
                    ExceptionEvent.Source = "Error at VerifyExcelFile, Details: PortCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ExceptionEvent)
                Else
                    VerifyExcelFile = True
                    Exit Function
                End If
            ElseIf ExcelDataSet.Columns.Contains("Inhouse Short Code") = True And ExcelDataSet.Columns.Contains("Place Code") = True Then

                objFileInfo = My.Computer.FileSystem.GetFileInfo(strFileName)

                If objFileInfo.Length = 0 Then
                    ExceptionEvent.Source = "Error at VerifyExcelFile, Details: PlaceCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ExceptionEvent)
                Else
                    VerifyExcelFile = True
                    Exit Function
                End If
            End If

        Catch ex As System.Exception
            ' Read errors are shown in the caption, logged for administrators and swallowed, so
            ' the caller just sees False.
            Me.PaneCaption1.Text = "Code Updates Error at VerifyExcelFile,Details: " & ex.Message
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ex)
        Finally
            If Not OleDBConnectionObject Is Nothing Then
                If OleDBConnectionObject.State = ConnectionState.Open Then
                    OleDBConnectionObject.Dispose()
                End If
            End If
        End Try

    End Function
#End Region

#Region "Function to format file size"

    ''' <summary>
    ''' Picks a unit by thresholds measured in kilobytes: under 1024 bytes as whole bytes, under
    ''' 1000 KB as KB, under 1,000,000 KB as MB, and under 10,000,000 KB as GB. Anything larger
    ''' returns the empty string. For example, 1536 bytes is 1.5 KB and prints as "1.50KB" with the
    ''' "N" format's two decimals. 2,097,152 bytes is 2048 KB, which is past 1000, so it prints as
    ''' "2.00MB".
    ''' </summary>
    Private Function FormatFileSize(ByVal Size As Long) As String
        '// Default size returned.
        Dim result As String = String.Empty

        Try
            ' Get Kb size first
            Dim kb As Integer = 1024 : Dim _
            MB As Integer = kb * kb
            ' If the size is smaller than 1Kb then display size in bytes
            If Size < kb Then
                result = Size.ToString("D") & " bytes"
            Else
                Dim lofnumber As Double = CType((Size / CType(kb, Double)), Double)
                ' If the size is smaller than 1000Kb (i.e. 0.97Mb, 534.54Kb)
                ' display it as Kb
                If lofnumber < 1000 Then
                    ' The cut-off is 1000 rather than 1024, so 1,000,000 bytes (976.56 KB) shows
                    ' as "976.56KB", while 1,024,000 bytes (exactly 1000 KB) shows as "0.98MB".
                    result = (Size / CType(kb, Double)).ToString("N") & "KB"
                Else
                    ' display it as Mb
                    If lofnumber < 1000000 Then
                        result = (Size / CType(MB, Double)).ToString("N") & "MB"
                    Else
                        ' display it as Gb
                        If lofnumber < 10000000 Then
                            result = (Size / CType(MB, Double) / CType(kb, Double)).ToString("N") & "GB"
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' If formatting fails for any reason, the plain byte count is returned instead.
            result = Size.ToString()
        End Try
        Return result
    End Function
#End Region

#Region "Function to import SQLinsert script file"
    ''' <summary>
    ''' Loads Sheet1 of a single-code workbook into dtExcelDatas and passes it to the import routine
    ''' chosen by TableName, all inside one transaction that is committed only if that routine
    ''' returns without error. A read failure or an empty sheet ends the call after setting the
    ''' caption and logging, before any connection opens. Import errors are logged and rolled back
    ''' but not rethrown, so the caller gets no result.
    ''' </summary>
    Private Sub ImportExcelData(ByVal strFileName As String, ByVal SQLTableName As String, ByVal TableName As String, Optional ByVal mbolSGPlaceCode As Boolean = False)
        Dim strDBType As String = CalnoRixRegReader.getDatabaseType()
        Dim dtTable As DataTable

        Dim ExceptionEvent As System.Exception = New System.Exception

        dtTable = New DataTable
        ' dtExcelDatas is a class field, and each call replaces it with a fresh table.
        dtExcelDatas = New DataTable

        Me.PaneCaption1.Caption = "Importing Codes for " & TableName
        Me.PaneCaption1.Update()

        Dim OleDBConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
        "Data Source=" & strFileName & ";" & _
        "Extended Properties=Excel 8.0;"

        Try
            CalnoRixExcelUtilities.fn_DirectFetchExcelFile(strFileName, "Sheet1", dtExcelDatas) ' ExcelDataReader in place of Jet OLE DB
            dtExcelDatas.TableName = SQLTableName
        Catch ex As Exception
            Me.PaneCaption1.Text = "Code Updates at ImportExcelData,Details : Excel data import error " & ex.Message
        End Try


        ' Covers a failed read as well as an empty sheet, because after a failed fetch the table
        ' is still the empty one created above.
        If dtExcelDatas.Rows.Count = 0 Then
            Me.PaneCaption1.Text = "Code Updates import Failed for " & TableName
            ExceptionEvent.Source = Me.PaneCaption1.Text
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ExceptionEvent)
            Exit Sub
        End If

        Select Case strDBType
            Case "SQLEXPRESS"
                Dim strSQL As String = CalnoRixRegReader.getConnString(strDBType, "")

                'open the connection
                Dim SQLConn As New SqlConnection(strSQL)
                'create the sqlcommand
                Dim SQLCmd As New SqlCommand
                Dim SQLTrans As SqlTransaction = Nothing

                Try
                    SQLConn.Open()

                    'begin the transaction
                    SQLTrans = SQLConn.BeginTransaction

                    TradeEProgressBar.Visible = True
                    TradeEProgressBar.Value = 0
                    ' The bar is reset and sized to the sheet's row count before the import
                    ' routine runs.
                    TradeEProgressBar.Maximum = dtExcelDatas.Rows.Count

                    ' A TableName that matches none of these cases falls through, and an empty
                    ' transaction is committed.
                    Select Case TableName
                        Case "CASCProductCode"
                            ' For product codes, the link table is first cleared down to its MISC
                            ' rows in the same transaction, so a failed import also rolls back
                            ' that deletion.
                            CopyMISCtoTempTable(SQLConn, SQLTrans)
                            ImportProductCodes(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                        Case "CountryCode"
                            ImportCountryCodes(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                        Case "CustomsProcedureCode"
                            ImportCustomsProcedureCodes(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                        Case "HSCode"
                            ImportHSCodes(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                        Case "PortCode"
                            ImportPortCodes(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                        Case "SGPlaceCode"
                            ImportSGPlaceCode(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                    End Select

                    SQLTrans.Commit()
                    SQLTrans = Nothing
                    SQLConn.Close()
                    SQLConn.Dispose()

                Catch ex As Exception
                    ' Logs the error for administrators, rolls back, and does not rethrow.
                    Me.PaneCaption1.Caption = "Code Updates Error - Updates Failed.  Error has been logged."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ex)
                    If SQLTrans IsNot Nothing Then SQLTrans.Rollback()
                    SQLTrans = Nothing
                Finally
                    ' Closes the connection if an error left it open. On success it was already
                    ' closed above.
                    If Not SQLConn Is Nothing Then
                        If SQLConn.State = ConnectionState.Open Then
                            SQLConn.Close()
                        End If
                    End If
                End Try

            ' For SQLite the sheet is read and checked, but nothing is written.
            Case "SQLite"
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Imports six sheets from one workbook, each on its own connection and transaction. A failing
    ''' sheet is rolled back and the loop moves on, while sheets already committed stay. Returns
    ''' False when a sheet's SQL failed.
    ''' </summary>
    Private Function ImportCodeSheets(ByVal strFileName As String, ByVal SQLTableName As String, ByVal TableName As String, Optional ByVal mbolSGPlaceCode As Boolean = False) As Boolean
        Dim strDBType As String = CalnoRixRegReader.getDatabaseType()
        ' Starts as True and turns False only when a sheet's database work throws. Unreadable or
        ' empty sheets leave it unchanged.
        Dim bolImported As Boolean = True
        Dim dtTable As DataTable

        Dim ExceptionEvent As System.Exception = New System.Exception

        dtTable = New DataTable
        dtExcelDatas = New DataTable

        ' Each entry has the form "sheet name|database table name". The part before the bar
        ' selects the sheet and the import routine, and the part after becomes the DataTable's
        ' name.
        Dim arrCodes As New ArrayList
        arrCodes.Add("CPDCODE|ttec_casc_product_code_link_hs")
        arrCodes.Add("CTYCODE|ttec_country_code")
        arrCodes.Add("CPCCODE|ttec_customs_procedure_code_link_hs")
        arrCodes.Add("CHSCODE|ttec_harmonise_system_code")
        arrCodes.Add("PRTCODE|ttec_international_port_code")
        arrCodes.Add("LOCCODE|ttec_singapore_place_code")

        Dim arr() As String

        For i As Integer = 0 To arrCodes.Count - 1
            arr = arrCodes(i).ToString.Split("|"c)

            Dim OleDBConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
            "Data Source=" & strFileName & ";" & _
            "Extended Properties=Excel 8.0;"


            ' A new table is made for each sheet, so a failed read leaves it empty and the row
            ' check below skips that sheet.
            dtExcelDatas = New DataTable

            Try
                CalnoRixExcelUtilities.fn_DirectFetchExcelFile(strFileName, arr(0), dtExcelDatas) ' ExcelDataReader in place of Jet OLE DB
                dtExcelDatas.TableName = arr(1)
            Catch ex As Exception
                Me.PaneCaption1.Text = "Code Updates at ImportExcelData,Details : Excel data import error " & ex.Message
            End Try

            If dtExcelDatas.Rows.Count = 0 Then
                Me.PaneCaption1.Text = "Code Updates import Failed for " & TableName
                ExceptionEvent.Source = Me.PaneCaption1.Text
                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ExceptionEvent)
                ' Moves on to the next sheet without opening a connection.
                Continue For
            End If

            Select Case strDBType
                Case "SQLEXPRESS"
                    Dim strSQL As String = CalnoRixRegReader.getConnString(strDBType, "")

                    'open the connection
                    Dim SQLConn As New SqlConnection(strSQL)
                    Dim SQLTrans As SqlTransaction = Nothing

                    Try
                        SQLConn.Open()

                        'begin the transaction
                        SQLTrans = SQLConn.BeginTransaction

                        TradeEProgressBar.Visible = True
                        TradeEProgressBar.Value = 0
                        TradeEProgressBar.Maximum = dtExcelDatas.Rows.Count

                        ' Unlike in ImportExcelData, the CPDCODE path imports product codes
                        ' without first calling CopyMISCtoTempTable.
                        Select Case arr(0)
                            Case "CPDCODE"
                                PaneCaption1.Caption = "Importing Codes for CASCProductCode..."
                                PaneCaption1.Update()
                                ImportProductCodes(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                            Case "CTYCODE"
                                PaneCaption1.Caption = "Importing Codes for CountryCode..."
                                PaneCaption1.Update()
                                ImportCountryCodes(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                            Case "CPCCODE"
                                PaneCaption1.Caption = "Importing Codes for CustomsProcedureCode"
                                PaneCaption1.Update()
                                ImportCustomsProcedureCodes(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                            Case "CHSCODE"
                                PaneCaption1.Caption = "Importing Codes for HSCode..."
                                PaneCaption1.Update()
                                ImportHSCodes(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                            Case "PRTCODE"
                                PaneCaption1.Caption = "Importing Codes for PortCode..."
                                PaneCaption1.Update()
                                ImportPortCodes(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                            Case "LOCCODE"
                                PaneCaption1.Caption = "Importing Codes for PlaceCode..."
                                PaneCaption1.Update()
                                ImportSGPlaceCode(dtExcelDatas, strDBType, SQLConn, SQLTrans)
                        End Select

                        SQLTrans.Commit()
                        SQLTrans = Nothing
                        SQLConn.Close()
                        SQLConn.Dispose()

                        dtExcelDatas = Nothing
                    Catch ex As Exception
                        Me.PaneCaption1.Caption = "Code Updates Error - Updates Failed.  Error has been logged."
                        If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ex)
                        bolImported = False
                        If SQLTrans IsNot Nothing Then SQLTrans.Rollback()
                        SQLTrans = Nothing
                    Finally
                        If Not SQLConn Is Nothing Then
                            If SQLConn.State = ConnectionState.Open Then
                                SQLConn.Close()
                            End If
                        End If
                    End Try

                ' For SQLite each sheet is read and then skipped, and the result stays True.
                Case "SQLite"

            End Select


        Next
        Return bolImported
    End Function

    ''' <summary>
    ''' Empties ttec_casc_product_code_link_hs except for its rows whose CASC_Product_Code is
    ''' 'MISC'. It parks those rows in a session temp table, deletes every row, and copies them
    ''' back. All four commands run on the caller's connection and transaction, so a rollback
    ''' restores the deleted rows.
    ''' </summary>
    Public Sub CopyMISCtoTempTable(ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)

        Dim objCmd As SqlCommand

        ' The temp table's six columns must match ttec_casc_product_code_link_hs in count and
        ' order, because the copies below use SELECT *. A second call on the same open connection
        ' fails, because #TmpCASCCode already exists there.
        objCmd = New SqlCommand("CREATE TABLE #TmpCASCCode ([Inhouse_Short_Code] [varchar](10) NOT NULL,[CASC_Product_Code] [varchar](18) NOT NULL," & vbTab & "[CASC_Product_Quantity] [decimal](16, 4) NULL,[CASC_Product_UOM] [varchar](3) NULL,[Time_Stamp] [datetime] NULL,[Description_1] [varchar](255) NULL)", destConnection)
        objCmd.Transaction = trans
        objCmd.ExecuteNonQuery()
        objCmd = Nothing

        objCmd = New SqlCommand("INSERT INTO #TmpCASCCode ([Inhouse_Short_Code],[CASC_Product_Code],[CASC_Product_Quantity],[CASC_Product_UOM],[Time_Stamp],[Description_1]) SELECT * FROM ttec_casc_product_code_link_hs WHERE CASC_Product_Code = 'MISC'", destConnection)
        objCmd.Transaction = trans
        objCmd.ExecuteNonQuery()
        objCmd = Nothing

        ' At this point the MISC rows exist only in #TmpCASCCode, so the copy back on the next
        ' command must run on this same connection.
        objCmd = New SqlCommand("DELETE FROM ttec_casc_product_code_link_hs", destConnection)
        objCmd.Transaction = trans
        objCmd.ExecuteNonQuery()
        objCmd = Nothing

        objCmd = New SqlCommand("INSERT INTO ttec_casc_product_code_link_hs ([Inhouse_Short_Code],[CASC_Product_Code],[CASC_Product_Quantity],[CASC_Product_UOM],[Time_Stamp],[Description_1]) SELECT * FROM #TmpCASCCode WHERE CASC_Product_Code = 'MISC'", destConnection)
        objCmd.Transaction = trans
        ' The temp table is not dropped here. It lasts until the connection's session ends.
        objCmd.ExecuteNonQuery()

    End Sub

End Class
