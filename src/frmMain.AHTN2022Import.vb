' Replaces the AHTN 2022 product-code link table or HS-code table with the rows of a DataTable,
' all inside one transaction. ConvertExcelToDataTableAHTN2022 reads the database type and
' branches: for SQL Server it opens a connection and transaction, passes both to a per-table
' import helper, and commits or rolls back on the helper's Boolean; for SQLite it runs the delete
' and the inserts itself. In both branches the target table is emptied inside the same transaction
' as the inserts, so a rollback keeps the old rows.
Imports TradEPermit.OGAPermitApply
Imports CalnoRix.Utilities
Imports TradEPermit.OtherRelated
Imports CalnoRix.Windows.Control.Base
Imports CalnoRix.Windows.Control
Imports TradEConnect.ConfigurationClass
Imports TradEPermit.Main
Imports TradEPermit.ePFT
Imports TradEPermit.PrepaidPermit
Imports TradEConnectDC


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only after a commit. A caught exception, or a database type other than the two
    ''' handled, reaches the end of the function with no Return, so VB yields False.
    ''' </summary>
    Private Function ConvertExcelToDataTableAHTN2022(ByVal dtTable As DataTable, ByVal strSQLTblName As String) As Boolean
        Dim dbType As String = CalnoRixRegReader.getDatabaseType
        Dim dtTblPartner As New DataTable()
        Dim bolExcelDataTableSet As Boolean = False

        Select Case dbType
            Case "SQLEXPRESS"
                'SqlServer
                Dim strSQLclientDestConnectionString As String = CalnoRixRegReader.getConnString(dbType, "")
                Dim destConnection As New SqlClient.SqlConnection(strSQLclientDestConnectionString)
                Dim trans As SqlClient.SqlTransaction = Nothing
                Try
                    destConnection.Open()
                    trans = destConnection.BeginTransaction()
                    ' For SQL Server, a table name other than these two leaves
                    ' bolExcelDataTableSet False, so the empty transaction is rolled back and
                    ' False is returned.
                    Select Case strSQLTblName
                        Case "CASCProductCode"
                            dtTable.DefaultView.Sort = "Inhouse_Short_Code ASC"
                            dtTable.AcceptChanges()
                            bolExcelDataTableSet = ImportAHTN2022ProductCodes(dtTable, destConnection, trans)
                        Case "HSCode"
                            dtTable.DefaultView.Sort = "Inhouse_Short_Code ASC"
                            dtTable.AcceptChanges()
                            bolExcelDataTableSet = ImportAHTN2022HSCodes(dtTable, destConnection, trans)
                    End Select
                    ' The helpers neither commit nor close anything; this caller owns the
                    ' transaction and decides its outcome from their result alone.
                    If bolExcelDataTableSet Then
                        trans.Commit()
                    Else
                        trans.Rollback()
                    End If
                    trans = Nothing
                    destConnection.Close()
                    Return bolExcelDataTableSet
                Catch ex As SqlClient.SqlException
                    If trans IsNot Nothing Then
                        trans.Rollback()
                    End If
                    trans = Nothing
                    destConnection.Close()
                    MessageBox.Show("TradEConnect Error at AHTN 2022 Code Updates: " & ex.Message & ". Error has been logged", "AHTN 2022 Code Updates")
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRixExceptionEvent.LogNoPrompt(ex)
                    End If
                    ErrorDatabase.LogException(ex)
                Catch ex As Exception
                    If trans IsNot Nothing Then
                        trans.Rollback()
                    End If
                    trans = Nothing
                    destConnection.Close()
                End Try
            ' Unlike the SQL Server branch, this branch binds every cell as text unless it already
            ' holds a Date.
            Case "SQLite"
                Dim strSQLclientDestConnectionString As String = CalnoRixRegReader.getConnString(dbType, "")
                Dim destConnection As New SQLite.SQLiteConnection(strSQLclientDestConnectionString)
                Dim trans As SQLite.SQLiteTransaction
                Dim destCommand As SQLite.SQLiteCommand
                Dim strSubmissionDetailsSQL As String
                Try
                    destConnection.Open()
                    trans = destConnection.BeginTransaction
                    ' Here a table name other than these two commits an empty transaction and
                    ' still returns True.
                    Select Case strSQLTblName
                        Case "CASCProductCode"
                            dtTable.DefaultView.Sort = "Inhouse_Short_Code ASC"
                            dtTable.AcceptChanges()
                            ' The delete runs before any insert and inside the transaction, so a
                            ' failure on any row restores the previous contents.
                            destCommand = New SQLite.SQLiteCommand("Delete from ttec_casc_product_code_link_hs_ahtn2022", trans.Connection)
                            destCommand.ExecuteNonQuery()
                            For Each destRows As DataRow In dtTable.Rows
                                ' CASC_Product_Quantity is the literal 0.0, so there is no @p2 and
                                ' column 2 of the sheet is never read. destRows(21) is still read,
                                ' so a table with fewer than 22 columns throws and falls into the
                                ' silent catch.
                                destCommand.CommandText = "INSERT INTO ttec_casc_product_code_link_hs_ahtn2022 (Inhouse_Short_Code,CASC_Product_Code,CASC_Product_Quantity,CASC_Product_UOM,Time_Stamp,[Description_1],[Import_Indicator], [IM_Control_Departement], [IM_CD_Description], [Export_Indicator], [Ex_Control_Departement],[Ex_CD_Description],[Transhipment_Indicator],[TP_Control_Departement],[TP_CD_Description],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber],[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate]) " & _
                                    "VALUES (@p0,@p1,0.0,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10,@p11,@p12,@p13,@p14,@p15,@p16,@p17,@p18,@p19,@p20,@p21)"
                                ' Parameters are re-added on each row, so clearing them first
                                ' keeps each name bound only once.
                                destCommand.Parameters.Clear()
                                For intColumn As Integer = 0 To 21
                                    If intColumn = 4 Then
                                        ' DateTime.Now is read again for every row, so rows can
                                        ' get different time stamps. The SQL Server path binds one
                                        ' time for the whole import.
                                        destCommand.Parameters.AddWithValue("@p4", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                                    ElseIf intColumn <> 2 Then
                                        ' Concatenating with "" binds every value but a date as text
                                        ' and turns an empty (DBNull) cell into an empty string.
                                        If TypeOf destRows(intColumn) Is Date Then
                                            destCommand.Parameters.AddWithValue("@p" & intColumn, destRows(intColumn))
                                        Else
                                            destCommand.Parameters.AddWithValue("@p" & intColumn, "" & destRows(intColumn))
                                        End If
                                    End If
                                Next
                                destCommand.ExecuteNonQuery()
                            Next
                        Case "HSCode"
                            dtTable.DefaultView.Sort = "Inhouse_Short_Code ASC"
                            dtTable.AcceptChanges()
                            destCommand = New SQLite.SQLiteCommand("Delete from ttec_harmonise_system_code_ahtn2022", trans.Connection)
                            destCommand.ExecuteNonQuery()
                            For Each destRows As DataRow In dtTable.Rows
                                ' Sheet column i binds to @pi, which maps to the i-th column
                                ' listed here. The DataTable's column order must therefore match
                                ' this list exactly; Time_Stamp sits at index 27.
                                strSubmissionDetailsSQL = "INSERT INTO ttec_harmonise_system_code_ahtn2022 ( Inhouse_Short_Code, HS_Code, SITC_Code, Description_1, Description_2, Description_3, " & _
                                    "Description_4, HS_UOM, HS_Type, Six_Digit_AHTN_Indicator, Brand, Model, Controlled_Indicator, Import_Indicator, Export_Indicator, Transhipment_Indicator, " & _
                                    "Duty_Rate_Description, Duty_Rate_UOM, Duty_Rate_Type, Duty_Rate_1_Full, Duty_Rate_2_Excise, Duty_Rate_3, Preferential_Rate, " & _
                                    "PO_Import_Indicator, PO_Export_Indicator, PO_Both_Indicator, PO_Description, Time_Stamp, Other_Tax_Rate, IM_CA_Description, " & _
                                    "EX_CA_Description, TP_CA_Description, ReleaseNumber, ReleaseDate, PreviousReleaseNumber, PreviousReleaseDate, ReferenceID, Description_5, Description_6, Description_7, Description_8, Description_9, Description_10, Description_11,EffectiveDate, ExpiryDate) " & _
                                    "VALUES ( @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, " & _
                                    "@p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25, @p26, @p27, @p28, @p29, @p30, " & _
                                    "@p31, @p32, @p33, @p34, @p35, @p36, @p37, @p38, @p39, @p40, @p41, @p42, @p43, @p44, @p45 )"

                                destCommand.CommandText = strSubmissionDetailsSQL
                                destCommand.Parameters.Clear()
                                ' No sheet column is skipped here, so the DataTable needs at least
                                ' 46 columns or the row read throws.
                                For intColumn As Integer = 0 To 45
                                    If intColumn = 27 Then
                                        destCommand.Parameters.AddWithValue("@p27", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                                    ElseIf TypeOf destRows(intColumn) Is Date Then
                                        destCommand.Parameters.AddWithValue("@p" & intColumn, destRows(intColumn))
                                    Else
                                        destCommand.Parameters.AddWithValue("@p" & intColumn, "" & destRows(intColumn))
                                    End If
                                Next
                                destCommand.ExecuteNonQuery()
                            Next

                    End Select
                    ' Reached only when every insert succeeded; a single failed row rolls back the
                    ' delete as well.
                    trans.Commit()
                    trans = Nothing
                    destConnection.Close()
                    Return True
                Catch ex As SQLite.SQLiteException
                    If trans IsNot Nothing Then
                        trans.Rollback()
                    End If
                    trans = Nothing
                    destConnection.Close()
                    MessageBox.Show("TradEConnect Error at AHTN 2022 Code Updates: " & ex.Message & ". Error has been logged", "AHTN 2022 Code Updates")
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRixExceptionEvent.LogNoPrompt(ex)
                    End If
                    ErrorDatabase.LogException(ex)
                Catch ex As Exception
                    If trans IsNot Nothing Then
                        trans.Rollback()
                    End If
                    trans = Nothing
                    destConnection.Close()
                End Try
        End Select
    End Function
    ''' <summary>
    ''' Empties the product-code link table inside the caller's transaction, then inserts one row
    ''' per DataTable row. Any exception is logged and turned into False, which makes the caller
    ''' roll back both the truncate and the inserts.
    ''' </summary>
    Private Function ImportAHTN2022ProductCodes(ByVal dtTable As DataTable, ByVal destConnection As SqlClient.SqlConnection, ByVal trans As SqlClient.SqlTransaction) As Boolean
        Dim strQuery As String
        Try
            ' On SQL Server, TRUNCATE inside an open transaction is undone by a rollback, so a
            ' False result restores the old rows.
            Dim destCommand As New SqlClient.SqlCommand("truncate table ttec_casc_product_code_link_hs_ahtn2022", destConnection)
            destCommand.Transaction = trans
            destCommand.ExecuteNonQuery()
            destCommand = Nothing
            strQuery = "INSERT INTO [ttec_casc_product_code_link_hs_ahtn2022]([Inhouse_Short_Code],[CASC_Product_Code],[CASC_Product_Quantity],[CASC_Product_UOM],[Time_Stamp],[Description_1],[Import_Indicator], [IM_Control_Departement], " & _
                "[IM_CD_Description] ,[Export_Indicator], [Ex_Control_Departement], " & _
               "[Ex_CD_Description],[Transhipment_Indicator],[TP_Control_Departement] ,[TP_CD_Description],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber],[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate]) " & _
                "VALUES (@Inhouse_Short_Code,@CASC_Product_Code, @CASC_Product_Quantity ,@CASC_Product_UOM, @Time_Stamp, @Description_1, @Import_Indicator, " & _
                "@IM_Control_Departement, @IM_CD_Description,@Export_Indicator,@Ex_Control_Departement, @Ex_CD_Description, @Transhipment_Indicator, " & _
                "@TP_Control_Departement,@TP_CD_Description, @ReleaseNumber, @ReleaseDate, @PreviousReleaseNumber, @PreviousReleaseDate ,@ReferenceID, @EffectiveDate,@ExpiryDate)"
            destCommand = New SqlClient.SqlCommand(strQuery, destConnection)
            destCommand.Transaction = trans
            ' A timeout of 0 lets each insert wait without limit.
            destCommand.CommandTimeout = 0
            destCommand.CommandType = CommandType.Text

            ' The parameters are added in sheet-column order because the row loop sets them by
            ' index i, so reordering these lines remaps the columns. The SqlDbType members are
            ' only initial values; every one except @Time_Stamp is overwritten before each
            ' execute.
            destCommand.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@CASC_Product_Code", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@CASC_Product_Quantity", SqlDbType.Decimal)
            destCommand.Parameters.AddWithValue("@CASC_Product_UOM", SqlDbType.VarChar)
            ' Captured once here and never overwritten, so every inserted row shares the same time
            ' stamp.
            destCommand.Parameters.AddWithValue("@Time_Stamp", DateTime.Now)
            destCommand.Parameters.AddWithValue("@Description_1", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@Import_Indicator", SqlDbType.TinyInt)
            destCommand.Parameters.AddWithValue("@IM_Control_Departement", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@IM_CD_Description", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@Export_Indicator", SqlDbType.TinyInt)
            destCommand.Parameters.AddWithValue("@Ex_Control_Departement", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@Ex_CD_Description", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@Transhipment_Indicator", SqlDbType.TinyInt)
            destCommand.Parameters.AddWithValue("@TP_Control_Departement", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@TP_CD_Description", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
            destCommand.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
            destCommand.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
            destCommand.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
            destCommand.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)
            Dim intCounter As Integer = 0

            For Each rows As DataRow In dtTable.Rows
                ' DBNull.Value.ToString is an empty string, so a blank or empty first cell ends
                ' the import. Later rows are ignored, while rows already inserted stay and the
                ' function still returns True.
                If rows(0).ToString = DBNull.Value.ToString Then
                    Exit For
                End If
                For i As Integer = 0 To 21
                    Select Case i
                        Case "0"
                            ' Short keys are zero-padded to eight characters: " 1234 " trims to
                            ' "1234" and becomes "00001234", while "123456789" is kept as it is.
                            If Trim(rows(i).ToString).Length < 8 Then
                                destCommand.Parameters(i).Value = Trim(rows(i).ToString).PadLeft(8, "0")
                            Else
                                destCommand.Parameters(i).Value = Trim(rows(i))
                            End If
                        Case "2"
                            ' Any cell that does not convert to Decimal or Date throws. The Catch
                            ' logs it, and the function then returns False.
                            destCommand.Parameters(i).Value = CDec(Trim(rows(i)))
                        ' Option Strict is off, so these string labels compare as integers: "04"
                        ' matches column 4. The sheet's Time_Stamp is skipped so the DateTime.Now
                        ' bound at setup is kept. Columns 16, 18, 20 and 21 must be empty or parse
                        ' as dates.
                        Case "04"
                        Case "16", "18", "20", "21"
                            ' An empty date cell binds NULL instead of going to CDate, which would
                            ' throw on an empty string.
                            If Trim(rows(i).ToString) = String.Empty Then
                                destCommand.Parameters(i).Value = DBNull.Value
                            Else
                                destCommand.Parameters(i).Value = CDate(Trim(rows(i)))
                            End If
                        Case Else
                            ' Empty cells in every other column are stored as empty strings, not
                            ' NULL.
                            If rows(i).ToString = DBNull.Value.ToString Then
                                destCommand.Parameters(i).Value = String.Empty
                            Else
                                destCommand.Parameters(i).Value = Trim(rows(i))
                            End If
                    End Select
                Next
                destCommand.ExecuteNonQuery()
            Next
            destCommand = Nothing
            Return True
        Catch ex As Exception
            ' Because the exception is caught here, the caller's SqlException handler never sees
            ' it. The user gets no message; the caller just rolls back and returns False.
            ErrorDatabase.LogException(ex)
            Return False
        End Try

    End Function


End Class
