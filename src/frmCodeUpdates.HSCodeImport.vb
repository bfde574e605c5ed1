' Loads spreadsheet rows, already read into DataTables, into two SQL Server tables: the
' product-code link table and the HS code table. Every statement runs on the connection and
' transaction the caller passes in, and nothing is committed here. ImportProductCodes,
' UpdateHSCodes and ImportHSCodes each delete the target table and then insert one parameterized
' row per sheet row; UpdateProductCodes only appends, and CopyMISCtoTempTable cuts the link table
' down to its MISC rows. The positional methods map sheet column n to the nth parameter, so the
' sheet's column order is part of the contract, while ImportProductCodes reads cells by header
' name. Each insert loop checks UpdateWorker.CancellationPending before every row; on a request it
' rolls back, closes the connection and returns normally.
Imports System.Data
Imports System.Data.SqlClient
Imports CalnoRix.Utilities
Imports System.ComponentModel
Imports System.Globalization

Partial Public Class frmCodeUpdates
    Inherits System.Windows.Forms.Form

#Region "HS Code Import"
    ''' <summary>
    ''' Appends one link-table row per sheet row without deleting existing rows, reading cells by
    ''' position. Sheet columns 0, 1, 3 and 5 supply the short code, product code, unit of measure
    ''' and description. Columns 2 and 4 are ignored in favour of a fixed quantity and the current
    ''' time.
    ''' </summary>
    Public Sub UpdateProductCodes(ByVal DtExcelTable As DataTable, ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)
        Try
            Dim columnIndex As Integer
            Dim cmd As SqlCommand
            Dim dtHSTemp As New DataTable
            dtHSTemp.Locale = CultureInfo.InvariantCulture
            ' Merging into a new table leaves the caller's DataTable untouched; the invariant
            ' locale fixes how the copy compares and sorts text.
            dtHSTemp.Merge(DtExcelTable)
            ' Setting this sort throws if the merged table has no column headed HS Code, so the
            ' sheet must carry that header even though values are read by position below.
            dtHSTemp.DefaultView.Sort = "HS Code ASC"
            dtHSTemp.AcceptChanges()

            Dim strtblCreate As String = "INSERT INTO ttec_casc_product_code_link_hs ([Inhouse_Short_Code],[CASC_Product_Code],[CASC_Product_Quantity],[CASC_Product_UOM],[Time_Stamp],[Description_1])VALUES " & _
                "(@Inhouse_Short_Code,@CASC_Product_Code,@CASC_Product_Quantity,@CASC_Product_UOM,@Time_Stamp,@Description_1) "
            cmd = New SqlCommand(strtblCreate, destConnection)
            cmd.Transaction = trans
            cmd.CommandType = CommandType.Text
            ' Parameters are added in placeholder order so that loop index 0 to 5 matches both the
            ' SQL column and the sheet column at the same position; the values given here are
            ' replaced before every execute.
            cmd.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@CASC_Product_Code", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@CASC_Product_Quantity", SqlDbType.Decimal)
            cmd.Parameters.AddWithValue("@CASC_Product_UOM", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)
            cmd.Parameters.AddWithValue("@Description_1", SqlDbType.VarChar)

            columnIndex = 0
            For Each myRow As DataRow In dtHSTemp.Rows
                columnIndex = 0
                ' The test comes after the increment, so the body runs for indexes 0 through 5,
                ' six passes; after index 5 the index becomes 6 and the loop ends.
                Do
                    If columnIndex = 2 Then
                        ' Quantity is always the fixed text 0.00, whatever sheet column 2 holds.
                        cmd.Parameters(columnIndex).Value = "0.00"
                    ElseIf columnIndex = 4 Then
                        ' Read per row, so rows inserted in one run can carry slightly different
                        ' times.
                        cmd.Parameters(columnIndex).Value = Date.Now
                    Else
                        ' Cells pass through unchanged, so a null cell inserts NULL, and the row
                        ' indexer throws if the sheet has fewer than six columns.
                        cmd.Parameters(columnIndex).Value = myRow(columnIndex)
                    End If

                    columnIndex += 1
                Loop Until columnIndex > 5

                ' Checked after the row's parameters are filled but before it is sent, so a cancel
                ' leaves that row unsent. The rollback also undoes every row this call inserted
                ' and any earlier work in the same transaction.
                If UpdateWorker.CancellationPending = True Then
                    trans.Rollback()
                    ' This clears only the ByVal copy. The caller's variable still refers to the
                    ' rolled-back transaction and the connection is now closed, so a later Commit
                    ' on it by the caller would fail.
                    trans = Nothing
                    destConnection.Close()
                    Exit Sub
                Else
                    cmd.ExecuteNonQuery()
                End If

            Next
            cmd = Nothing
        Catch ex As Exception
            ' A bare Throw keeps the original stack trace. Nothing is rolled back here, so the
            ' caller decides what happens to the transaction.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Cuts the link table down to only the rows whose product code is MISC. Those rows are parked
    ''' in a session temp table, the live table is emptied, and they are copied back. All of it runs
    ''' in the caller's transaction, so a rollback restores the full table.
    ''' </summary>
    Public Sub CopyMISCtoTempTable(ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)

        ' #TmpCASCCode is a local temp table bound to this connection's session and is never
        ' dropped here, so a second call on the same open connection fails at this CREATE.
        Dim cmd As New SqlCommand("CREATE TABLE #TmpCASCCode ([Inhouse_Short_Code] [varchar](10) NOT NULL,[CASC_Product_Code] [varchar](18) NOT NULL," & vbTab & "[CASC_Product_Quantity] [decimal](16, 4) NULL,[CASC_Product_UOM] [varchar](3) NULL,[Time_Stamp] [datetime] NULL,[Description_1] [varchar](255) NULL)", destConnection)
        cmd.Transaction = trans
        cmd.ExecuteNonQuery()
        cmd = Nothing

        ' The six listed columns are copied by name from the live table.
        cmd = New SqlCommand("INSERT INTO #TmpCASCCode ([Inhouse_Short_Code],[CASC_Product_Code],[CASC_Product_Quantity],[CASC_Product_UOM],[Time_Stamp],[Description_1]) SELECT [Inhouse_Short_Code],[CASC_Product_Code],[CASC_Product_Quantity],[CASC_Product_UOM],[Time_Stamp],[Description_1] FROM ttec_casc_product_code_link_hs WHERE CASC_Product_Code = 'MISC'", destConnection)
        cmd.Transaction = trans
        cmd.ExecuteNonQuery()
        cmd = Nothing

        ' Removes every row, MISC rows included; these survive only through the temp copy made
        ' just before, so the copy must stay ahead of this delete.
        cmd = New SqlCommand("DELETE FROM ttec_casc_product_code_link_hs", destConnection)
        cmd.Transaction = trans
        cmd.ExecuteNonQuery()
        cmd = Nothing

        ' SELECT * depends on the temp table declaring its columns in the same order as this
        ' column list. Adding or reordering a column in either place breaks the mapping.
        cmd = New SqlCommand("INSERT INTO ttec_casc_product_code_link_hs ([Inhouse_Short_Code],[CASC_Product_Code],[CASC_Product_Quantity],[CASC_Product_UOM],[Time_Stamp],[Description_1]) SELECT * FROM #TmpCASCCode WHERE CASC_Product_Code = 'MISC'", destConnection)
        cmd.Transaction = trans
        cmd.ExecuteNonQuery()


    End Sub

    ''' <summary>
    ''' Replaces the whole link table, MISC rows included, with one row per sheet row. Cells are
    ''' read by the headers HS Code, Product Code, Product UOM, Product Description and ReferenceId.
    ''' The indicator, control-department and release fields get fixed defaults, and exceptions are
    ''' not caught, so they reach the caller.
    ''' </summary>
    Public Sub ImportProductCodes(ByVal  DtExcelTable As DataTable, ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)
        ' The delete runs in the caller's transaction, so the cancellation rollback below brings
        ' these rows back.
        Dim cmdTrunHS As New SqlCommand("DELETE FROM ttec_casc_product_code_link_hs", destConnection)
        cmdTrunHS.Transaction = trans
        cmdTrunHS.ExecuteNonQuery()
        cmdTrunHS = Nothing
        Dim x As Integer
        Dim strSQL As String = "INSERT INTO [ttec_casc_product_code_link_hs]([Inhouse_Short_Code],[CASC_Product_Code],[CASC_Product_Quantity],[CASC_Product_UOM],[Time_Stamp],[Description_1],[Import_Indicator], [IM_Control_Departement], [IM_CD_Description], [Export_Indicator], [Ex_Control_Departement],[Ex_CD_Description],[Transhipment_Indicator],[TP_Control_Departement],[TP_CD_Description],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber],[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate]) VALUES (@Inhouse_Short_Code,@CASC_Product_Code,@CASC_Product_Quantity,@CASC_Product_UOM, @Time_Stamp, @Description_1, @Import_Indicator,@IM_Control_Departement, @IM_CD_Description, @Export_Indicator,@Ex_Control_Departement, @Ex_CD_Description, @Transhipment_Indicator, @TP_Control_Departement, @TP_CD_Description, @ReleaseNumber, @ReleaseDate,@PreviousReleaseNumber, @PreviousReleaseDate, @ReferenceID, @EffectiveDate,@ExpiryDate)"
        Dim cmdTrunHS1 As SqlCommand = New SqlCommand(strSQL, destConnection)
        cmdTrunHS1.Transaction = trans
        ' Zero removes the time limit, so a slow insert waits instead of timing out.
        cmdTrunHS1.CommandTimeout = 0
        cmdTrunHS1.CommandType = CommandType.Text
        x = 0
        For Each dr As DataRow In DtExcelTable.Rows
            ' Parameters are rebuilt for every row, so each SQL type is inferred afresh from that
            ' row's value; for example, False becomes a bit and Date.Now a date-time.
            cmdTrunHS1.Parameters.Clear()
            ' The sheet's HS Code column feeds Inhouse_Short_Code. A missing header makes the
            ' named lookup throw, leaving the delete pending in the uncommitted transaction.
            cmdTrunHS1.Parameters.AddWithValue("@Inhouse_Short_Code", dr.Item("HS Code"))
            cmdTrunHS1.Parameters.AddWithValue("@CASC_Product_Code", dr.Item("Product Code"))
            cmdTrunHS1.Parameters.AddWithValue("@CASC_Product_Quantity", "0.00")
            cmdTrunHS1.Parameters.AddWithValue("@CASC_Product_UOM", dr.Item("Product UOM"))
            ' Taken per row, so rows from one run can differ slightly in time.
            cmdTrunHS1.Parameters.AddWithValue("@Time_Stamp", Date.Now)
            cmdTrunHS1.Parameters.AddWithValue("@Description_1", dr.Item("Product Description"))
            cmdTrunHS1.Parameters.AddWithValue("@Import_Indicator", False)
            cmdTrunHS1.Parameters.AddWithValue("@IM_Control_Departement", "")
            cmdTrunHS1.Parameters.AddWithValue("@IM_CD_Description", "")
            cmdTrunHS1.Parameters.AddWithValue("@Export_Indicator", False)
            cmdTrunHS1.Parameters.AddWithValue("@Ex_Control_Departement", "")
            cmdTrunHS1.Parameters.AddWithValue("@Ex_CD_Description", "")

            cmdTrunHS1.Parameters.AddWithValue("@Transhipment_Indicator", False)
            cmdTrunHS1.Parameters.AddWithValue("@TP_Control_Departement", "")
            cmdTrunHS1.Parameters.AddWithValue("@TP_CD_Description", "")
            cmdTrunHS1.Parameters.AddWithValue("@ReleaseNumber", "")
            ' All four date fields get the shared CalnoRixConstant.MinDate value instead of
            ' anything from the sheet.
            cmdTrunHS1.Parameters.AddWithValue("@ReleaseDate", CalnoRixConstant.MinDate)
            cmdTrunHS1.Parameters.AddWithValue("@PreviousReleaseNumber", "")
            cmdTrunHS1.Parameters.AddWithValue("@PreviousReleaseDate", CalnoRixConstant.MinDate)
            cmdTrunHS1.Parameters.AddWithValue("@ReferenceID", dr.Item("ReferenceId"))
            cmdTrunHS1.Parameters.AddWithValue("@EffectiveDate", CalnoRixConstant.MinDate)
            cmdTrunHS1.Parameters.AddWithValue("@ExpiryDate", CalnoRixConstant.MinDate)
            ' Checked per row before sending. The rollback also restores the rows removed by the
            ' DELETE above.
            If UpdateWorker.CancellationPending = True Then
                trans.Rollback()
                trans = Nothing
                destConnection.Close()
                Exit Sub
            Else
                cmdTrunHS1.ExecuteNonQuery()

            End If

        Next
        cmdTrunHS1 = Nothing

    End Sub

    ''' <summary>
    ''' Replaces every row in TTEC_HARMONISE_SYSTEM_CODE with the spreadsheet rows, mapped by column
    ''' position 0 through 45. Any error is reported in a message box and not rethrown.
    ''' </summary>
    Private Sub UpdateHSCodes(ByVal DtExcelTable As DataTable, ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)
        ' Holds the key of the row being processed so the error message can name it; it stays
        ' empty if the failure happens before the first row is read.
        Dim HSecode As String = String.Empty
        Try
            Dim cmd As SqlCommand
            Dim columnIndex As Integer
            Dim dtHSTemp As New DataTable
            dtHSTemp.Locale = CultureInfo.InvariantCulture
            ' As in UpdateProductCodes, rows are copied into a private table, and the HS Code sort
            ' needs that header even though cells are read by position.
            dtHSTemp.Merge(DtExcelTable)
            dtHSTemp.DefaultView.Sort = "HS Code ASC"
            dtHSTemp.AcceptChanges()

            ' The delete shares the caller's transaction, so the cancel rollback restores the old
            ' rows; the error path below does not roll back.
            cmd = New SqlCommand("DELETE FROM TTEC_HARMONISE_SYSTEM_CODE", destConnection)
            cmd.Transaction = trans
            cmd.ExecuteNonQuery()
            cmd = Nothing

            Dim strtblCreate As String = "INSERT INTO TTEC_HARMONISE_SYSTEM_CODE ( Inhouse_Short_Code, HS_Code, SITC_Code, " & _
                "Description_1, Description_2, Description_3, Description_4, HS_UOM, HS_Type, " & _
                "Six_Digit_AHTN_Indicator, Brand, Model, Controlled_Indicator, Import_Indicator, " & _
                "Export_Indicator, Transhipment_Indicator, Duty_Rate_Description, Duty_Rate_UOM, " & _
                "Duty_Rate_Type, Duty_Rate_1_Full, Duty_Rate_2_Excise, Duty_Rate_3, Preferential_Rate, " & _
                "PO_Import_Indicator, PO_Export_Indicator, PO_Both_Indicator, " & _
                "PO_Description, Time_Stamp, Other_Tax_Rate, IM_CA_Description, EX_CA_Description, " & _
                "TP_CA_Description, ReleaseNumber, ReleaseDate, PreviousReleaseNumber, " & _
                "PreviousReleaseDate, ReferenceID, Description_5, Description_6, Description_7, Description_8, " & _
                "Description_9, Description_10, Description_11,EffectiveDate, ExpiryDate) VALUES " & _
                "( @Inhouse_Short_Code, @HS_Code, @SITC_Code, " & _
                "@Description_1, @Description_2, @Description_3, @Description_4, @HS_UOM, @HS_Type, " & _
                "@Six_Digit_AHTN_Indicator, @Brand, @Model, @Controlled_Indicator, @Import_Indicator, " & _
                "@Export_Indicator, @Transhipment_Indicator, @Duty_Rate_Description, @Duty_Rate_UOM, " & _
                "@Duty_Rate_Type, @Duty_Rate_1_Full, @Duty_Rate_2_Excise, @Duty_Rate_3, @Preferential_Rate,  " & _
                "@PO_Import_Indicator, @PO_Export_Indicator, @PO_Both_Indicator,  " & _
                "@PO_Description, @Time_Stamp, @Other_Tax_Rate, @IM_CA_Description, @EX_CA_Description, " & _
                "@TP_CA_Description, @ReleaseNumber, @ReleaseDate, @PreviousReleaseNumber, " & _
                "@PreviousReleaseDate, @ReferenceID, @Description_5, @Description_6, @Description_7, @Description_8, " & _
                "@Description_9, @Description_10, @Description_11,@EffectiveDate, @ExpiryDate)"
            cmd = New SqlCommand(strtblCreate, destConnection)
            cmd.Transaction = trans
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = 120 'two minutes
            ' Forty-six parameters are added in placeholder order, so index n is both the nth SQL
            ' column and the nth sheet column. For example, index 19 is Duty_Rate_1_Full and index
            ' 45 is ExpiryDate. Inserting or removing one parameter shifts every later mapping.
            cmd.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@HS_Code", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@SITC_Code", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Description_1", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Description_2", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Description_3", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Description_4", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@HS_UOM", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@HS_Type", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Six_Digit_AHTN_Indicator", SqlDbType.TinyInt)
            cmd.Parameters.AddWithValue("@Brand", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Model", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Controlled_Indicator", SqlDbType.TinyInt)
            cmd.Parameters.AddWithValue("@Import_Indicator", SqlDbType.TinyInt)
            cmd.Parameters.AddWithValue("@Export_Indicator", SqlDbType.TinyInt)
            cmd.Parameters.AddWithValue("@Transhipment_Indicator", SqlDbType.TinyInt)
            cmd.Parameters.AddWithValue("@Duty_Rate_Description", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Duty_Rate_UOM", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Duty_Rate_Type", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Duty_Rate_1_Full", SqlDbType.Decimal)
            cmd.Parameters.AddWithValue("@Duty_Rate_2_Excise", SqlDbType.Decimal)
            cmd.Parameters.AddWithValue("@Duty_Rate_3", SqlDbType.Decimal)
            cmd.Parameters.AddWithValue("@Preferential_Rate", SqlDbType.Decimal)
            cmd.Parameters.AddWithValue("@PO_Import_Indicator", SqlDbType.TinyInt)
            cmd.Parameters.AddWithValue("@PO_Export_Indicator", SqlDbType.TinyInt)
            cmd.Parameters.AddWithValue("@PO_Both_Indicator", SqlDbType.TinyInt)
            cmd.Parameters.AddWithValue("@PO_Description", SqlDbType.VarChar)
            ' This value is set once, but the loop overwrites index 27 with sheet column 27 on
            ' every row. The inserted Time_Stamp therefore comes from the sheet, or is an empty
            ' string when that cell is blank.
            cmd.Parameters.AddWithValue("@Time_Stamp", Date.Now)
            cmd.Parameters.AddWithValue("@Other_Tax_Rate", SqlDbType.Decimal)
            cmd.Parameters.AddWithValue("@IM_CA_Description", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@EX_CA_Description", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@TP_CA_Description", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
            cmd.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
            cmd.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Description_5", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Description_6", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Description_7", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Description_8", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Description_9", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Description_10", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@Description_11", SqlDbType.VarChar)
            cmd.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
            cmd.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)

            columnIndex = 0
            For Each myRow As DataRow In dtHSTemp.Rows

                ' A null key cell ends the whole import, not just that row, so no row after it is
                ' inserted even if it holds data.
                If myRow(0).ToString = System.DBNull.Value.ToString Then
                    Exit For
                End If

                ' The key is converted to String implicitly and is used only for the error
                ' message.
                HSecode = myRow(0)
                columnIndex = 0
                Do
                    Select Case columnIndex
                        ' The string labels are converted to the Integer test value, so this
                        ' branch covers indexes 19 to 22, the three duty rates and the
                        ' preferential rate. CDec throws on a null or non-numeric cell, which
                        ' lands in the Catch below. Other_Tax_Rate at index 28 is not in this list
                        ' and goes through unconverted.
                        Case "19", "20", "21", "22"
                            cmd.Parameters(columnIndex).Value = CDec(myRow(columnIndex))
                        Case Else
                            ' Blank cells in all other columns are sent as empty strings, not
                            ' NULL, except the four date columns, where they are sent as NULL.
                            If myRow(columnIndex).ToString = System.DBNull.Value.ToString Then
                                ' Indexes 33, 35, 44 and 45 are ReleaseDate, PreviousReleaseDate,
                                ' EffectiveDate and ExpiryDate.
                                If columnIndex = 33 OrElse columnIndex = 35 OrElse columnIndex = 44 OrElse columnIndex = 45 Then
                                    cmd.Parameters(columnIndex).Value = DBNull.Value
                                Else
                                    cmd.Parameters(columnIndex).Value = String.Empty
                                End If
                            Else
                                cmd.Parameters(columnIndex).Value = myRow(columnIndex)
                            End If
                    End Select

                    columnIndex += 1
                Loop Until columnIndex > 45

                ' Checked before each row is sent. The rollback undoes the DELETE and every row
                ' already inserted, then the method returns without showing any message.
                If UpdateWorker.CancellationPending = True Then
                    trans.Rollback()
                    trans = Nothing
                    destConnection.Close()
                    Exit Sub
                Else
                    cmd.ExecuteNonQuery()
                End If

            Next
            cmd = Nothing

        Catch ex As Exception
            ' The exception is swallowed, and the caller gets a normal return. The transaction
            ' stays open and uncommitted, with the delete and any rows inserted before the failure
            ' still pending.
            MsgBox("Error while importing HSCode,Details :" + HSecode + "-" + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the HS code table by position in the same way as UpdateHSCodes, with three
    ''' differences. It reads the caller's DataTable directly without copying or sorting, and it
    ''' sets no time limit. It also has no error handler, so any failure, such as CDec on a blank
    ''' rate cell, propagates with the transaction still open.
    ''' </summary>
    Friend Sub ImportHSCodes(ByVal DtExcelTable As DataTable, ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)

        Dim cmd As New SqlCommand
        cmd = New SqlCommand("DELETE FROM TTEC_HARMONISE_SYSTEM_CODE", destConnection)
        cmd.Transaction = trans
        cmd.ExecuteNonQuery()
        cmd = Nothing

        Dim strtblCreate As String = "INSERT INTO TTEC_HARMONISE_SYSTEM_CODE ( Inhouse_Short_Code, HS_Code, SITC_Code, " & _
            "Description_1, Description_2, Description_3, Description_4, HS_UOM, HS_Type, " & _
            "Six_Digit_AHTN_Indicator, Brand, Model, Controlled_Indicator, Import_Indicator, " & _
            "Export_Indicator, Transhipment_Indicator, Duty_Rate_Description, Duty_Rate_UOM, " & _
            "Duty_Rate_Type, Duty_Rate_1_Full, Duty_Rate_2_Excise, Duty_Rate_3, Preferential_Rate, " & _
            "PO_Import_Indicator, PO_Export_Indicator, PO_Both_Indicator, " & _
            "PO_Description, Time_Stamp, Other_Tax_Rate, IM_CA_Description, EX_CA_Description, " & _
            "TP_CA_Description, ReleaseNumber, ReleaseDate, PreviousReleaseNumber, " & _
            "PreviousReleaseDate, ReferenceID, Description_5, Description_6, Description_7, Description_8, " & _
            "Description_9, Description_10, Description_11,EffectiveDate, ExpiryDate) VALUES " & _
            "( @Inhouse_Short_Code, @HS_Code, @SITC_Code, " & _
            "@Description_1, @Description_2, @Description_3, @Description_4, @HS_UOM, @HS_Type, " & _
            "@Six_Digit_AHTN_Indicator, @Brand, @Model, @Controlled_Indicator, @Import_Indicator, " & _
            "@Export_Indicator, @Transhipment_Indicator, @Duty_Rate_Description, @Duty_Rate_UOM, " & _
            "@Duty_Rate_Type, @Duty_Rate_1_Full, @Duty_Rate_2_Excise, @Duty_Rate_3, @Preferential_Rate,  " & _
            "@PO_Import_Indicator, @PO_Export_Indicator, @PO_Both_Indicator,  " & _
            "@PO_Description, @Time_Stamp, @Other_Tax_Rate, @IM_CA_Description, @EX_CA_Description, " & _
            "@TP_CA_Description, @ReleaseNumber, @ReleaseDate, @PreviousReleaseNumber, " & _
            "@PreviousReleaseDate, @ReferenceID, @Description_5, @Description_6, @Description_7, @Description_8, " & _
            "@Description_9, @Description_10, @Description_11,@EffectiveDate, @ExpiryDate)"
        cmd = New SqlCommand(strtblCreate, destConnection)
        cmd.Transaction = trans
        ' Zero disables the timeout, unlike the 120 seconds used by UpdateHSCodes.
        cmd.CommandTimeout = 0
        cmd.CommandType = CommandType.Text
        cmd.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@HS_Code", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@SITC_Code", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Description_1", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Description_2", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Description_3", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Description_4", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@HS_UOM", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@HS_Type", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Six_Digit_AHTN_Indicator", SqlDbType.TinyInt)
        cmd.Parameters.AddWithValue("@Brand", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Model", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Controlled_Indicator", SqlDbType.TinyInt)
        cmd.Parameters.AddWithValue("@Import_Indicator", SqlDbType.TinyInt)
        cmd.Parameters.AddWithValue("@Export_Indicator", SqlDbType.TinyInt)
        cmd.Parameters.AddWithValue("@Transhipment_Indicator", SqlDbType.TinyInt)
        cmd.Parameters.AddWithValue("@Duty_Rate_Description", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Duty_Rate_UOM", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Duty_Rate_Type", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Duty_Rate_1_Full", SqlDbType.Decimal)
        cmd.Parameters.AddWithValue("@Duty_Rate_2_Excise", SqlDbType.Decimal)
        cmd.Parameters.AddWithValue("@Duty_Rate_3", SqlDbType.Decimal)
        cmd.Parameters.AddWithValue("@Preferential_Rate", SqlDbType.Decimal)
        cmd.Parameters.AddWithValue("@PO_Import_Indicator", SqlDbType.TinyInt)
        cmd.Parameters.AddWithValue("@PO_Export_Indicator", SqlDbType.TinyInt)
        cmd.Parameters.AddWithValue("@PO_Both_Indicator", SqlDbType.TinyInt)
        cmd.Parameters.AddWithValue("@PO_Description", SqlDbType.VarChar)
        ' Overwritten on every row by sheet column 27, as in UpdateHSCodes.
        cmd.Parameters.AddWithValue("@Time_Stamp", Date.Now)
        cmd.Parameters.AddWithValue("@Other_Tax_Rate", SqlDbType.Decimal)
        cmd.Parameters.AddWithValue("@IM_CA_Description", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@EX_CA_Description", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@TP_CA_Description", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
        cmd.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
        cmd.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Description_5", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Description_6", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Description_7", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Description_8", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Description_9", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Description_10", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Description_11", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
        cmd.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)

        Dim columnIndex As Integer

        columnIndex = 0
        ' Rows are read in the DataTable's own order, since no copy or sort is made here.
        For Each myRow As DataRow In DtExcelTable.Rows

            ' The first null key ends the loop and drops every row after it.
            If myRow(0).ToString = System.DBNull.Value.ToString Then
                Exit For
            End If

            columnIndex = 0
            Do
                Select Case columnIndex
                    ' Indexes 19 to 22 must hold numbers. With no handler here, a CDec failure on
                    ' a blank or non-numeric cell leaves the method as an exception.
                    Case "19", "20", "21", "22"
                        cmd.Parameters(columnIndex).Value = CDec(myRow(columnIndex))
                    Case Else
                        If myRow(columnIndex).ToString = System.DBNull.Value.ToString Then
                            If columnIndex = 33 OrElse columnIndex = 35 OrElse columnIndex = 44 OrElse columnIndex = 45 Then
                                cmd.Parameters(columnIndex).Value = DBNull.Value
                            Else
                                cmd.Parameters(columnIndex).Value = String.Empty
                            End If
                        Else
                            cmd.Parameters(columnIndex).Value = myRow(columnIndex)
                        End If
                End Select


                columnIndex += 1
            Loop Until columnIndex > 45
            ' Same per-row cancellation: rolling back restores the deleted table contents and
            ' discards rows inserted so far.
            If UpdateWorker.CancellationPending = True Then
                trans.Rollback()
                trans = Nothing
                destConnection.Close()
                Exit Sub
            Else
                cmd.ExecuteNonQuery()
            End If
        Next
        cmd = Nothing

    End Sub


#End Region

End Class
