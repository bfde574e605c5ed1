' Replaces the contents of one reference-code table with the rows of an imported DataTable. The
' registry reader decides which database is used. For SQL Server, some tables are sorted and
' de-duplicated and then passed to per-table helpers, together with an open connection and a
' transaction variable that starts as Nothing. For SQLite, one transaction deletes every row of
' the target table and then inserts each DataTable row by column position, with the time stamp
' written in as the current time. On failure, any open transaction is rolled back, the background
' worker is cancelled and the progress bar is hidden.
Imports System.Data.SqlClient
Imports CalnoRix.Utilities
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.Management
Imports System.Globalization

Partial Public Class frmCodeUpdates
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The columns of dtImportTable are read by position, so their order must match the parameter
    ''' numbering of the target table. A SqlTableName that no case matches does no work: the SQL
    ''' Server branch just opens and closes the connection, and the SQLite branch commits an empty
    ''' transaction.
    ''' </summary>
    Private Sub ImportToDataTable(ByVal dtImportTable As DataTable, ByVal SqlTableName As String)
        ' Declared outside both Try blocks so the SQLite catch handlers can reach it; it stays
        ' Nothing until BeginTransaction succeeds, which is why every rollback is guarded.
        Dim trans As SQLiteTransaction
        ' Only the exact strings "SQLEXPRESS" and "SQLite" are handled; for any other value the
        ' method returns without touching a database.
        Dim DatabaseType As String = CalnoRixRegReader.getDatabaseType
        ' Receives the de-duplicated copy made by fn_RemoveDuplicateDataTable, and only the cases
        ' that call that function use it.
        Dim dtImportTable2 As New DataTable
        Select Case DatabaseType
            Case "SQLEXPRESS"
                Dim strSqlconnection As String = CalnoRixRegReader.getConnString(DatabaseType, "")
                Dim sqlConnection As New SqlConnection(strSqlconnection)
                ' Passed to each helper while still Nothing; the catch handlers roll back only if
                ' it is not Nothing when they run.
                Dim trans2 As SqlTransaction = Nothing
                Try
                    sqlConnection.Open()
                    Select Case SqlTableName
                        Case "CASCProductCode"
                            ' Setting Sort orders only DefaultView, not the Rows collection;
                            ' AcceptChanges then marks every row as unchanged before the helpers
                            ' run.
                            dtImportTable.DefaultView.Sort = "HS Code ASC"
                            dtImportTable.AcceptChanges()
                            ' The MISC copy step runs before UpdateProductCodes, and both use the
                            ' same open connection.
                            CopyMISCtoTempTable(sqlConnection, trans2)
                            UpdateProductCodes(dtImportTable, sqlConnection, trans2)
                        Case "CountryCode"
                            ' Rows sharing a "Country Code" value are collapsed into
                            ' dtImportTable2, and only that copy is imported.
                            fn_RemoveDuplicateDataTable(dtImportTable, "Country Code", dtImportTable2)
                            ImportCountryCodes(dtImportTable2, sqlConnection, trans2)
                        Case "CustomsProcedureCode"
                            ImportCustomsProcedureCodes(dtImportTable, sqlConnection, trans2)
                        Case "HSCode"
                            dtImportTable.DefaultView.Sort = "HS Code ASC"
                            dtImportTable.AcceptChanges()
                            fn_RemoveDuplicateDataTable(dtImportTable, "HS Code", dtImportTable2)
                            ImportHSCodes(dtImportTable2, sqlConnection, trans2)
                        Case "PortCode"
                            fn_RemoveDuplicateDataTable(dtImportTable, "Port Code", dtImportTable2)
                            ImportPortCodes(dtImportTable2, sqlConnection, trans2)
                        Case "SGPlaceCode"
                            fn_RemoveDuplicateDataTable(dtImportTable, "Place Code", dtImportTable2)
                            ImportSGPlaceCode(dtImportTable2, sqlConnection, trans2)
                    End Select
                    ' Reached only when every helper returns normally; each catch handler closes
                    ' the connection itself.
                    sqlConnection.Close()
                Catch ex As SqlException
                    ' Only SqlException shows this message; the general handler below does the
                    ' same cleanup without telling the user.
                    MessageBox.Show("Code Updates Error - Updates Failed.  Error has been logged.", "Online Code Maintenance Updates")
                    If trans2 IsNot Nothing Then trans2.Rollback()
                    trans2 = Nothing
                    sqlConnection.Close()
                    ' The worker is asked to cancel and then disposed, and the progress bar is
                    ' hidden, so the update run ends here.
                    UpdateWorker.CancelAsync()
                    UpdateWorker.Dispose()
                    TradeEProgressBar.Visible = False
                Catch ex As Exception
                    If trans2 IsNot Nothing Then trans2.Rollback()
                    trans2 = Nothing
                    sqlConnection.Close()
                    UpdateWorker.CancelAsync()
                    UpdateWorker.Dispose()
                    TradeEProgressBar.Visible = False
                End Try
            Case "SQLite"
                Dim strSQLConnString As String = CalnoRixRegReader.getConnString(DatabaseType, "")
                Dim TradESQLConn As New SQLiteConnection(strSQLConnString)
                Try
                    TradESQLConn.Open()
                    ' The delete and all inserts share this one transaction, so an exception rolls
                    ' back the delete as well and the old rows survive.
                    trans = TradESQLConn.BeginTransaction
                    Select Case SqlTableName
                        Case "CASCProductCode"
                            ' The same command object is reused for the delete and then for every
                            ' insert; only its text and parameters change per row.
                            Dim TradESQLComm As New SQLiteCommand("DELETE FROM ttec_casc_product_code_link_hs", trans.Connection)
                            TradESQLComm.ExecuteNonQuery()
                            For Each dr As DataRow In dtImportTable.Rows
                                ' Quantity is fixed at 0.0 and Time_Stamp is written in as local
                                ' time in yyyy-MM-dd HH:mm:ss form, so @p2 and @p4 never appear in
                                ' the SQL.
                                TradESQLComm.CommandText = "INSERT INTO ttec_casc_product_code_link_hs(Inhouse_Short_Code,CASC_Product_Code,CASC_Product_Quantity,CASC_Product_UOM,Time_Stamp,[Description_1],[Import_Indicator], [IM_Control_Departement], [IM_CD_Description], [Export_Indicator], [Ex_Control_Departement],[Ex_CD_Description],[Transhipment_Indicator],[TP_Control_Departement],[TP_CD_Description],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber],[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate]) " & _
                                                           "VALUES (@p0,@p1,0.0,@p3,'" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "',@p5" & _
                                                           ",@p6,@p7,@p8,@p9,@p10,@p11,@p12,@p13,@p14" & _
                                                           ",@p15,@p16,@p17,@p18,@p19,@p20,@p21)"
                                TradESQLComm.Parameters.Clear()
                                ' Indexes 0 to 21 mean the source row must have at least 22
                                ' columns. With 2 and 4 skipped, 20 parameters are bound. A
                                ' shorter row throws, lands in the general catch and rolls
                                ' everything back.
                                For i As Integer = 0 To 21
                                    If i <> 2 AndAlso i <> 4 Then
                                        ' Concatenating with an empty string binds each value as
                                        ' text under the name matching its column index.
                                        TradESQLComm.Parameters.AddWithValue("@p" & i, dr(i) & "")
                                    End If
                                Next
                                TradESQLComm.ExecuteNonQuery()
                            Next
                        Case "CountryCode"
                            fn_RemoveDuplicateDataTable(dtImportTable, "Country Code", dtImportTable2)
                            Dim dtImportTable3 As New DataTable
                            ' The de-duplicated rows are merged into a fresh table with invariant
                            ' culture before sorting the view by "Country Code".
                            dtImportTable3.Locale = CultureInfo.InvariantCulture
                            dtImportTable3.Merge(dtImportTable2)
                            dtImportTable3.DefaultView.Sort = "Country Code ASC"
                            dtImportTable3.AcceptChanges()
                            Dim TradESQLComm As New SQLiteCommand("DELETE FROM ttec_country_code", trans.Connection)
                            TradESQLComm.ExecuteNonQuery()
                            For Each dr As DataRow In dtImportTable3.Rows
                                ' PO_Description gets @p1, the country name, a second time, and
                                ' Time_Stamp is the current time. So source columns 5 and 6 are
                                ' never read.
                                TradESQLComm.CommandText = "INSERT INTO ttec_country_code(Country_Code,Country_Name,PO_Import_Indicator,PO_Export_Indicator,PO_Both_Indicator,PO_Description,Time_Stamp,ReleaseNumber,ReleaseDate,PreviousReleaseNumber,PreviousReleaseDate,ReferenceID,EffectiveDate,ExpiryDate)" & _
                                                              "VALUES (@p0,@p1,@p2,@p3,@p4,@p1,'" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "'" & _
                                                              ",@p7,@p8,@p9,@p10,@p11,@p12,@p13" & _
                                                              ")"
                                TradESQLComm.Parameters.Clear()
                                ' Needs at least 14 columns. With 5 and 6 skipped, 12 parameters
                                ' are bound per row.
                                For i As Integer = 0 To 13
                                    If i <> 5 AndAlso i <> 6 Then
                                        TradESQLComm.Parameters.AddWithValue("@p" & i, dr(i) & "")
                                    End If
                                Next
                                TradESQLComm.ExecuteNonQuery()
                            Next
                        Case "CustomsProcedureCode"
                            Dim TradESQLComm As New SQLiteCommand("DELETE FROM ttec_customs_procedure_code_link_hs", trans.Connection)
                            TradESQLComm.ExecuteNonQuery()
                            For Each dr As DataRow In dtImportTable.Rows
                                ' Time_Stamp takes the place of @p4, so source column 4 is ignored
                                ' and the other eleven columns map in order.
                                TradESQLComm.CommandText = "INSERT INTO ttec_customs_procedure_code_link_hs([Inhouse_Short_Code],[AdditionalProcedureCode],[CustomsProcedureCode],[Description],[Time_Stamp],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber],[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate]) " & _
                                                               "VALUES (@p0,@p1,@p2,@p3,'" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "',@p5" & _
                                                               ",@p6,@p7" & _
                                                               ",@p8,@p9,@p10,@p11)"
                                TradESQLComm.Parameters.Clear()
                                ' Needs at least 12 columns; index 4 is skipped, leaving 11
                                ' parameters.
                                For i As Integer = 0 To 11
                                    If i <> 4 Then
                                        TradESQLComm.Parameters.AddWithValue("@p" & i, dr(i) & "")
                                    End If
                                Next
                                TradESQLComm.ExecuteNonQuery()
                            Next
                        Case "HSCode"
                            ' As in the SQL Server branch, the sort sets only the view order, and
                            ' de-duplication by "HS Code" follows.
                            dtImportTable.DefaultView.Sort = "HS Code ASC"
                            dtImportTable.AcceptChanges()
                            fn_RemoveDuplicateDataTable(dtImportTable, "HS Code", dtImportTable2)
                            Dim dtImportTable3 As New DataTable
                            dtImportTable3.Locale = CultureInfo.InvariantCulture
                            dtImportTable3.Merge(dtImportTable2)
                            dtImportTable3.DefaultView.Sort = "HS Code ASC"
                            dtImportTable3.AcceptChanges()
                            ' The whole harmonised-system code table is cleared before the
                            ' de-duplicated rows are inserted.
                            Dim TradESQLComm As New SQLiteCommand("DELETE FROM TTEC_HARMONISE_SYSTEM_CODE", trans.Connection)
                            TradESQLComm.ExecuteNonQuery()
                            For Each dr As DataRow In dtImportTable3.Rows
                                ' There are 46 columns in order. Position 27 is Time_Stamp, filled
                                ' with the current time, so @p27 is absent from the VALUES list.
                                Dim commandtext As String = "INSERT INTO TTEC_HARMONISE_SYSTEM_CODE ( Inhouse_Short_Code, HS_Code, SITC_Code, Description_1, Description_2, Description_3, Description_4, HS_UOM, HS_Type, Six_Digit_AHTN_Indicator, Brand, Model, Controlled_Indicator, Import_Indicator, Export_Indicator, Transhipment_Indicator, Duty_Rate_Description, Duty_Rate_UOM, Duty_Rate_Type, Duty_Rate_1_Full, Duty_Rate_2_Excise, Duty_Rate_3, Preferential_Rate, PO_Import_Indicator, PO_Export_Indicator, PO_Both_Indicator, PO_Description, Time_Stamp, Other_Tax_Rate, IM_CA_Description, EX_CA_Description, TP_CA_Description, ReleaseNumber, ReleaseDate, PreviousReleaseNumber, PreviousReleaseDate, ReferenceID, Description_5, Description_6, Description_7, Description_8, Description_9, Description_10, Description_11,EffectiveDate, ExpiryDate) " &
                                                               "VALUES ( @p0, @p1, @p2," &
                                                               " @p3, @p4, @p5," &
                                                               " @p6, @p7, @p8," &
                                                               " @p9, @p10, @p11," &
                                                               " @p12, @p13, @p14," &
                                                               " @p15, @p16, @p17," &
                                                               " @p18, @p19, @p20," &
                                                               " @p21, @p22, " &
                                                               " @p23, @p24, @p25, " &
                                                               " @p26, '" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "', @p28," &
                                                               " @p29, @p30, @p31, @p32," &
                                                               " @p33, @p34, @p35," &
                                                               " @p36, @p37, @p38, @p39, @p40, @p41, @p42, @p43, @p44, @p45 )"

                                TradESQLComm.CommandText = commandtext
                                TradESQLComm.Parameters.Clear()
                                ' Needs at least 46 columns. Skipping index 27 leaves 45
                                ' parameters bound per row.
                                For i As Integer = 0 To 45
                                    If i <> 27 Then
                                        TradESQLComm.Parameters.AddWithValue("@p" & i, dr(i) & "")
                                    End If
                                Next
                                TradESQLComm.ExecuteNonQuery()
                            Next
                        Case "PortCode"
                            ' Port codes follow the same de-duplicate, merge and sort pattern as
                            ' country codes, keyed on "Port Code".
                            fn_RemoveDuplicateDataTable(dtImportTable, "Port Code", dtImportTable2)
                            Dim dtImportTable3 As New DataTable
                            dtImportTable3.Locale = CultureInfo.InvariantCulture
                            dtImportTable3.Merge(dtImportTable2)
                            dtImportTable3.DefaultView.Sort = "Port Code ASC"
                            dtImportTable3.AcceptChanges()
                            Dim TradESQLComm As New SQLiteCommand("DELETE FROM ttec_international_port_code", trans.Connection)
                            TradESQLComm.ExecuteNonQuery()
                            For Each dr As DataRow In dtImportTable3.Rows
                                ' The layout matches the country code insert: PO_Description
                                ' repeats @p1 (the port name), and Time_Stamp is the current time.
                                TradESQLComm.CommandText = "INSERT INTO ttec_international_port_code(Port_Code,Port_Name,PO_Import_Indicator,PO_Export_Indicator,PO_Both_Indicator,PO_Description,Time_Stamp,ReleaseNumber,ReleaseDate,PreviousReleaseNumber,PreviousReleaseDate,ReferenceID,EffectiveDate,ExpiryDate)" & _
                                                               "VALUES (@p0,@p1,@p2,@p3,@p4,@p1,'" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "'" & _
                                                               ",@p7,@p8,@p9,@p10,@p11,@p12,@p13" & _
                                                               ")"
                                TradESQLComm.Parameters.Clear()
                                ' Needs at least 14 columns. Indexes 5 and 6 are skipped, leaving
                                ' 12 parameters.
                                For i As Integer = 0 To 13
                                    If i <> 5 AndAlso i <> 6 Then
                                        TradESQLComm.Parameters.AddWithValue("@p" & i, dr(i) & "")
                                    End If
                                Next
                                TradESQLComm.ExecuteNonQuery()
                            Next
                        Case "SGPlaceCode"
                            ' Place codes are not de-duplicated; every row of dtImportTable is
                            ' attempted.
                            Dim TradESQLComm As New SQLiteCommand("DELETE FROM ttec_singapore_place_code", trans.Connection)
                            TradESQLComm.ExecuteNonQuery()
                            For Each dr As DataRow In dtImportTable.Rows
                                TradESQLComm.CommandText = "INSERT INTO ttec_singapore_place_code ([Inhouse_Short_Code],[Place_Code],[Place_Description],[Place_Name_Address_1],[Place_Name_Address_2],[Place_Name_Address_3],[Place_Category],[Time_Stamp],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber],[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate])" & _
                                                               "VALUES (@p0,@p1,@p2,@p3,@p4,@p5,@p6,'" & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "',@p8,@p9,@p10,@p11,@p12,@p13,@p14)"
                                TradESQLComm.Parameters.Clear()
                                ' Needs at least 15 columns. Skipping index 7 leaves 14 parameters
                                ' per row.
                                For i As Integer = 0 To 14
                                    If i <> 7 Then
                                        TradESQLComm.Parameters.AddWithValue("@p" & i, dr(i) & "")
                                    End If
                                Next
                                ' In this table only, a failing insert is swallowed: that row is
                                ' skipped, the loop goes on, and the other rows are still
                                ' committed.
                                Try
                                    TradESQLComm.ExecuteNonQuery()
                                Catch ex As Exception

                                End Try
                            Next
                    End Select
                    ' The commit is reached only after the selected case has finished every row;
                    ' trans is then cleared so no later handler rolls back a committed
                    ' transaction.
                    trans.Commit()
                    trans = Nothing
                    TradESQLConn.Close()
                Catch ex As SQLiteException
                    ' SQLite errors cancel the worker and show a message but do not dispose it,
                    ' while the general handler below disposes it and shows nothing.
                    UpdateWorker.CancelAsync()
                    MessageBox.Show("Code Updates Error - Updates Failed.  Error has been logged.", "Online Code Maintenance Updates")
                    If trans IsNot Nothing Then trans.Rollback()
                    trans = Nothing
                    TradESQLConn.Close()
                    TradeEProgressBar.Visible = False
                Catch ex As Exception
                    UpdateWorker.CancelAsync()
                    UpdateWorker.Dispose()
                    ' Rolls back the delete and any inserts done so far, so the target table keeps
                    ' its earlier contents.
                    If trans IsNot Nothing Then trans.Rollback()
                    trans = Nothing
                    TradESQLConn.Close()
                    TradeEProgressBar.Visible = False
                End Try
        End Select
    End Sub

End Class
