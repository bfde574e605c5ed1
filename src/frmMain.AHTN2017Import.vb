' Loads spreadsheet rows already held in a DataTable into one of two AHTN reference tables,
' replacing that table's whole contents inside one transaction. ConvertExcelToDataTable picks SQL
' Server Express or SQLite from the configured database type, opens a connection and transaction,
' and routes on the target table name. For SQL Server the product-code work goes to
' ImportProductCodes and the HS-code work to frmCodeUpdates.ImportHSCodes, while for SQLite the
' delete and inserts are written inline. The helpers receive the open connection and transaction
' and do not commit, so the caller commits on success or, on any exception, rolls back, tells the
' user and logs it. DataTable columns are matched to the insert column lists by position, not by
' name.
#Region "Option and Imports"
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text
Imports CalnoRix.Utilities
Imports TradEConnect.Shortcut
#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only after a commit; a caught exception or an unrecognised database type leaves
    ''' the result False. A table name matching neither case still opens and commits an empty
    ''' transaction and returns True.
    ''' </summary>
    Private Function ConvertExcelToDataTable(ByVal dtTable As DataTable, ByVal strSQLTblName As String) As Boolean
        Dim tmpDatabaseType As String
        Dim strSQL As String
        Dim lcsb As System.Text.StringBuilder

        Dim dtSource As New DataTable
        Dim rowIndex As Integer
        Dim row As DataRow
        Dim DataColumn As DataColumn
        Dim destConnection As SqlConnection
        Dim ConnectionString As String
        Dim transaction As SqlTransaction
        Dim sqlException As SqlException
        Dim exception As Exception
        Dim DestConnection1 As SQLite.SQLiteConnection
        Dim trans As SQLite.SQLiteTransaction

        ' The returned type string selects the branch; any value other than "SQLEXPRESS" or
        ' "SQLite" falls through with nothing done.
        tmpDatabaseType = CalnoRixRegReader.getDatabaseType
        Dim SqlCmd As SQLite.SQLiteCommand
        Dim sql1 As String
        Select Case tmpDatabaseType
            Case "SQLEXPRESS"
                ConnectionString = CalnoRixRegReader.getConnString(tmpDatabaseType, "")
                destConnection = New SqlConnection(ConnectionString)
                transaction = Nothing
                Try
                    destConnection.Open()
                    ' The helper's work, including the truncate in ImportProductCodes, runs in
                    ' this transaction, so a failure part way through leaves the old rows in place
                    ' after rollback.
                    transaction = destConnection.BeginTransaction()
                    Select Case strSQLTblName
                        Case "CASCProductCode"
                            dtTable.DefaultView.Sort = "Inhouse_Short_Code ASC"
                            ' AcceptChanges marks every row Unchanged; the helpers read cells by
                            ' column index and do not depend on row state.
                            dtTable.AcceptChanges()
                            ImportProductCodes(dtTable, destConnection, transaction)
                        Case "HSCode"
                            dtTable.DefaultView.Sort = "Inhouse_Short_Code ASC"
                            dtTable.AcceptChanges()
                            frmCodeUpdates.ImportHSCodes(dtTable, destConnection, transaction)
                    End Select
                    ' Commit happens only after the helper returns without throwing; clearing the
                    ' variable afterwards stops the catch blocks from rolling back a committed
                    ' transaction if Close throws.
                    transaction.Commit()
                    transaction = Nothing
                    destConnection.Close()
                    ConvertExcelToDataTable = True
                Catch ex As SqlException
                    ' The guard is needed because the exception can come from Open or
                    ' BeginTransaction, before any transaction exists.
                    If transaction IsNot Nothing Then transaction.Rollback()
                    transaction = Nothing
                    destConnection.Close()
                    MessageBox.Show("TradEConnect Error at AHTN Code Updates: " & ex.Message & ". Error has been logged")
                    ' The local exception log is written only for administrators; the error
                    ' database log below is written for every user.
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                        CalnoRixExceptionEvent.LogNoPrompt(ex)
                    End If
                    TradEConnectDC.ErrorDatabase.LogException(ex)
                Catch generalEx As Exception
                    If transaction IsNot Nothing Then transaction.Rollback()
                    transaction = Nothing
                    destConnection.Close()
                    MessageBox.Show("TradEConnect Error at AHTN Code Updates: " & generalEx.Message & ". Error has been logged")
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                        CalnoRixExceptionEvent.LogNoPrompt(generalEx)
                    End If
                    TradEConnectDC.ErrorDatabase.LogException(generalEx)
                End Try
            ' Same flow for SQLite, except that the delete and the inserts are done here with
            ' positional @pN parameters, each cell passed as text.
            Case "SQLite"
                ConnectionString = CalnoRixRegReader.getConnString(tmpDatabaseType, "")
                DestConnection1 = New SQLite.SQLiteConnection(ConnectionString)
                Try
                    DestConnection1.Open()
                    trans = DestConnection1.BeginTransaction()


                    Select Case strSQLTblName
                        Case "CASCProductCode"
                            dtTable.DefaultView.Sort = "Inhouse_Short_Code ASC"
                            dtTable.AcceptChanges()
                            ' Removes every existing row before the inserts; it runs on the
                            ' transaction's connection, so a later failed insert rolls the delete
                            ' back as well.
                            SqlCmd = New SQLite.SQLiteCommand("Delete from ttec_casc_product_code_link_hs_ahtn", trans.Connection)
                            SqlCmd.ExecuteNonQuery()

                            ' Rows are taken in the order stored in the table.
                            For Each row In dtTable.Rows
                                SqlCmd.CommandText = "INSERT INTO ttec_casc_product_code_link_hs_ahtn(Inhouse_Short_Code," _
                                                                                      & "CASC_Product_Code," _
                                                                                      & "CASC_Product_Quantity," _
                                                                                      & "CASC_Product_UOM," _
                                                                                      & "Time_Stamp,[Description_1]" _
                                                                                      & ",[Import_Indicator], [IM_Control_Departement]" _
                                                                                      & ", [IM_CD_Description], [Export_Indicator], [Ex_Control_Departement]" _
                                                                                      & ",[Ex_CD_Description],[Transhipment_Indicator],[TP_Control_Departement]" _
                                                                                      & ",[TP_CD_Description],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber]" _
                                                                                      & ",[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate]) VALUES (@p0,@p1,0.0,@p3,@p4,@p5" _
                                                                                      & ",@p6,@p7,@p8,@p9,@p10,@p11,@p12,@p13,@p14" _
                                                                                      & ",@p15,@p16,@p17,@p18,@p19,@p20,@p21)"
                                ' One command object is reused for every row, so the previous
                                ' row's parameters are cleared before the new ones are added.
                                SqlCmd.Parameters.Clear()
                                ' @p2 is never added because the SQL writes the quantity as the
                                ' literal 0.0, and @p4 gets the current local time as text instead
                                ' of the cell value. Example: a row whose cells 0, 1 and 3 hold
                                ' "A1", "P9" and "KG" inserts @p0="A1", @p1="P9", quantity 0.0,
                                ' @p3="KG" and Time_Stamp now; cells 2 and 4 are not read.
                                For colIndex As Integer = 0 To 21
                                    If colIndex = 4 Then
                                        SqlCmd.Parameters.AddWithValue("@p4", Date.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                                    ElseIf colIndex <> 2 Then
                                        ' Concatenating with an empty string sends each cell as
                                        ' its string form; the DataTable needs at least 22 columns
                                        ' or the index throws.
                                        SqlCmd.Parameters.AddWithValue("@p" & colIndex, "" & row(colIndex))
                                    End If
                                Next
                                SqlCmd.ExecuteNonQuery()
                            Next
                        ' Same delete-then-insert pattern as above, for the HS code table.
                        Case "HSCode"
                            dtTable.DefaultView.Sort = "Inhouse_Short_Code ASC"
                            dtTable.AcceptChanges()
                            SqlCmd = New SQLite.SQLiteCommand("Delete from ttec_harmonise_system_code_ahtn", trans.Connection)
                            SqlCmd.ExecuteNonQuery()
                            For Each row In dtTable.Rows
                                sql1 = "INSERT INTO ttec_harmonise_system_code_ahtn ( Inhouse_Short_Code, HS_Code" _
                                                                    & ", SITC_Code, Description_1, Description_2, Description_3" _
                                                                    & ", Description_4, HS_UOM, HS_Type, Six_Digit_AHTN_Indicator, Brand, Model" _
                                                                    & ", Controlled_Indicator, Import_Indicator, Export_Indicator, Transhipment_Indicator, Duty_Rate_Description" _
                                                                    & ", Duty_Rate_UOM, Duty_Rate_Type, Duty_Rate_1_Full, Duty_Rate_2_Excise, Duty_Rate_3, Preferential_Rate" _
                                                                    & ", PO_Import_Indicator, PO_Export_Indicator, PO_Both_Indicator" _
                                                                    & ", PO_Description, Time_Stamp, Other_Tax_Rate" _
                                                                    & ", IM_CA_Description, EX_CA_Description, TP_CA_Description" _
                                                                    & ", ReleaseNumber, ReleaseDate, PreviousReleaseNumber" _
                                                                    & ", PreviousReleaseDate, ReferenceID, Description_5, Description_6" _
                                                                    & ", Description_7, Description_8, Description_9, Description_10" _
                                                                    & ", Description_11,EffectiveDate, ExpiryDate) VALUES ( @p0, @p1, @p2, @p3, @p4" _
                                                                    & ", @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14" _
                                                                    & ", @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24" _
                                                                    & ", @p25, @p26, @p27, @p28, @p29, @p30, @p31, @p32, @p33, @p34" _
                                                                    & ", @p35, @p36, @p37, @p38, @p39, @p40, @p41, @p42, @p43, @p44, @p45 )"

                                SqlCmd.CommandText = sql1
                                SqlCmd.Parameters.Clear()
                                ' The 46 parameters @p0 to @p45 match the 46 listed columns by
                                ' position, so the source needs at least 46 columns.
                                For colIndex As Integer = 0 To 45
                                    ' Index 27 is Time_Stamp in the column list, so the sheet's
                                    ' cell there is ignored and the current time is stored
                                    ' instead.
                                    If colIndex = 27 Then
                                        SqlCmd.Parameters.AddWithValue("@p27", Date.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                                    Else
                                        SqlCmd.Parameters.AddWithValue("@p" & colIndex, "" & row(colIndex))
                                    End If
                                Next
                                SqlCmd.ExecuteNonQuery()
                            Next
                    End Select

                    ' As in the SQL Server branch, the variable is cleared after commit so a
                    ' failure in Close does not attempt a rollback.
                    trans.Commit()
                    trans = Nothing
                    DestConnection1.Close()
                    ConvertExcelToDataTable = True
                Catch generalEx As SQLite.SQLiteException
                    If trans IsNot Nothing Then trans.Rollback()
                    trans = Nothing
                    DestConnection1.Close()
                    MessageBox.Show("TradEConnect Error at AHTN Code Updates: " & generalEx.Message & ". Error has been logged")
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                        CalnoRixExceptionEvent.LogNoPrompt(generalEx)
                    End If
                    TradEConnectDC.ErrorDatabase.LogException(generalEx)

                Catch generalEx As Exception
                    If trans IsNot Nothing Then trans.Rollback()
                    trans = Nothing
                    DestConnection1.Close()
                    MessageBox.Show("TradEConnect Error at AHTN Code Updates: " & generalEx.Message & ". Error has been logged")
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                        CalnoRixExceptionEvent.LogNoPrompt(generalEx)
                    End If
                    TradEConnectDC.ErrorDatabase.LogException(generalEx)
                End Try
        End Select
    End Function

    ''' <summary>
    ''' Expects an open connection and its live transaction from the caller and leaves commit or
    ''' rollback to it; any exception, such as a bad quantity cell, propagates out to the caller's
    ''' catch.
    ''' </summary>
    Private Function ImportProductCodes(ByVal dtTable As DataTable, ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction) As Boolean
        ' The truncate runs inside the caller's transaction, so it is undone along with the
        ' inserts if the caller rolls back.
        Dim cmd As New SqlCommand("truncate table ttec_casc_product_code_link_hs_ahtn", destConnection)
        cmd.Transaction = trans
        cmd.ExecuteNonQuery()
        cmd = Nothing

        Dim ColumnIndex As Integer

        ' Columns and parameters are positional: parameter i is filled from DataTable column i in
        ' the loop below, so this order must match the sheet's column order.
        Dim sqlQuery As String = "INSERT INTO [ttec_casc_product_code_link_hs_ahtn]([Inhouse_Short_Code],[CASC_Product_Code],[CASC_Product_Quantity],[CASC_Product_UOM],[Time_Stamp],[Description_1],[Import_Indicator], [IM_Control_Departement], [IM_CD_Description] ,[Export_Indicator], [Ex_Control_Departement], [Ex_CD_Description],[Transhipment_Indicator],[TP_Control_Departement] ,[TP_CD_Description],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber],[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate]) VALUES (@Inhouse_Short_Code,@CASC_Product_Code, @CASC_Product_Quantity ,@CASC_Product_UOM, @Time_Stamp, @Description_1, @Import_Indicator, @IM_Control_Departement, @IM_CD_Description,@Export_Indicator,@Ex_Control_Departement, @Ex_CD_Description, @Transhipment_Indicator, @TP_Control_Departement,@TP_CD_Description, @ReleaseNumber, @ReleaseDate, @PreviousReleaseNumber, @PreviousReleaseDate ,@ReferenceID, @EffectiveDate,@ExpiryDate)"

        cmd = New SqlCommand(sqlQuery, destConnection)
        cmd.Transaction = trans
        ' A timeout of 0 lets each insert run with no time limit.
        cmd.CommandTimeout = 0
        cmd.CommandType = CommandType.Text
        ' Parameters are created once, in column order; the values supplied here do not reach the
        ' database, because the loop overwrites all 22, Time_Stamp included, with the row's cells
        ' before each insert.
        cmd.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@CASC_Product_Code", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@CASC_Product_Quantity", SqlDbType.Decimal)
        cmd.Parameters.AddWithValue("@CASC_Product_UOM", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Time_Stamp", Date.Now)
        cmd.Parameters.AddWithValue("@Description_1", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Import_Indicator", SqlDbType.TinyInt)
        cmd.Parameters.AddWithValue("@IM_Control_Departement", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@IM_CD_Description", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Export_Indicator", SqlDbType.TinyInt)
        cmd.Parameters.AddWithValue("@Ex_Control_Departement", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Ex_CD_Description", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@Transhipment_Indicator", SqlDbType.TinyInt)
        cmd.Parameters.AddWithValue("@TP_Control_Departement", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@TP_CD_Description", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
        cmd.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
        cmd.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
        cmd.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
        cmd.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)

        ColumnIndex = 0
        For Each row As DataRow In dtTable.Rows
            ' Import stops at the first row whose first cell is null or empty, because DBNull's
            ' string form is the empty string; filled rows after it are skipped. Example: rows A,
            ' B, blank, C insert only A and B.
            If row(0).ToString = DBNull.Value.ToString Then
                Exit For
            End If
            ColumnIndex = 0
            ' Walks columns 0 to 21, one per parameter, reusing the same parameter objects for
            ' every row.
            While ColumnIndex <= 21

                Select Case ColumnIndex
                    ' The index is compared with "2" by run-time conversion, so this matches
                    ' column 2, the quantity; a null or non-numeric quantity cell makes CType
                    ' throw, which ends the import and causes the caller to roll back.
                    Case Is = "2"
                        cmd.Parameters.Item(ColumnIndex).Value = CType(row(ColumnIndex), Decimal)
                    Case Else
                        ' A null cell is stored as an empty string rather than NULL, except in the
                        ' release, previous release, effective and expiry date columns, where it is
                        ' stored as NULL.
                        If row(ColumnIndex).ToString = DBNull.Value.ToString Then
                            ' The empty-string test above also matches cells that hold an empty
                            ' string, so a blank cell in one of these date columns is sent as NULL
                            ' as well.
                            If ColumnIndex = 16 OrElse ColumnIndex = 18 OrElse ColumnIndex = 20 OrElse ColumnIndex = 21 Then
                                cmd.Parameters.Item(ColumnIndex).Value = DBNull.Value
                            Else
                                cmd.Parameters.Item(ColumnIndex).Value = String.Empty
                            End If
                        Else
                            cmd.Parameters.Item(ColumnIndex).Value = row(ColumnIndex)
                        End If
                End Select
                ColumnIndex += 1
            End While


            ' One insert per row, each inside the caller's transaction.
            cmd.ExecuteNonQuery()

        Next
        cmd = Nothing
    End Function

End Class
