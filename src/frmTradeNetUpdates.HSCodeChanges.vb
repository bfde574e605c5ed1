Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports TradEConnectUC

Partial Public NotInheritable Class frmTradeNetUpdates
    Inherits Form

    ''' <summary>
    ''' Applies staged tariff-code rows dated before mdteDateTo to the local store one at a time,
    ''' deleting each staging row after its change and stepping TradeEProgressBar. No transaction
    ''' spans the loop. Each row is applied and then deleted on its own connection, so an
    ''' interruption leaves earlier rows done and gone from staging and the rest untouched.
    ''' </summary>
    Private Function PerformUpdateHSCode(ByVal mdteDateFrom As Date, ByVal mdteDateTo As Date) As Boolean
        ' bln stays False until the loop has finished, so only the two read-failure returns hand
        ' False back. An unrecognised database type, an empty staging read, skipped rows and
        ' failed staging deletes all reach the final Return with True. An exception from the
        ' record calls propagates to the caller instead of returning a value.
        Dim bln As Boolean
        ' ds receives the staging rows from whichever branch runs, and the loop reads only
        ' ds.Tables(0). Columns are read by name, so the staging table must carry every column
        ' named below, or the row indexer throws.
        Dim ds As New DataSet
        Dim dsBulk As New DataSet
        ' Only "SQLEXPRESS" and "SQLite" are recognised, compared exactly. Any other value leaves
        ' ds empty, so nothing is applied or deleted and the method returns without error.
        Dim strDatabaseType As String = CalnoRix.Utilities.CalnoRixRegReader.getDatabaseType

        ' Each branch builds its own provider objects but sends the same SELECT text with the same
        ' parameter, and the loop below treats rows from either engine the same way.
        Select Case strDatabaseType
            Case "SQLEXPRESS"
                Dim strConn As String = CalnoRix.Utilities.CalnoRixRegReader.getConnString(strDatabaseType, "")
                ' The connection, command and adapter are created before the Try so that the Catch
                ' can still reach and dispose them when Open or Fill throws.
                Dim cnnStaging As New SqlConnection(strConn)
                Dim cmdStaging As New SqlCommand()
                ' Passing cmdStaging to the adapter makes it the SelectCommand, so the settings
                ' made on cmdStaging in the With block are what Fill executes.
                Dim cmdAdpStaging As New SqlDataAdapter(cmdStaging)
                Try
                    ' The connection is opened here rather than left to Fill. Fill then leaves it
                    ' open, which is why it is closed explicitly once the rows are in.
                    cnnStaging.Open()
                    With cmdStaging
                        .Connection = cnnStaging
                        ' 120 seconds, the same limit every staging command in this method uses.
                        .CommandTimeout = 120
                        ' EffectiveDate is compared strictly, so a row dated exactly mdteDateTo
                        ' waits for a later run. When several rows share a code they are applied
                        ' in EffectiveDate order.
                        .CommandText = "SELECT * FROM TTEC_HARMONISE_SYSTEM_CODE_TEMP  WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"
                        ' The cut-off is the only condition in the read, so a backlog of older
                        ' staged rows is picked up together in one run.
                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                    End With
                    ' Fill copies every matching row into memory before any change is made, and
                    ' the loop works from this snapshot. Rows staged while the loop runs are not
                    ' seen until the next call.
                    cmdAdpStaging.Fill(ds)
                    ' Closing here releases the read connection before the per-row work. Each
                    ' staging delete later opens a connection of its own.
                    cnnStaging.Close()
                    cmdAdpStaging.Dispose()
                    cmdStaging.Dispose()
                Catch ex As Exception
                    ' The error is logged only when the current Windows user is in the
                    ' Administrators role; for anyone else it is dropped. Either way the method
                    ' returns before touching any row, so a failed read changes nothing.
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
                    ' Dispose is called even when Open never succeeded, since a connection that
                    ' never opened can be disposed without error.
                    cnnStaging.Dispose()
                    cmdAdpStaging.Dispose()
                    cmdStaging.Dispose()
                    ' bln is still False at this point, so a failed read is the one outcome a
                    ' caller can tell apart by the result.
                    Return bln
                End Try

            ' This branch mirrors the SQL Server one using the System.Data.SQLite provider. The
            ' same strict cut-off and EffectiveDate ordering apply.
            Case "SQLite"
                Dim strConn As String = CalnoRix.Utilities.CalnoRixRegReader.getConnString(strDatabaseType, "")
                Dim cnnStaging As New SQLiteConnection(strConn)
                Dim cmdStaging As New SQLiteCommand()
                Dim cmdAdpStaging As New SQLiteDataAdapter(cmdStaging)
                Try
                    cnnStaging.Open()
                    With cmdStaging
                        .Connection = cnnStaging
                        .CommandTimeout = 120
                        ' SQLite has no native date type, so this comparison depends on the form
                        ' in which the provider binds the Date parameter and the form in which
                        ' EffectiveDate is stored.
                        .CommandText = "SELECT * FROM TTEC_HARMONISE_SYSTEM_CODE_TEMP WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"
                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                    End With
                    ' As in the SQL Server branch, Fill runs on an already opened connection, so
                    ' the connection is closed explicitly on the next line.
                    cmdAdpStaging.Fill(ds)
                    cnnStaging.Close()
                    cmdAdpStaging.Dispose()
                    cmdStaging.Dispose()
                Catch ex As Exception
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
                    cnnStaging.Dispose()
                    cmdAdpStaging.Dispose()
                    cmdStaging.Dispose()
                    ' This returns False just as the SQL Server branch does, again before any row
                    ' is touched.
                    Return bln
                End Try

        End Select

        ' When the read returns no rows, nothing is applied and the progress bar is never stepped.
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then

            ' li is declared here and reused as the For counter. It indexes ds.Tables(0).Rows for
            ' every read in the loop body, including the ReferenceID and OperationCode that the
            ' staging delete uses.
            Dim li As Integer = 0
            ' Rows are visited in the order the SELECT returned them, which is EffectiveDate
            ' order. The loop deletes only from the database, never from ds, so Rows.Count and
            ' each row index stay fixed for the whole pass.
            For li = 0 To ds.Tables(0).Rows.Count - 1

                Dim objHS As New TradEConnectUC.HarmoniseSystemCode
                ' The manager is fetched on every pass, and its Item lookup below is keyed by the
                ' trimmed Inhouse_Short_Code, not by ReferenceID.
                Dim iHSMgr As HarmoniseSystemCodeMgr = HarmoniseSystemCodeMgr.GetInstance()

                ' Convert.ToString turns DBNull into an empty string, so a null code is looked up
                ' as "".
                Dim strRefId As String = Trim(Convert.ToString(ds.Tables(0).Rows(li)("Inhouse_Short_Code")))

                ' VB Trim removes spaces only, so a CR, LF or tab anywhere in the code, leading or
                ' trailing included, sends the row to this empty branch. Such rows are neither
                ' applied nor removed from staging, and the progress bar is not stepped for them,
                ' so they are read again on every run.
                If strRefId.Contains(vbCr) Or _
                   strRefId.Contains(vbLf) Or _
                   strRefId.Contains(vbTab) Then

                Else

                    ' A Nothing result is treated as "not stored yet". DirectCast throws if Item
                    ' returns an object of another type.
                    objHS = DirectCast(iHSMgr.Item(strRefId), TradEConnectUC.HarmoniseSystemCode)

                    ' LoadRecord runs before the merge because the merge paths keep whatever objHS
                    ' already holds for every blank text column and null rate. A record found here
                    ' is merged into, never replaced wholesale.
                    If objHS IsNot Nothing Then objHS.LoadRecord()

                    ' Operation codes are matched exactly against "ADD", "UPD" and "DEL". Any
                    ' other value applies nothing but still falls through to NextRecord, which
                    ' deletes the staging row.
                    Dim strOperationCode As String = Trim(ds.Tables(0).Rows(li)("OperationCode").ToString)
                    Select Case strOperationCode
                        Case "ADD"
                            ' ADD splits on whether the lookup found a record. An existing record
                            ' is merged field by field and passed to Update, and a missing one is
                            ' built from scratch and passed to Save.
                            If objHS IsNot Nothing Then
                                ' An existing record whose trimmed InhouseShortCode differs from
                                ' the staging key is left untouched, yet the staging row is still
                                ' deleted at NextRecord.
                                If Trim(objHS.InhouseShortCode) = Trim(strRefId) Then
                                    ' VB's Trim turns Nothing into "", so a loaded record with no
                                    ' InhouseShortCode passes the test above only when the staging
                                    ' key is itself empty.
                                    With ds.Tables(0).Rows(li)
                                        ' Writing the trimmed key back normalises stored padding.
                                        ' Because the test above compares trimmed values, a stored
                                        ' " X1" and a staging "X1" match, and the record is
                                        ' rewritten with "X1".
                                        objHS.InhouseShortCode = Trim(strRefId)
                                        ' Len returns an Integer that Visual Basic treats as True
                                        ' when non-zero. HS_Code is the one merge column that is
                                        ' both tested and written trimmed, so a staged " 0101 " is
                                        ' stored as "0101", and a blank value keeps the stored HS
                                        ' code.
                                        If Len(Trim(Convert.ToString(.Item("HS_Code")))) Then
                                            objHS.HSCode = Trim(Convert.ToString(.Item("HS_Code")))
                                        Else
                                        End If
                                        ' For text columns, a trimmed value that is empty,
                                        ' including DBNull (Convert.ToString gives ""), leaves the
                                        ' stored value as it is. A non-blank value is written
                                        ' untrimmed, since only the test trims. For example, "
                                        ' ABC " is stored with its spaces, while "   " changes
                                        ' nothing.
                                        If Len(Convert.ToString(.Item("SITC_Code")).Trim()) Then
                                            objHS.SITCCode = Convert.ToString(.Item("SITC_Code"))
                                        End If
                                        ' Description_1 to Description_11 each run the blank test
                                        ' on their own, so one row can replace some descriptions
                                        ' and keep others. For example, a row with only
                                        ' Description_2 filled changes that description and leaves
                                        ' the other ten as loaded.
                                        If Len(Convert.ToString(.Item("Description_1")).Trim()) Then
                                            objHS.Description1 = Convert.ToString(.Item("Description_1"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("Description_2")).Trim()) Then
                                            objHS.Description2 = Convert.ToString(.Item("Description_2"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("Description_3")).Trim()) Then
                                            objHS.Description3 = Convert.ToString(.Item("Description_3"))
                                        Else

                                        End If
                                        If Len(Convert.ToString(.Item("Description_4")).Trim()) Then
                                            objHS.Description4 = Convert.ToString(.Item("Description_4"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("Description_5")).Trim()) Then
                                            objHS.Description5 = Convert.ToString(.Item("Description_5"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("Description_6")).Trim()) Then
                                            objHS.Description6 = Convert.ToString(.Item("Description_6"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("Description_7")).Trim()) Then
                                            objHS.Description7 = Convert.ToString(.Item("Description_7"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("Description_8")).Trim()) Then
                                            objHS.Description8 = Convert.ToString(.Item("Description_8"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("Description_9")).Trim()) Then
                                            objHS.Description9 = Convert.ToString(.Item("Description_9"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("Description_10")).Trim()) Then
                                            objHS.Description10 = Convert.ToString(.Item("Description_10"))
                                        Else

                                        End If
                                        If Len(Convert.ToString(.Item("Description_11")).Trim()) Then
                                            objHS.Description11 = Convert.ToString(.Item("Description_11"))
                                        End If

                                        ' HS_UOM and HS_Type are blank-tested too, so a staged
                                        ' unit of "   " keeps the stored unit rather than clearing
                                        ' it.
                                        If Len(Convert.ToString(.Item("HS_UOM")).Trim()) Then
                                            objHS.HSUOM = Convert.ToString(.Item("HS_UOM"))
                                        Else
                                        End If

                                        If Len(Convert.ToString(.Item("HS_Type")).Trim()) Then
                                            objHS.HSType = Convert.ToString(.Item("HS_Type"))
                                        Else
                                        End If
                                        ' Only the exact text "0" gives False. DBNull (read as
                                        ' ""), "N", "False" or a space all give True, so a column
                                        ' that converts to the text "False" sets the flag. The
                                        ' same rule holds for all eight indicator columns in all
                                        ' three paths.
                                        If Convert.ToString(.Item("Six_Digit_AHTN_Indicator")) = "0" Then
                                            objHS.SixDigitAHTNIndicator = False
                                        Else
                                            objHS.SixDigitAHTNIndicator = True
                                        End If
                                        ' Brand and Model bypass the blank test, so a blank or
                                        ' null value clears what was stored.
                                        objHS.Brand = Convert.ToString(.Item("Brand"))
                                        objHS.Model = Convert.ToString(.Item("Model"))
                                        ' Nothing is trimmed before the comparison, so " 0" and
                                        ' "00" both set the flag to True. Only a value whose
                                        ' string form is exactly "0", such as an integer 0, clears
                                        ' it.
                                        If Convert.ToString(.Item("Controlled_Indicator")) = "0" Then
                                            objHS.ControlledIndicator = False
                                        Else
                                            objHS.ControlledIndicator = True
                                        End If
                                        If Convert.ToString(.Item("Import_Indicator")) = "0" Then
                                            objHS.ImportIndicator = False
                                        Else
                                            objHS.ImportIndicator = True
                                        End If
                                        If Convert.ToString(.Item("Export_Indicator")) = "0" Then
                                            objHS.ExportIndicator = False
                                        Else
                                            objHS.ExportIndicator = True
                                        End If
                                        If Convert.ToString(.Item("Transhipment_Indicator")) = "0" Then
                                            objHS.TranshipmentIndicator = False
                                        Else
                                            objHS.TranshipmentIndicator = True
                                        End If
                                        ' The three duty-rate text columns are blank-tested, while
                                        ' the numeric rates below are tested for DBNull instead. A
                                        ' rate of zero therefore overwrites the stored rate, but
                                        ' an empty description does not overwrite the stored
                                        ' description.
                                        If Len(Convert.ToString(.Item("Duty_Rate_Description")).Trim()) Then
                                            objHS.DutyRateDescription = Convert.ToString(.Item("Duty_Rate_Description"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("Duty_Rate_UOM")).Trim()) Then
                                            objHS.DutyRateUOM = Convert.ToString(.Item("Duty_Rate_UOM"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("Duty_Rate_Type")).Trim()) Then
                                            objHS.DutyRateType = Convert.ToString(.Item("Duty_Rate_Type"))
                                        Else
                                        End If

                                        If Not IsDBNull(.Item("Duty_Rate_1_Full")) Then objHS.DutyRate1Full = Convert.ToDouble(.Item("Duty_Rate_1_Full"))
                                        If Not IsDBNull(.Item("Duty_Rate_2_Excise")) Then objHS.DutyRate2Excise = Convert.ToDouble(.Item("Duty_Rate_2_Excise"))
                                        If Not IsDBNull(.Item("Duty_Rate_3")) Then objHS.DutyRate3 = Convert.ToDouble(.Item("Duty_Rate_3"))
                                        If Not IsDBNull(.Item("Other_Tax_Rate")) Then objHS.OtherTaxRate = Convert.ToDouble(.Item("Other_Tax_Rate"))
                                        ' A non-null 0 is written as 0, which is how a staged row
                                        ' can clear a preferential rate. DBNull is the only value
                                        ' that keeps the loaded one.
                                        If Not IsDBNull(.Item("Preferential_Rate")) Then objHS.PreferentialRate = Convert.ToDouble(.Item("Preferential_Rate"))

                                        ' The three PO indicators use the same exact "0" test and
                                        ' are set independently, so a single row can mark import,
                                        ' export and both at once.
                                        If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                            objHS.POImportIndicator = False
                                        Else
                                            objHS.POImportIndicator = True
                                        End If
                                        If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                            objHS.POExportIndicator = False
                                        Else
                                            objHS.POExportIndicator = True
                                        End If
                                        If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                            objHS.POBothIndicator = False
                                        Else
                                            objHS.POBothIndicator = True
                                        End If
                                        ' PO_Description and the three CA descriptions are
                                        ' blank-tested like the other text columns, so a staged
                                        ' row can replace them but never clear them.
                                        If Len(Convert.ToString(.Item("PO_Description")).Trim()) Then
                                            objHS.PODescription = Convert.ToString(.Item("PO_Description"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("IM_CA_Description")).Trim()) Then
                                            objHS.ImportCADescription = Convert.ToString(.Item("IM_CA_Description"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("EX_CA_Description")).Trim()) Then
                                            objHS.ExportCADescription = Convert.ToString(.Item("EX_CA_Description"))
                                        Else
                                        End If
                                        If Len(Convert.ToString(.Item("TP_CA_Description")).Trim()) Then
                                            objHS.TranshipmentCADescription = Convert.ToString(.Item("TP_CA_Description"))
                                        Else
                                        End If
                                        ' ReleaseNumber is kept when blank, yet ReleaseDate below
                                        ' is always overwritten. A row with a blank ReleaseNumber
                                        ' and a new ReleaseDate therefore pairs the old number
                                        ' with the new date.
                                        If Len(Convert.ToString(.Item("ReleaseNumber")).Trim()) Then
                                            objHS.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                        Else

                                        End If
                                        ' Both Date.MinValue and CalnoRixConstant.MinDate are
                                        ' stored as CalnoRixConstant.MinDate, so the store sees a
                                        ' single no-date value. Unlike the blank-tested text
                                        ' columns, dates are always overwritten. The late-bound
                                        ' Object comparison and the Integer-as-Boolean tests above
                                        ' rely on Option Strict Off.
                                        If IsDBNull(.Item("ReleaseDate")) OrElse .Item("ReleaseDate") = Date.MinValue OrElse .Item("ReleaseDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                            ' A null, Date.MinValue or MinDate release date all
                                            ' collapse to MinDate here. For example, a DBNull
                                            ' release date writes MinDate over any date the record
                                            ' had.
                                            objHS.ReleaseDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                        Else
                                            ' Convert.ToDateTime returns a DateTime column value
                                            ' unchanged, while a text column value would be parsed
                                            ' under the current culture.
                                            objHS.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                        End If

                                        ' PreviousReleaseNumber and ReferenceID are always
                                        ' overwritten and trimmed, even when blank, unlike the
                                        ' blank-tested text columns above.
                                        objHS.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim()
                                        ' OrElse matters here. IsDBNull is tested first, and the
                                        ' Object comparisons with dates run only for non-null
                                        ' values, which keeps a DBNull from reaching them.
                                        If IsDBNull(.Item("PreviousReleaseDate")) OrElse .Item("PreviousReleaseDate") = Date.MinValue OrElse .Item("PreviousReleaseDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                            objHS.PreviousReleaseDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                        Else
                                            objHS.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                        End If
                                        ' ReferenceID is stored trimmed, which matches the trimmed
                                        ' ReferenceID that the staging delete uses for this same
                                        ' row.
                                        objHS.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim()
                                        ' EffectiveDate alone has no IsDBNull test. It cannot be
                                        ' null here, because the read's EffectiveDate <
                                        ' @EffectiveDate is never true for a NULL, so such rows
                                        ' never reach ds. Or evaluates both comparisons, which
                                        ' does not change the result for a non-null value.
                                        If .Item("EffectiveDate") = Date.MinValue Or .Item("EffectiveDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                            objHS.EffectiveDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                        Else
                                            ' Any other EffectiveDate is copied, so the record
                                            ' carries the effective date of the last staging row
                                            ' applied to it. With rows in EffectiveDate order,
                                            ' that is the latest one before mdteDateTo.
                                            objHS.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                        End If
                                        ' ExpiryDate gets the same null and MinValue folding as
                                        ' the release dates, so a staged row without an expiry
                                        ' writes MinDate over any expiry the record had.
                                        If IsDBNull(.Item("ExpiryDate")) OrElse .Item("ExpiryDate") = Date.MinValue OrElse .Item("ExpiryDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                            objHS.ExpiryDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                        Else
                                            ' This is the last field set before Update("HSOnly")
                                            ' below. Any field the merge never assigns keeps, in
                                            ' the object, the value LoadRecord gave it.
                                            objHS.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                        End If

                                    End With

                                    ' Update, Save, Delete and LoadRecord are not wrapped in a
                                    ' Try. A failure in any of them leaves the method by
                                    ' exception, not through the Return below, and the current
                                    ' staging row is not deleted.
                                    objHS.Update("HSOnly")

                                End If
                            Else
                                ' No record exists for this key, so every column is copied
                                ' unconditionally, except that a null rate is left unset. Nulls become empty strings, and the
                                ' blank-keeps-stored-value rule of the merge paths does not apply.
                                objHS = New TradEConnectUC.HarmoniseSystemCode
                                With ds.Tables(0).Rows(li)
                                    ' Only the key and HS_Code are trimmed on this path. The other
                                    ' text columns are copied with their padding, and DBNull
                                    ' becomes an empty string, so a null Description_1 is saved as
                                    ' "".
                                    objHS.InhouseShortCode = Trim(strRefId)
                                    objHS.HSCode = Trim(Convert.ToString(.Item("HS_Code")))
                                    ' SITC_Code and every description are copied as they come, so
                                    ' a staged " ABC " is saved with its spaces on this path too.
                                    objHS.SITCCode = Convert.ToString(.Item("SITC_Code"))
                                    objHS.Description1 = Convert.ToString(.Item("Description_1"))
                                    objHS.Description2 = Convert.ToString(.Item("Description_2"))
                                    objHS.Description3 = Convert.ToString(.Item("Description_3"))
                                    objHS.Description4 = Convert.ToString(.Item("Description_4"))
                                    objHS.Description5 = Convert.ToString(.Item("Description_5"))
                                    objHS.Description6 = Convert.ToString(.Item("Description_6"))
                                    objHS.Description7 = Convert.ToString(.Item("Description_7"))
                                    objHS.Description8 = Convert.ToString(.Item("Description_8"))
                                    objHS.Description9 = Convert.ToString(.Item("Description_9"))
                                    objHS.Description10 = Convert.ToString(.Item("Description_10"))
                                    objHS.Description11 = Convert.ToString(.Item("Description_11"))
                                    ' HS_UOM and HS_Type are copied even when blank, so a new
                                    ' record can start with an empty unit and type.
                                    objHS.HSUOM = Convert.ToString(.Item("HS_UOM"))
                                    objHS.HSType = Convert.ToString(.Item("HS_Type"))
                                    ' The indicators use the same exact "0" test as the merge
                                    ' paths, so a DBNull indicator gives True on a new record.
                                    If Convert.ToString(.Item("Six_Digit_AHTN_Indicator")) = "0" Then
                                        objHS.SixDigitAHTNIndicator = False
                                    Else
                                        objHS.SixDigitAHTNIndicator = True
                                    End If

                                    objHS.Brand = Convert.ToString(.Item("Brand"))
                                    objHS.Model = Convert.ToString(.Item("Model"))
                                    If Convert.ToString(.Item("Controlled_Indicator")) = "0" Then
                                        objHS.ControlledIndicator = False
                                    Else
                                        objHS.ControlledIndicator = True
                                    End If
                                    If Convert.ToString(.Item("Import_Indicator")) = "0" Then
                                        objHS.ImportIndicator = False
                                    Else
                                        objHS.ImportIndicator = True
                                    End If
                                    If Convert.ToString(.Item("Export_Indicator")) = "0" Then
                                        objHS.ExportIndicator = False
                                    Else
                                        objHS.ExportIndicator = True
                                    End If
                                    If Convert.ToString(.Item("Transhipment_Indicator")) = "0" Then
                                        objHS.TranshipmentIndicator = False
                                    Else
                                        objHS.TranshipmentIndicator = True
                                    End If

                                    ' Duty-rate descriptions are copied unconditionally here,
                                    ' while the numeric rates on the next lines keep their DBNull
                                    ' test.
                                    objHS.DutyRateDescription = Convert.ToString(.Item("Duty_Rate_Description"))
                                    objHS.DutyRateUOM = Convert.ToString(.Item("Duty_Rate_UOM"))
                                    objHS.DutyRateType = Convert.ToString(.Item("Duty_Rate_Type"))
                                    ' A DBNull rate is skipped, so the new record keeps whatever
                                    ' value a new HarmoniseSystemCode starts with for that rate.
                                    If Not IsDBNull(.Item("Duty_Rate_1_Full")) Then objHS.DutyRate1Full = Convert.ToDouble(.Item("Duty_Rate_1_Full"))
                                    If Not IsDBNull(.Item("Duty_Rate_2_Excise")) Then objHS.DutyRate2Excise = Convert.ToDouble(.Item("Duty_Rate_2_Excise"))
                                    If Not IsDBNull(.Item("Duty_Rate_3")) Then objHS.DutyRate3 = Convert.ToDouble(.Item("Duty_Rate_3"))
                                    If Not IsDBNull(.Item("Other_Tax_Rate")) Then objHS.OtherTaxRate = Convert.ToDouble(.Item("Other_Tax_Rate"))
                                    If Not IsDBNull(.Item("Preferential_Rate")) Then objHS.PreferentialRate = Convert.ToDouble(.Item("Preferential_Rate"))
                                    If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                        objHS.POImportIndicator = False
                                    Else
                                        objHS.POImportIndicator = True
                                    End If
                                    If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                        objHS.POExportIndicator = False
                                    Else
                                        objHS.POExportIndicator = True
                                    End If
                                    If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                        objHS.POBothIndicator = False
                                    Else
                                        objHS.POBothIndicator = True
                                    End If
                                    objHS.PODescription = Convert.ToString(.Item("PO_Description"))
                                    objHS.ImportCADescription = Convert.ToString(.Item("IM_CA_Description"))
                                    objHS.ExportCADescription = Convert.ToString(.Item("EX_CA_Description"))
                                    objHS.TranshipmentCADescription = Convert.ToString(.Item("TP_CA_Description"))
                                    ' ReleaseNumber is copied untrimmed, while
                                    ' PreviousReleaseNumber a few lines below is trimmed, the same
                                    ' split as in the merge paths.
                                    objHS.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                    If IsDBNull(.Item("ReleaseDate")) OrElse .Item("ReleaseDate") = Date.MinValue OrElse .Item("ReleaseDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                        objHS.ReleaseDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                    Else
                                        objHS.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                    End If
                                    objHS.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim()
                                    If IsDBNull(.Item("PreviousReleaseDate")) OrElse .Item("PreviousReleaseDate") = Date.MinValue OrElse .Item("PreviousReleaseDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                        objHS.PreviousReleaseDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                    Else
                                        objHS.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                    End If
                                    objHS.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim()
                                    ' As in the ADD merge, EffectiveDate needs no null test,
                                    ' because the read already excludes rows whose EffectiveDate
                                    ' is NULL.
                                    If .Item("EffectiveDate") = Date.MinValue Or .Item("EffectiveDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                        objHS.EffectiveDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                    Else
                                        objHS.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                    End If
                                    If IsDBNull(.Item("ExpiryDate")) OrElse .Item("ExpiryDate") = Date.MinValue OrElse .Item("ExpiryDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                        objHS.ExpiryDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                    Else
                                        objHS.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                    End If
                                End With
                                ' Save is called only for codes the lookup did not find. A second
                                ' ADD for the same code later in ds takes the merge path only if
                                ' its own lookup then returns the saved record.
                                objHS.Save()
                            End If

                        ' UPD never creates a record. A key not found applies nothing, and the
                        ' staging row is still deleted.
                        Case "UPD"
                            ' UPD relies on the lookup and LoadRecord done before the Select.
                            ' Unlike ADD, it does not compare the stored key with strRefId before
                            ' merging.
                            If objHS IsNot Nothing Then
                                ' UPD and DEL skip codes whose InhouseShortCode is Nothing; an
                                ' empty string is not Nothing and passes. The GoTo lands on the
                                ' same staging delete that follows the Select, so the row is
                                ' removed either way.
                                If objHS.InhouseShortCode Is Nothing Then GoTo NextRecord
                                ' The UPD merge follows the same rules as the ADD merge. Blank
                                ' text and null rates keep stored values. Brand, Model, the dates,
                                ' PreviousReleaseNumber and ReferenceID are always overwritten,
                                ' and indicators are False only for "0".
                                With ds.Tables(0).Rows(li)
                                    ' The key is rewritten trimmed, as in the ADD merge, so an
                                    ' update also normalises a stored padded key.
                                    objHS.InhouseShortCode = Trim(strRefId)
                                    ' HS_Code is again the only column here that is both
                                    ' blank-tested and written trimmed.
                                    If Len(Trim(Convert.ToString(.Item("HS_Code")))) Then
                                        objHS.HSCode = Trim(Convert.ToString(.Item("HS_Code")))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("SITC_Code")).Trim()) Then
                                        objHS.SITCCode = Convert.ToString(.Item("SITC_Code"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Description_1")).Trim()) Then
                                        objHS.Description1 = Convert.ToString(.Item("Description_1"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Description_2")).Trim()) Then
                                        objHS.Description2 = Convert.ToString(.Item("Description_2"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Description_3")).Trim()) Then
                                        objHS.Description3 = Convert.ToString(.Item("Description_3"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Description_4")).Trim()) Then
                                        objHS.Description4 = Convert.ToString(.Item("Description_4"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Description_5")).Trim()) Then
                                        objHS.Description5 = Convert.ToString(.Item("Description_5"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Description_6")).Trim()) Then
                                        objHS.Description6 = Convert.ToString(.Item("Description_6"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Description_7")).Trim()) Then
                                        objHS.Description7 = Convert.ToString(.Item("Description_7"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Description_8")).Trim()) Then
                                        objHS.Description8 = Convert.ToString(.Item("Description_8"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Description_9")).Trim()) Then
                                        objHS.Description9 = Convert.ToString(.Item("Description_9"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Description_10")).Trim()) Then
                                        objHS.Description10 = Convert.ToString(.Item("Description_10"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Description_11")).Trim()) Then
                                        objHS.Description11 = Convert.ToString(.Item("Description_11"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("HS_UOM")).Trim()) Then
                                        objHS.HSUOM = Convert.ToString(.Item("HS_UOM"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("HS_Type")).Trim()) Then
                                        objHS.HSType = Convert.ToString(.Item("HS_Type"))
                                    Else
                                    End If
                                    ' The exact "0" rule holds here too, so a staged UPD that
                                    ' leaves an indicator null turns that indicator on.
                                    If Convert.ToString(.Item("Six_Digit_AHTN_Indicator")) = "0" Then
                                        objHS.SixDigitAHTNIndicator = False
                                    Else
                                        objHS.SixDigitAHTNIndicator = True
                                    End If
                                    ' Brand and Model are overwritten here as well, so an update
                                    ' that omits them clears both.
                                    objHS.Brand = Convert.ToString(.Item("Brand"))
                                    objHS.Model = Convert.ToString(.Item("Model"))
                                    If Convert.ToString(.Item("Controlled_Indicator")) = "0" Then
                                        objHS.ControlledIndicator = False
                                    Else
                                        objHS.ControlledIndicator = True
                                    End If
                                    If Convert.ToString(.Item("Import_Indicator")) = "0" Then
                                        objHS.ImportIndicator = False
                                    Else
                                        objHS.ImportIndicator = True
                                    End If
                                    If Convert.ToString(.Item("Export_Indicator")) = "0" Then
                                        objHS.ExportIndicator = False
                                    Else
                                        objHS.ExportIndicator = True
                                    End If
                                    If Convert.ToString(.Item("Transhipment_Indicator")) = "0" Then
                                        objHS.TranshipmentIndicator = False
                                    Else
                                        objHS.TranshipmentIndicator = True
                                    End If
                                    If Len(Convert.ToString(.Item("Duty_Rate_Description")).Trim()) Then
                                        objHS.DutyRateDescription = Convert.ToString(.Item("Duty_Rate_Description"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Duty_Rate_UOM")).Trim()) Then
                                        objHS.DutyRateUOM = Convert.ToString(.Item("Duty_Rate_UOM"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("Duty_Rate_Type")).Trim()) Then
                                        objHS.DutyRateType = Convert.ToString(.Item("Duty_Rate_Type"))
                                    Else
                                    End If
                                    ' The rates use the DBNull test, so an update changes a rate
                                    ' only by sending a value, and a sent 0 replaces the old rate.
                                    If Not IsDBNull(.Item("Duty_Rate_1_Full")) Then objHS.DutyRate1Full = Convert.ToDouble(.Item("Duty_Rate_1_Full"))
                                    If Not IsDBNull(.Item("Duty_Rate_2_Excise")) Then objHS.DutyRate2Excise = Convert.ToDouble(.Item("Duty_Rate_2_Excise"))
                                    If Not IsDBNull(.Item("Duty_Rate_3")) Then objHS.DutyRate3 = Convert.ToDouble(.Item("Duty_Rate_3"))
                                    If Not IsDBNull(.Item("Other_Tax_Rate")) Then objHS.OtherTaxRate = Convert.ToDouble(.Item("Other_Tax_Rate"))
                                    If Not IsDBNull(.Item("Preferential_Rate")) Then objHS.PreferentialRate = Convert.ToDouble(.Item("Preferential_Rate"))
                                    If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                        objHS.POImportIndicator = False
                                    Else
                                        objHS.POImportIndicator = True
                                    End If
                                    If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                        objHS.POExportIndicator = False
                                    Else
                                        objHS.POExportIndicator = True
                                    End If
                                    If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                        objHS.POBothIndicator = False
                                    Else
                                        objHS.POBothIndicator = True
                                    End If
                                    If Len(Convert.ToString(.Item("PO_Description")).Trim()) Then
                                        objHS.PODescription = Convert.ToString(.Item("PO_Description"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("IM_CA_Description")).Trim()) Then
                                        objHS.ImportCADescription = Convert.ToString(.Item("IM_CA_Description"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("EX_CA_Description")).Trim()) Then
                                        objHS.ExportCADescription = Convert.ToString(.Item("EX_CA_Description"))
                                    Else
                                    End If
                                    If Len(Convert.ToString(.Item("TP_CA_Description")).Trim()) Then
                                        objHS.TranshipmentCADescription = Convert.ToString(.Item("TP_CA_Description"))
                                    Else
                                    End If
                                    ' As in the ADD merge, a blank ReleaseNumber keeps the stored
                                    ' one, while ReleaseDate below is always replaced.
                                    If Len(Convert.ToString(.Item("ReleaseNumber")).Trim()) Then
                                        objHS.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                    Else
                                    End If
                                    If IsDBNull(.Item("ReleaseDate")) OrElse .Item("ReleaseDate") = Date.MinValue OrElse .Item("ReleaseDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                        objHS.ReleaseDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                    Else
                                        objHS.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                    End If
                                    objHS.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim()
                                    If IsDBNull(.Item("PreviousReleaseDate")) OrElse .Item("PreviousReleaseDate") = Date.MinValue OrElse .Item("PreviousReleaseDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                        objHS.PreviousReleaseDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                    Else
                                        objHS.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                    End If
                                    objHS.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim()
                                    If .Item("EffectiveDate") = Date.MinValue Or .Item("EffectiveDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                        objHS.EffectiveDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                    Else
                                        objHS.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                    End If
                                    ' A staged update without an expiry writes MinDate over the
                                    ' stored expiry date.
                                    If IsDBNull(.Item("ExpiryDate")) OrElse .Item("ExpiryDate") = Date.MinValue OrElse .Item("ExpiryDate") = CalnoRix.Utilities.CalnoRixConstant.MinDate Then
                                        objHS.ExpiryDate = CalnoRix.Utilities.CalnoRixConstant.MinDate
                                    Else
                                        objHS.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                    End If
                                End With
                                ' UPD reaches Update("HSOnly") only when a record was found and
                                ' its key was not Nothing, and nothing is saved for missing codes.
                                objHS.Update("HSOnly")
                            End If

                        ' A DEL for a code not held locally does nothing except remove the staging
                        ' row.
                        Case "DEL"
                            ' DEL uses the record loaded before the Select, so LoadRecord has
                            ' already run even though the record is about to be deleted.
                            If objHS IsNot Nothing Then
                                If objHS.InhouseShortCode Is Nothing Then GoTo NextRecord
                                ' Delete acts on the loaded object. None of the row's other staged
                                ' columns are read on this path.
                                objHS.Delete()
                            End If
                    End Select

NextRecord:
                    ' The staging row is removed only after the change has been applied, and on
                    ' every path that reaches this label. That includes an unknown operation code,
                    ' a UPD or DEL for a code not held locally, and an ADD whose stored key does
                    ' not match. A failed delete is logged and the loop goes on, so that row is
                    ' read and applied again next run. The replay is tolerated because an ADD for
                    ' an existing code merges into it and a DEL for a missing code does nothing.
                    Select Case strDatabaseType
                        ' Each staging delete builds a fresh connection and command, so a run
                        ' opens one connection for the read plus one for every row that reaches
                        ' NextRecord.
                        Case "SQLEXPRESS"
                            ' The connection string is read again for every row rather than reused
                            ' from the read above.
                            Dim strConn As String = CalnoRix.Utilities.CalnoRixRegReader.getConnString(strDatabaseType, "")
                            Dim cnnStaging As New SqlConnection(strConn)
                            Dim cmdStaging As New SqlCommand()

                            ' Unlike a failed read, a failure here does not return. bln is
                            ' untouched, so the method can still end with True.
                            Try
                                cnnStaging.Open()
                                With cmdStaging
                                    .Connection = cnnStaging
                                    .CommandTimeout = 120
                                    ' The match is on ReferenceID, OperationCode and the same
                                    ' EffectiveDate cut-off as the read, not on Inhouse_Short_Code.
                                    ' One call therefore removes every staging row sharing that
                                    ' pair that is dated before mdteDateTo; later rows stay.
                                    ' Duplicates already in ds are still applied from memory, and
                                    ' their own delete then affects zero rows.
                                    .CommandText = "DELETE FROM TTEC_HARMONISE_SYSTEM_CODE_TEMP WHERE ReferenceID = @ReferenceID AND OperationCode = @OperationCode AND EffectiveDate < @EffectiveDate"
                                    ' A DBNull ReferenceID becomes "" here and matches only
                                    ' staging rows whose ReferenceID is an empty string, not NULL
                                    ' ones, since = NULL is never true. Such a row survives and is
                                    ' applied again on every run.
                                    .Parameters.AddWithValue("@ReferenceID", Trim(Convert.ToString(ds.Tables(0).Rows(li)("ReferenceID"))))
                                    ' OperationCode is read from the row again and trimmed, giving
                                    ' the same value the Select above matched on.
                                    .Parameters.AddWithValue("@OperationCode", Trim(Convert.ToString(ds.Tables(0).Rows(li)("OperationCode"))))
                                    ' The same cut-off as the read is used. A row with the same
                                    ' ReferenceID and OperationCode staged after the read, but
                                    ' still dated before mdteDateTo, is therefore deleted without
                                    ' having been applied.
                                    .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                                    ' The affected-row count is ignored, so a delete that matches
                                    ' nothing is not treated as an error.
                                    .ExecuteNonQuery()
                                End With
                                cnnStaging.Close()
                                cmdStaging.Dispose()
                            Catch ex As Exception
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
                                cnnStaging.Dispose()
                                cmdStaging.Dispose()
                            End Try

                        ' The same delete runs against SQLite, with a new connection for each row
                        ' and the same log-and-continue handling on failure.
                        Case "SQLite"
                            Dim strConn As String = CalnoRix.Utilities.CalnoRixRegReader.getConnString(strDatabaseType, "")
                            Dim cnnStaging As New SQLiteConnection(strConn)
                            Dim cmdStaging As New SQLiteCommand()
                            Try
                                cnnStaging.Open()
                                With cmdStaging
                                    .Connection = cnnStaging
                                    .CommandTimeout = 120
                                    .CommandText = "DELETE FROM TTEC_HARMONISE_SYSTEM_CODE_TEMP WHERE ReferenceID = @ReferenceID AND OperationCode = @OperationCode AND EffectiveDate < @EffectiveDate"
                                    ' Both parameters are trimmed. SQL Server's = ignores trailing
                                    ' spaces, but SQLite compares text exactly, so in SQLite a
                                    ' staging value stored with trailing spaces is not matched.
                                    ' That row stays behind and is applied again next run. Leading
                                    ' spaces defeat the match on both engines.
                                    .Parameters.AddWithValue("@ReferenceID", Trim(Convert.ToString(ds.Tables(0).Rows(li)("ReferenceID"))))
                                    .Parameters.AddWithValue("@OperationCode", Trim(Convert.ToString(ds.Tables(0).Rows(li)("OperationCode"))))
                                    .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                                    ' As on SQL Server, the count of deleted rows is not checked.
                                    .ExecuteNonQuery()
                                End With
                                cnnStaging.Close()
                                cmdStaging.Dispose()
                            Catch ex As Exception
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(ex)
                                cnnStaging.Dispose()
                                cmdStaging.Dispose()
                            End Try

                    End Select
                    ' The bar is stepped once for every row that reached NextRecord, whether or
                    ' not anything was applied. Rows skipped for control characters are not
                    ' counted, so the bar makes fewer than Rows.Count steps when any are skipped.
                    Me.TradeEProgressBar.PerformStep()

                End If
            Next
        End If

        ' This is reached after the loop, after an empty read and after an unrecognised database
        ' type. True therefore means no read failure occurred, not that any row was applied or
        ' removed.
        bln = True
        Return bln
    End Function

End Class
