' Replaces the contents of five code tables (product code links, country codes, customs procedure
' codes, HS codes and port codes) with rows taken from a DataTable. Every method runs inside a
' connection and transaction that the caller supplies. When the database type string is
' "SQLEXPRESS", a method deletes all rows of its table, builds one parameterised INSERT, then
' fills the parameters by position from each DataTable row, executes the insert and steps the
' form's progress bar once per inserted row. Any other database type string makes a method return
' without touching the database. Because the DataTable columns are matched to parameters by index,
' the sheet's column order must follow each INSERT column list. The caller must commit or roll
' back afterwards; an exception propagates out and leaves the delete and earlier inserts pending
' in the transaction.
Imports System.Data.SqlClient

Partial Public NotInheritable Class frmTradeNetUpdates
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds ttec_casc_product_code_link_hs from DtExcelTable, which needs at least 22 columns
    ''' in INSERT order because column i of a row feeds parameter i. Columns 2 and 4 are never read.
    ''' An empty DataTable leaves the table empty after the delete.
    ''' </summary>
    Public Sub ImportProductCodes(ByVal DtExcelTable As DataTable, ByVal strDatabaseType As String, _
                        ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)

        Select Case strDatabaseType
            Case "SQLEXPRESS"
                Dim SqlCommCLear As SqlCommand
                ' Clearing first inside trans makes the import a full replace: if a later insert
                ' fails and the caller rolls back, the deleted rows return with it. The command
                ' must carry trans, because SqlClient refuses to run a command that lacks it on a
                ' connection with a pending local transaction.
                SqlCommCLear = New SqlCommand("DELETE FROM ttec_casc_product_code_link_hs", destConnection)
                SqlCommCLear.Transaction = trans
                SqlCommCLear.ExecuteNonQuery()
                SqlCommCLear = Nothing

                Dim sqlcomm As SqlCommand
                Dim strInsert As String

                strInsert = "INSERT INTO [ttec_casc_product_code_link_hs]" & _
                            "([Inhouse_Short_Code],[CASC_Product_Code],[CASC_Product_Quantity],[CASC_Product_UOM]," & _
                            "[Time_Stamp],[Description_1],[Import_Indicator], [IM_Control_Departement], [IM_CD_Description]," & _
                            " [Export_Indicator], [Ex_Control_Departement],[Ex_CD_Description],[Transhipment_Indicator]," & _
                            "[TP_Control_Departement],[TP_CD_Description],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber],[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate]) VALUES " & _
                            "(@Inhouse_Short_Code,@CASC_Product_Code,@CASC_Product_Quantity,@CASC_Product_UOM, @Time_Stamp, @Description_1, @Import_Indicator,@IM_Control_Departement, @IM_CD_Description, @Export_Indicator,@Ex_Control_Departement, " & _
                            "@Ex_CD_Description, @Transhipment_Indicator, @TP_Control_Departement, @TP_CD_Description, @ReleaseNumber, @ReleaseDate,@PreviousReleaseNumber, @PreviousReleaseDate, @ReferenceID, @EffectiveDate,@ExpiryDate)"
                sqlcomm = New SqlCommand(strInsert, destConnection)
                sqlcomm.Transaction = trans
                sqlcomm.CommandType = CommandType.Text
                ' Parameters are later addressed only by index, so the order of these Add calls
                ' must match both the INSERT column list and the DataTable's column order. Adding
                ' one in the middle shifts every later mapping by one.
                sqlcomm.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@CASC_Product_Code", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@CASC_Product_Quantity", SqlDbType.Decimal)
                sqlcomm.Parameters.AddWithValue("@CASC_Product_UOM", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@Description_1", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Import_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@IM_Control_Departement", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@IM_CD_Description", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Export_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@Ex_Control_Departement", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Ex_CD_Description", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Transhipment_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@TP_Control_Departement", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@TP_CD_Description", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)
                ' intColoumn indexes the parameter collection and the row's columns at the same
                ' time. intRow only counts the rows inserted.
                Dim intColoumn As Integer = 0
                Dim intRow As Integer = 0
                For Each dr As DataRow In DtExcelTable.Rows
                    intColoumn = 0
                    ' Indexes 0 to 21 cover all 22 parameters. For example, a row's column 7 goes
                    ' to @IM_Control_Departement and column 21 goes to @ExpiryDate.
                    Do While intColoumn <= 21
                        ' The quantity is always sent as the text "0.00", and the time stamp is
                        ' the current local time taken separately for each row, whatever the sheet
                        ' holds in those columns.
                        If intColoumn = 2 Then
                            sqlcomm.Parameters(intColoumn).Value = "0.00"
                        ElseIf intColoumn = 4 Then
                            sqlcomm.Parameters(intColoumn).Value = DateTime.Now
                        Else
                            ' The cell value is assigned as it stands, so a DBNull cell is sent as
                            ' SQL NULL, and any conversion to the column type happens only when
                            ' the command executes.
                            sqlcomm.Parameters(intColoumn).Value = dr.Item(intColoumn)
                        End If
                        intColoumn += 1
                    Loop
                    ' The catch rethrows the same exception, so a failing row stops the loop and
                    ' reaches the caller with its stack intact. Rows inserted before it stay
                    ' pending in trans.
                    Try
                        sqlcomm.ExecuteNonQuery()
                    Catch ex As Exception
                        Throw
                    End Try

                    intRow += 1
                    ' One step per inserted row, so the bar advances by the number of DataTable
                    ' rows in total.
                    TradeEProgressBar.PerformStep()
                Next
                sqlcomm = Nothing
                DtExcelTable = Nothing

        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds ttec_country_code from DtExcelTable, which needs at least 14 columns. Columns 0, 1
    ''' and 7 to 13 feed parameters at the same index, and columns 2 to 6 are never read.
    ''' </summary>
    Public Sub ImportCountryCodes(ByVal DtExcelTable As DataTable, ByVal strDatabaseType As String, _
                        ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)

        Select Case strDatabaseType
            Case "SQLEXPRESS"
                Dim SqlCommCLear As SqlCommand
                ' Deleting inside trans lets a caller's rollback restore the previous country rows
                ' if any insert below fails.
                SqlCommCLear = New SqlCommand("DELETE FROM ttec_country_code", destConnection)
                SqlCommCLear.Transaction = trans
                SqlCommCLear.ExecuteNonQuery()
                SqlCommCLear = Nothing

                Dim sqlcomm As SqlCommand
                Dim strInsert As String

                strInsert = "INSERT INTO ttec_country_code " & _
                            "([Country_Code],[Country_Name],[PO_Import_Indicator],[PO_Export_Indicator]," & _
                            "[PO_Both_Indicator],[PO_Description],[Time_Stamp],ReleaseNumber,ReleaseDate,PreviousReleaseNumber,PreviousReleaseDate,ReferenceID,EffectiveDate,ExpiryDate)" & _
                            "VALUES " & _
                            "(@Country_Code,@Country_Name,@PO_Import_Indicator,@PO_Export_Indicator,@PO_Both_Indicator," & _
                            "@PO_Description,@Time_Stamp,@ReleaseNumber,@ReleaseDate,@PreviousReleaseNumber,@PreviousReleaseDate,@ReferenceID,@EffectiveDate,@ExpiryDate) "
                sqlcomm = New SqlCommand(strInsert, destConnection)
                sqlcomm.Transaction = trans
                sqlcomm.CommandType = CommandType.Text
                ' The 14 parameters are addressed by index in the loop, so their order must stay
                ' the same as the INSERT column list.
                sqlcomm.Parameters.AddWithValue("@Country_Code", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Country_Name", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@PO_Import_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@PO_Export_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@PO_Both_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@PO_Description", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)
                Dim intColoumn As Integer = 0
                For Each dr As DataRow In DtExcelTable.Rows
                    intColoumn = 0
                    ' Indexes 0 to 13 cover all 14 parameters.
                    Do While intColoumn <= 13
                        Select Case intColoumn
                            ' The quoted labels are compared as numbers against the integer index.
                            ' The three PO indicator flags are always stored as 0 for every
                            ' country.
                            Case Is = "2", "3", "4"
                                sqlcomm.Parameters(intColoumn).Value = "0"
                            ' The description is taken from column 1, so each row stores the same
                            ' value in Country_Name and PO_Description.
                            Case Is = "5"
                                sqlcomm.Parameters(intColoumn).Value = dr.Item(1)
                            Case Is = "6"
                                ' Each row gets its own current local time, taken when its
                                ' parameters are filled.
                                sqlcomm.Parameters(intColoumn).Value = DateTime.Now
                            Case Else
                                sqlcomm.Parameters(intColoumn).Value = dr.Item(intColoumn)
                        End Select

                        intColoumn += 1
                    Loop
                    ' There is no try block, so a failing insert stops the loop and the exception
                    ' propagates to the caller with earlier rows still pending in trans.
                    sqlcomm.ExecuteNonQuery()
                    TradeEProgressBar.PerformStep()
                Next
                sqlcomm = Nothing
                DtExcelTable = Nothing

        End Select

    End Sub


    ''' <summary>
    ''' Rebuilds ttec_customs_procedure_code_link_hs from DtExcelTable, which needs at least 12
    ''' columns in INSERT order. Column 4 is never read, because the time stamp is generated
    ''' instead.
    ''' </summary>
    Private Sub ImportCustomsProcedureCodes(ByVal DtExcelTable As DataTable, ByVal strDatabaseType As String, _
                        ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)

        Select Case strDatabaseType
            Case "SQLEXPRESS"
                Dim SqlCommCLear As SqlCommand
                ' The whole table is cleared inside trans, so the old rows survive only if the
                ' caller rolls back.
                SqlCommCLear = New SqlCommand("DELETE FROM ttec_customs_procedure_code_link_hs", destConnection)
                SqlCommCLear.Transaction = trans
                SqlCommCLear.ExecuteNonQuery()
                SqlCommCLear = Nothing

                Dim sqlcomm As SqlCommand
                Dim strInsert As String

                strInsert = "INSERT INTO ttec_customs_procedure_code_link_hs " & _
                            "([Inhouse_Short_Code],[AdditionalProcedureCode],[CustomsProcedureCode],[Description],[Time_Stamp],[ReleaseNumber],[ReleaseDate],[PreviousReleaseNumber],[PreviousReleaseDate],[ReferenceID],[EffectiveDate],[ExpiryDate]) " & _
                            "VALUES " & _
                            "(@Inhouse_Short_Code,@AdditionalProcedureCode,@CustomsProcedureCode,@Description,@Time_Stamp,@ReleaseNumber," & _
                            "@ReleaseDate,@PreviousReleaseNumber,@PreviousReleaseDate,@ReferenceID,@EffectiveDate,@ExpiryDate) "
                sqlcomm = New SqlCommand(strInsert, destConnection)
                sqlcomm.Transaction = trans
                sqlcomm.CommandType = CommandType.Text
                ' Parameter positions here define which DataTable column feeds which database
                ' column, so reordering these calls changes the mapping.
                sqlcomm.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@AdditionalProcedureCode", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@CustomsProcedureCode", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Description", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)
                Dim intColoumn As Integer = 0
                For Each dr As DataRow In DtExcelTable.Rows
                    intColoumn = 0
                    ' Indexes 0 to 11 cover all 12 parameters. For example, column 5 goes to
                    ' @ReleaseNumber and column 11 goes to @ExpiryDate.
                    Do While intColoumn <= 11
                        Select Case intColoumn
                            ' The quoted label is compared as a number against the index. Each row
                            ' is stamped with the current local time in place of its column 4.
                            Case Is = "4"
                                sqlcomm.Parameters(intColoumn).Value = DateTime.Now
                            Case Else
                                ' Cell values, including DBNull, are passed through unchanged.
                                sqlcomm.Parameters(intColoumn).Value = dr.Item(intColoumn)
                        End Select
                        intColoumn += 1
                    Loop

                    ' A failure here stops the loop, and the exception reaches the caller with
                    ' earlier rows pending in trans.
                    sqlcomm.ExecuteNonQuery()
                    TradeEProgressBar.PerformStep()
                Next
                sqlcomm = Nothing
                DtExcelTable = Nothing

        End Select

    End Sub

    ''' <summary>
    ''' Replaces every row of TTEC_HARMONISE_SYSTEM_CODE inside trans. The sheet needs 46 columns in
    ''' insert order. Reading stops at the first row without a first cell.
    ''' </summary>
    Private Sub ImportHSCodes(ByVal DtExcelTable As DataTable, ByVal strDatabaseType As String, _
                          ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)

        ' Any database type other than "SQLEXPRESS" skips the whole import and leaves the table
        ' untouched.
        Select Case strDatabaseType
            Case "SQLEXPRESS"
                Dim SqlCommCLear As New SqlCommand
                ' The delete runs inside trans, so the caller's rollback can restore the previous
                ' HS rows.
                SqlCommCLear = New SqlCommand("DELETE FROM TTEC_HARMONISE_SYSTEM_CODE", destConnection)
                SqlCommCLear.Transaction = trans
                SqlCommCLear.ExecuteNonQuery()
                SqlCommCLear = Nothing

                Dim sqlcomm As SqlCommand
                Dim strInsert As String

                strInsert = "INSERT INTO TTEC_HARMONISE_SYSTEM_CODE " & _
                                "( Inhouse_Short_Code, HS_Code, SITC_Code, Description_1, Description_2, Description_3, Description_4, HS_UOM, HS_Type, " & _
                                "Six_Digit_AHTN_Indicator, Brand, Model, Controlled_Indicator, Import_Indicator, Export_Indicator, Transhipment_Indicator, Duty_Rate_Description, " & _
                                "Duty_Rate_UOM, Duty_Rate_Type, Duty_Rate_1_Full, Duty_Rate_2_Excise, Duty_Rate_3, Preferential_Rate, PO_Import_Indicator, " & _
                                "PO_Export_Indicator, PO_Both_Indicator, PO_Description, Time_Stamp, Other_Tax_Rate, IM_CA_Description, EX_CA_Description, TP_CA_Description, ReleaseNumber, " & _
                                "ReleaseDate, PreviousReleaseNumber, PreviousReleaseDate, ReferenceID, Description_5, Description_6, Description_7, Description_8, " & _
                                "Description_9, Description_10, Description_11,EffectiveDate, ExpiryDate) VALUES " & _
                                "( @Inhouse_Short_Code, @HS_Code, @SITC_Code, @Description_1, @Description_2, @Description_3, @Description_4, @HS_UOM, @HS_Type, " & _
                                "@Six_Digit_AHTN_Indicator, @Brand, @Model, @Controlled_Indicator, @Import_Indicator, @Export_Indicator, @Transhipment_Indicator, @Duty_Rate_Description, " & _
                                "@Duty_Rate_UOM, @Duty_Rate_Type, @Duty_Rate_1_Full, @Duty_Rate_2_Excise, @Duty_Rate_3, @Preferential_Rate,  @PO_Import_Indicator, " & _
                                "@PO_Export_Indicator, @PO_Both_Indicator,  @PO_Description, @Time_Stamp, @Other_Tax_Rate, @IM_CA_Description, @EX_CA_Description, @TP_CA_Description, @ReleaseNumber, " & _
                                "@ReleaseDate, @PreviousReleaseNumber, @PreviousReleaseDate, @ReferenceID, @Description_5, @Description_6, @Description_7, @Description_8, @Description_9, @Description_10, @Description_11,@EffectiveDate, @ExpiryDate)"
                sqlcomm = New SqlCommand(strInsert, destConnection)
                sqlcomm.Transaction = trans
                sqlcomm.CommandType = CommandType.Text
                ' Each insert may run for up to 120 seconds before timing out, instead of the
                ' SqlCommand default of 30.
                sqlcomm.CommandTimeout = 120

                ' The loop below assigns values by index 0 to 45, so these calls must stay in the
                ' same order as the INSERT column list.
                sqlcomm.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@HS_Code", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@SITC_Code", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Description_1", SqlDbType.VarChar)

                sqlcomm.Parameters.AddWithValue("@Description_2", SqlDbType.VarChar)

                sqlcomm.Parameters.AddWithValue("@Description_3", SqlDbType.VarChar)

                sqlcomm.Parameters.AddWithValue("@Description_4", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@HS_UOM", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@HS_Type", SqlDbType.VarChar)
                ' Index 9 is the first of the TinyInt indicators that the loop converts with
                ' CBool.
                sqlcomm.Parameters.AddWithValue("@Six_Digit_AHTN_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@Brand", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Model", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Controlled_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@Import_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@Export_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@Transhipment_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@Duty_Rate_Description", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Duty_Rate_UOM", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Duty_Rate_Type", SqlDbType.VarChar)
                ' Indexes 19 to 22 are the four decimal rates that the loop converts with CDec.
                sqlcomm.Parameters.AddWithValue("@Duty_Rate_1_Full", SqlDbType.Decimal)
                sqlcomm.Parameters.AddWithValue("@Duty_Rate_2_Excise", SqlDbType.Decimal)
                sqlcomm.Parameters.AddWithValue("@Duty_Rate_3", SqlDbType.Decimal)
                sqlcomm.Parameters.AddWithValue("@Preferential_Rate", SqlDbType.Decimal)
                sqlcomm.Parameters.AddWithValue("@PO_Import_Indicator", SqlDbType.TinyInt)

                sqlcomm.Parameters.AddWithValue("@PO_Export_Indicator", SqlDbType.TinyInt)

                sqlcomm.Parameters.AddWithValue("@PO_Both_Indicator", SqlDbType.TinyInt)

                sqlcomm.Parameters.AddWithValue("@PO_Description", SqlDbType.VarChar)
                ' This initial value does not last: Time_Stamp is index 27, which falls to the
                ' Case Else branch, so each row's column 27 overwrites it before its insert. A
                ' blank cell there becomes an empty string.
                sqlcomm.Parameters.AddWithValue("@Time_Stamp", DateTime.Now)
                ' Index 28 is not in the CDec list, so this decimal column receives the raw cell
                ' value, or an empty string when the cell is blank.
                sqlcomm.Parameters.AddWithValue("@Other_Tax_Rate", SqlDbType.Decimal)
                sqlcomm.Parameters.AddWithValue("@IM_CA_Description", SqlDbType.VarChar)

                sqlcomm.Parameters.AddWithValue("@EX_CA_Description", SqlDbType.VarChar)

                sqlcomm.Parameters.AddWithValue("@TP_CA_Description", SqlDbType.VarChar)

                sqlcomm.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Description_5", SqlDbType.VarChar)

                sqlcomm.Parameters.AddWithValue("@Description_6", SqlDbType.VarChar)

                sqlcomm.Parameters.AddWithValue("@Description_7", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Description_8", SqlDbType.VarChar)

                sqlcomm.Parameters.AddWithValue("@Description_9", SqlDbType.VarChar)

                sqlcomm.Parameters.AddWithValue("@Description_10", SqlDbType.VarChar)

                sqlcomm.Parameters.AddWithValue("@Description_11", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)

                Dim intColoumn As Integer = 0

                For Each dr As DataRow In DtExcelTable.Rows
                    ' DBNull.Value.ToString returns an empty string, so a first cell holding empty
                    ' text ends reading just as a null one does. Every later row is skipped, even
                    ' if it holds data.
                    If Not dr.Item(0).ToString = DBNull.Value.ToString Then
                        intColoumn = 0
                        ' Indexes 0 to 45 cover all 46 parameters.
                        Do While intColoumn <= 45
                            Select Case intColoumn
                                ' These indexes are the eight TinyInt indicator parameters. CBool
                                ' maps zero to False and any other number to True, and it parses
                                ' text such as "True". A DBNull cell makes CBool throw, which
                                ' aborts the import.
                                Case Is = "9", "12", "13", "14", "15", "23", "24", "25"
                                    sqlcomm.Parameters(intColoumn).Value = CBool(dr.Item(intColoumn))
                                ' These are the four rate parameters. CDec parses text with the
                                ' current culture, so "5.5" reads as 5.5 only where the decimal
                                ' separator is a dot. A blank cell throws, as with the indicators.
                                Case Is = "19", "20", "21", "22"
                                    sqlcomm.Parameters(intColoumn).Value = CDec(dr.Item(intColoumn))
                                Case Else
                                    ' Every other blank cell, including the dates and
                                    ' Other_Tax_Rate, is sent as an empty string rather than NULL,
                                    ' and the database converts it when the insert runs.
                                    If dr.Item(intColoumn).ToString = DBNull.Value.ToString Then
                                        sqlcomm.Parameters(intColoumn).Value = String.Empty
                                    Else
                                        sqlcomm.Parameters(intColoumn).Value = dr.Item(intColoumn)
                                    End If
                            End Select
                            intColoumn += 1
                        Loop
                        ' With no try block, a failing row stops the import, and the exception
                        ' propagates with the earlier inserts pending in trans.
                        sqlcomm.ExecuteNonQuery()
                        TradeEProgressBar.PerformStep()
                    Else
                        ' Exit For ends only the row loop. The method then returns normally, so
                        ' the caller sees success for the rows inserted so far.
                        Exit For
                    End If
                Next
                sqlcomm = Nothing
                DtExcelTable = Nothing

        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds ttec_international_port_code from DtExcelTable in the same way ImportCountryCodes
    ''' fills the country table. It needs at least 14 columns; columns 0, 1 and 7 to 13 are used,
    ''' and columns 2 to 6 are never read.
    ''' </summary>
    Private Sub ImportPortCodes(ByVal DtExcelTable As DataTable, ByVal strDatabaseType As String, _
                        ByVal destConnection As SqlConnection, ByVal trans As SqlTransaction)

        Select Case strDatabaseType
            Case "SQLEXPRESS"
                Dim SqlCommCLear As SqlCommand
                ' The table is emptied inside trans, so the caller's rollback can restore the
                ' previous port rows.
                SqlCommCLear = New SqlCommand("DELETE FROM ttec_international_port_code", destConnection)
                SqlCommCLear.Transaction = trans
                SqlCommCLear.ExecuteNonQuery()
                SqlCommCLear = Nothing

                Dim sqlcomm As SqlCommand
                Dim strInsert As String

                strInsert = "INSERT INTO ttec_international_port_code " & _
                            "([Port_Code],[Port_Name],[PO_Import_Indicator],[PO_Export_Indicator]," & _
                            "[PO_Both_Indicator],[PO_Description],[Time_Stamp],ReleaseNumber,ReleaseDate,PreviousReleaseNumber,PreviousReleaseDate,ReferenceID,EffectiveDate,ExpiryDate)" & _
                            "VALUES " & _
                            "(@Port_Code,@Port_Name,@PO_Import_Indicator,@PO_Export_Indicator,@PO_Both_Indicator," & _
                            "@PO_Description,@Time_Stamp,@ReleaseNumber,@ReleaseDate,@PreviousReleaseNumber,@PreviousReleaseDate,@ReferenceID,@EffectiveDate,@ExpiryDate) "
                sqlcomm = New SqlCommand(strInsert, destConnection)
                sqlcomm.Transaction = trans
                sqlcomm.CommandType = CommandType.Text
                ' The loop addresses these 14 parameters by index, so their order must match the
                ' INSERT column list.
                sqlcomm.Parameters.AddWithValue("@Port_Code", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Port_Name", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@PO_Import_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@PO_Export_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@PO_Both_Indicator", SqlDbType.TinyInt)
                sqlcomm.Parameters.AddWithValue("@PO_Description", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
                sqlcomm.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
                sqlcomm.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)
                Dim intColoumn As Integer = 0
                For Each dr As DataRow In DtExcelTable.Rows
                    intColoumn = 0
                    ' Indexes 0 to 13 cover every parameter. For example, column 8 goes to
                    ' @ReleaseDate and column 13 goes to @ExpiryDate.
                    Do While intColoumn <= 13
                        Select Case intColoumn
                            ' The quoted labels are matched numerically against the index. The
                            ' import, export and both flags are always stored as 0.
                            Case Is = "2", "3", "4"
                                sqlcomm.Parameters(intColoumn).Value = "0"
                            Case Is = "5"
                                ' PO_Description repeats the port name from column 1.
                                sqlcomm.Parameters(intColoumn).Value = dr.Item(1)
                            Case Is = "6"
                                ' The time stamp is the current local time, taken separately for
                                ' each row.
                                sqlcomm.Parameters(intColoumn).Value = DateTime.Now
                            Case Else
                                sqlcomm.Parameters(intColoumn).Value = dr.Item(intColoumn)
                        End Select

                        intColoumn += 1
                    Loop
                    ' A failing insert ends the loop and propagates to the caller, and rows
                    ' already inserted remain pending in trans.
                    sqlcomm.ExecuteNonQuery()
                    TradeEProgressBar.PerformStep()
                Next
                sqlcomm = Nothing
                DtExcelTable = Nothing

        End Select

    End Sub


End Class
