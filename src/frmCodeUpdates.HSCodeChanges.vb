' Applies a batch of harmonised system code changes, held as rows of the first table of a DataSet,
' to stored HarmoniseSystemCode records through the HarmoniseSystemCodeMgr lookup. Each row is
' read in order and looked up by its trimmed Inhouse_Short_Code. It is then dispatched on its
' OperationCode: ADD creates or replaces a record and saves it, UPD overwrites a loaded record
' field by field and updates it, and DEL deletes it. The first exception stops the batch, and
' nothing applied for earlier rows is rolled back. The Boolean result only tells whether the loop
' finished without an exception.
Imports CalnoRix.Utilities

Partial Public Class frmCodeUpdates
    Inherits Form


#Region "Perform Update"

    ''' <summary>
    ''' Returns True when every row has been visited without an exception, including when the
    ''' DataSet has no tables or the first table has no rows. Returns False after logging the first
    ''' exception. Only table 0 is read, and every column named below must exist in it, because
    ''' asking a DataRow for a missing column name throws and ends the run as a failure.
    ''' </summary>
    Private Function PerformUpdateHSCode(ByVal ds As DataSet) As Boolean

        Try
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim index As Integer = 0
                    ' Rows are applied one at a time in table order, and each row does its own
                    ' lookup and its own save, update or delete before the next row is read.
                    For index = 0 To ds.Tables(0).Rows.Count - 1
                        Dim hsc As New TradEConnectUC.HarmoniseSystemCode

                        ' The manager is fetched for each row and is used only for the lookup by
                        ' short code below.
                        Dim hscm As TradEConnectUC.HarmoniseSystemCodeMgr = TradEConnectUC.HarmoniseSystemCodeMgr.GetInstance
                        Dim oldHsc As TradEConnectUC.HarmoniseSystemCode = Nothing

                        ' A row is skipped, whatever its operation, unless both the short code and
                        ' the HS code are non-blank after trimming. A DBNull cell converts to an
                        ' empty string here and so counts as blank, which means even a DEL row
                        ' needs an HS_Code value to take effect.
                        If Len(Convert.ToString(ds.Tables(0).Rows(index).Item("Inhouse_Short_Code")).Trim) <> 0 AndAlso Len(Convert.ToString(ds.Tables(0).Rows(index).Item("HS_Code")).Trim) <> 0 Then
                            ' The lookup key is the trimmed short code, so a cell holding ' AB12 '
                            ' finds the record keyed 'AB12'. A Nothing result means no record is
                            ' known for that code, and the ADD, UPD and DEL branches each handle
                            ' that case differently below.
                            hsc = hscm.Item(Convert.ToString(ds.Tables(0).Rows(index).Item("Inhouse_Short_Code")).Trim)
                            If hsc IsNot Nothing Then
                                ' The stored values are loaded first because UPD keeps them
                                ' wherever an input cell is blank, and ADD's replace test reads
                                ' the loaded short code.
                                hsc.LoadRecord()
                            End If
                            ' The operation code is trimmed but compared case-sensitively with
                            ' ADD, UPD and DEL. Any other value, including a blank or a lowercase
                            ' 'add', leaves the row with no effect.
                            Dim value_ As String = Trim(ds.Tables(0).Rows(index)("OperationCode").ToString)

                            If value_ = "ADD" Then
                                If hsc IsNot Nothing Then
                                    ' The loaded short code is compared with the trimmed cell
                                    ' value. On a match, the loaded record is set aside for
                                    ' deletion and a fresh object takes its place, so the ADD
                                    ' writes a complete new record instead of merging into the old
                                    ' one. If the two differ, the loaded object itself is filled
                                    ' and saved.
                                    If hsc.InhouseShortCode = Convert.ToString(ds.Tables(0).Rows(index).Item("Inhouse_Short_Code")).Trim Then
                                        oldHsc = hsc
                                        hsc = New TradEConnectUC.HarmoniseSystemCode
                                    End If
                                Else
                                    ' With no existing record, a new object is created for the
                                    ' fields below to fill.
                                    hsc = New TradEConnectUC.HarmoniseSystemCode
                                End If

                                With ds.Tables(0).Rows.Item(index)
                                    ' In ADD every field is taken from the row, blank or not, so
                                    ' an empty description cell clears that description. The short
                                    ' code is stored exactly as read, untrimmed, even though the
                                    ' lookup used the trimmed text.
                                    hsc.InhouseShortCode = Convert.ToString(.Item("Inhouse_Short_Code"))
                                    hsc.HSCode = Convert.ToString(.Item("HS_Code"))
                                    hsc.SITCCode = Convert.ToString(.Item("SITC_Code"))
                                    hsc.Description1 = Convert.ToString(.Item("Description_1"))
                                    hsc.Description2 = Convert.ToString(.Item("Description_2"))
                                    hsc.Description3 = Convert.ToString(.Item("Description_3"))
                                    hsc.Description4 = Convert.ToString(.Item("Description_4"))
                                    hsc.Description5 = Convert.ToString(.Item("Description_5"))
                                    hsc.Description6 = Convert.ToString(.Item("Description_6"))
                                    hsc.Description7 = Convert.ToString(.Item("Description_7"))
                                    hsc.Description8 = Convert.ToString(.Item("Description_8"))
                                    hsc.Description9 = Convert.ToString(.Item("Description_9"))
                                    hsc.Description10 = Convert.ToString(.Item("Description_10"))
                                    hsc.Description11 = Convert.ToString(.Item("Description_11"))
                                    hsc.HSUOM = Convert.ToString(.Item("HS_UOM"))
                                    hsc.HSType = Convert.ToString(.Item("HS_Type"))

                                    ' Indicator cells are read as text, and only the exact string
                                    ' '0' means False. A '1', a 'Y', a blank cell or DBNull (which
                                    ' converts to an empty string) all give True. Every indicator
                                    ' in both branches follows this same rule.
                                    If Convert.ToString(.Item("Six_Digit_AHTN_Indicator")) = "0" Then
                                        hsc.SixDigitAHTNIndicator = False
                                    Else
                                        hsc.SixDigitAHTNIndicator = True
                                    End If

                                    hsc.Brand = Convert.ToString(.Item("Brand"))
                                    hsc.Model = Convert.ToString(.Item("Model"))

                                    If Convert.ToString(.Item("Controlled_Indicator")) = "0" Then
                                        hsc.ControlledIndicator = False
                                    Else
                                        hsc.ControlledIndicator = True
                                    End If

                                    If Convert.ToString(.Item("Import_Indicator")) = "0" Then
                                        hsc.ImportIndicator = False
                                    Else
                                        hsc.ImportIndicator = True
                                    End If

                                    If Convert.ToString(.Item("Export_Indicator")) = "0" Then
                                        hsc.ExportIndicator = False
                                    Else
                                        hsc.ExportIndicator = True
                                    End If

                                    If Convert.ToString(.Item("Transhipment_Indicator")) = "0" Then
                                        hsc.TranshipmentIndicator = False
                                    Else
                                        hsc.TranshipmentIndicator = True
                                    End If

                                    hsc.DutyRateDescription = Convert.ToString(.Item("Duty_Rate_Description"))
                                    hsc.DutyRateUOM = Convert.ToString(.Item("Duty_Rate_UOM"))
                                    hsc.DutyRateType = Convert.ToString(.Item("Duty_Rate_Type"))
                                    hsc.DutyRate1Full = Convert.ToDouble(.Item("Duty_Rate_1_Full"))
                                    hsc.DutyRate2Excise = Convert.ToDouble(.Item("Duty_Rate_2_Excise"))
                                    hsc.DutyRate3 = Convert.ToDouble(.Item("Duty_Rate_3"))
                                    hsc.OtherTaxRate = Convert.ToDouble(.Item("Other_Tax_Rate"))
                                    hsc.PreferentialRate = Convert.ToDouble(.Item("Preferential_Rate"))

                                    If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                        hsc.POImportIndicator = False
                                    Else
                                        hsc.POImportIndicator = True
                                    End If

                                    If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                        hsc.POExportIndicator = False
                                    Else
                                        hsc.POExportIndicator = True
                                    End If

                                    If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                        hsc.POBothIndicator = False
                                    Else
                                        hsc.POBothIndicator = True
                                    End If

                                    hsc.PODescription = Convert.ToString(.Item("PO_Description"))

                                    hsc.ImportCADescription = Convert.ToString(.Item("IM_CA_Description"))
                                    hsc.ExportCADescription = Convert.ToString(.Item("EX_CA_Description"))
                                    hsc.TranshipmentCADescription = Convert.ToString(.Item("TP_CA_Description"))
                                    ' The release number is copied as read, while the previous
                                    ' release number and reference ID below are trimmed first.
                                    hsc.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                    ' A null date, Date.MinValue and CalnoRixConstant.MinDate all
                                    ' end up stored as CalnoRixConstant.MinDate, so readers of
                                    ' these dates have a single empty value to test for. Any other
                                    ' value goes through Convert.ToDateTime. The previous release,
                                    ' effective and expiry dates repeat the same normalisation.
                                    If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = Date.MinValue Or .Item("ReleaseDate") = CalnoRixConstant.MinDate()) Then
                                        hsc.ReleaseDate = CalnoRixConstant.MinDate()
                                    Else
                                        hsc.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                    End If
                                    hsc.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                                    If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = Date.MinValue Or .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate()) Then
                                        hsc.PreviousReleaseDate = CalnoRixConstant.MinDate()
                                    Else
                                        hsc.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                    End If
                                    hsc.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim

                                    If IsDBNull(.Item("EffectiveDate")) OrElse (.Item("EffectiveDate") = Date.MinValue Or .Item("EffectiveDate") = CalnoRixConstant.MinDate()) Then
                                        hsc.EffectiveDate = CalnoRixConstant.MinDate()
                                    Else
                                        hsc.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                    End If

                                    If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = Date.MinValue Or .Item("ExpiryDate") = CalnoRixConstant.MinDate()) Then
                                        hsc.ExpiryDate = CalnoRixConstant.MinDate()
                                    Else
                                        hsc.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                    End If

                                End With

                                ' When a record was set aside above, it is deleted before the
                                ' replacement is saved, so the new record is written only after
                                ' the record with the same short code has been removed. If Save
                                ' then throws, that deletion has already happened, and the Catch
                                ' block ends the batch.
                                If oldHsc IsNot Nothing Then oldHsc.Delete()
                                hsc.Save()
                            ElseIf value_ = "UPD" Then
                                ' An UPD row for a code with no stored record does nothing; it is
                                ' not turned into an ADD.
                                If hsc IsNot Nothing Then
                                    ' A found record whose short code is still Nothing after
                                    ' LoadRecord is treated as absent, and the row is skipped.
                                    If hsc.InhouseShortCode Is Nothing Then
                                        Continue For
                                    Else

                                        With ds.Tables(0).Rows.Item(index)
                                            ' The short code is written back from the row,
                                            ' untrimmed, before the other fields.
                                            hsc.InhouseShortCode = Convert.ToString(.Item("Inhouse_Short_Code"))
                                            ' For text fields UPD is a partial update: a cell that
                                            ' is blank after trimming, or DBNull, leaves the
                                            ' loaded value in place. For example, a row with
                                            ' SITC_Code '  ' and Description_1 'Steel' keeps the
                                            ' stored SITC code and replaces only the first
                                            ' description. HS_Code itself is always non-blank here
                                            ' because of the check at the top of the loop.
                                            If Len(Convert.ToString(.Item("HS_Code")).Trim) <> 0 Then
                                                hsc.HSCode = Convert.ToString(.Item("HS_Code"))
                                            End If
                                            If Len(Convert.ToString(.Item("SITC_Code")).Trim) <> 0 Then
                                                hsc.SITCCode = Convert.ToString(.Item("SITC_Code"))
                                            End If
                                            If Len(Convert.ToString(.Item("Description_1")).Trim) <> 0 Then
                                                hsc.Description1 = Convert.ToString(.Item("Description_1"))
                                            End If
                                            If Len(Convert.ToString(.Item("Description_2")).Trim) <> 0 Then
                                                hsc.Description2 = Convert.ToString(.Item("Description_2"))
                                            End If
                                            If Len(Convert.ToString(.Item("Description_3")).Trim) <> 0 Then
                                                hsc.Description3 = Convert.ToString(.Item("Description_3"))
                                            End If
                                            If Len(Convert.ToString(.Item("Description_4")).Trim) <> 0 Then
                                                hsc.Description4 = Convert.ToString(.Item("Description_4"))
                                            End If
                                            If Len(Convert.ToString(.Item("Description_5")).Trim) <> 0 Then
                                                hsc.Description5 = Convert.ToString(.Item("Description_5"))
                                            End If
                                            If Len(Convert.ToString(.Item("Description_6")).Trim) <> 0 Then
                                                hsc.Description6 = Convert.ToString(.Item("Description_6"))
                                            End If
                                            If Len(Convert.ToString(.Item("Description_7")).Trim) <> 0 Then
                                                hsc.Description7 = Convert.ToString(.Item("Description_7"))
                                            End If
                                            If Len(Convert.ToString(.Item("Description_8")).Trim) <> 0 Then
                                                hsc.Description8 = Convert.ToString(.Item("Description_8"))
                                            End If
                                            If Len(Convert.ToString(.Item("Description_9")).Trim) <> 0 Then
                                                hsc.Description9 = Convert.ToString(.Item("Description_9"))
                                            End If
                                            If Len(Convert.ToString(.Item("Description_10")).Trim) <> 0 Then
                                                hsc.Description10 = Convert.ToString(.Item("Description_10"))
                                            End If
                                            If Len(Convert.ToString(.Item("Description_11")).Trim) <> 0 Then
                                                hsc.Description11 = Convert.ToString(.Item("Description_11"))
                                            End If
                                            If Len(Convert.ToString(.Item("HS_UOM")).Trim) <> 0 Then
                                                hsc.HSUOM = Convert.ToString(.Item("HS_UOM"))
                                            End If
                                            If Len(Convert.ToString(.Item("HS_Type")).Trim) <> 0 Then
                                                hsc.HSType = Convert.ToString(.Item("HS_Type"))
                                            End If

                                            ' Indicators are not partial. They are always
                                            ' overwritten, so a blank indicator cell in an UPD row
                                            ' sets the flag to True rather than keeping its stored
                                            ' value.
                                            If Convert.ToString(.Item("Six_Digit_AHTN_Indicator")) = "0" Then
                                                hsc.SixDigitAHTNIndicator = False
                                            Else
                                                hsc.SixDigitAHTNIndicator = True
                                            End If

                                            ' Brand and Model are copied with no blank check, so a
                                            ' blank cell clears the stored brand or model even in
                                            ' UPD.
                                            hsc.Brand = Convert.ToString(.Item("Brand"))
                                            hsc.Model = Convert.ToString(.Item("Model"))

                                            If Convert.ToString(.Item("Controlled_Indicator")) = "0" Then
                                                hsc.ControlledIndicator = False
                                            Else
                                                hsc.ControlledIndicator = True
                                            End If

                                            If Convert.ToString(.Item("Import_Indicator")) = "0" Then
                                                hsc.ImportIndicator = False
                                            Else
                                                hsc.ImportIndicator = True
                                            End If

                                            If Convert.ToString(.Item("Export_Indicator")) = "0" Then
                                                hsc.ExportIndicator = False
                                            Else
                                                hsc.ExportIndicator = True
                                            End If

                                            If Convert.ToString(.Item("Transhipment_Indicator")) = "0" Then
                                                hsc.TranshipmentIndicator = False
                                            Else
                                                hsc.TranshipmentIndicator = True
                                            End If

                                            ' The duty rate description, UOM and type follow the
                                            ' same blank-keeps-stored rule as the other text
                                            ' fields.
                                            If Len(Convert.ToString(.Item("Duty_Rate_Description")).Trim) <> 0 Then
                                                hsc.DutyRateDescription = Convert.ToString(.Item("Duty_Rate_Description"))
                                            End If
                                            If Len(Convert.ToString(.Item("Duty_Rate_UOM")).Trim) <> 0 Then
                                                hsc.DutyRateUOM = Convert.ToString(.Item("Duty_Rate_UOM"))
                                            End If
                                            If Len(Convert.ToString(.Item("Duty_Rate_Type")).Trim) <> 0 Then
                                                hsc.DutyRateType = Convert.ToString(.Item("Duty_Rate_Type"))
                                            End If
                                            ' A rate is kept when its cell is DBNull and replaced
                                            ' otherwise, so a cell holding 0 does overwrite the
                                            ' stored rate with 0.
                                            If Not IsDBNull(.Item("Duty_Rate_1_Full")) Then
                                                hsc.DutyRate1Full = Convert.ToDouble(.Item("Duty_Rate_1_Full"))
                                            End If
                                            If Not IsDBNull(.Item("Duty_Rate_2_Excise")) Then
                                                hsc.DutyRate2Excise = Convert.ToDouble(.Item("Duty_Rate_2_Excise"))
                                            End If
                                            If Not IsDBNull(.Item("Duty_Rate_3")) Then
                                                hsc.DutyRate3 = Convert.ToDouble(.Item("Duty_Rate_3"))
                                            End If
                                            If Not IsDBNull(.Item("Other_Tax_Rate")) Then
                                                hsc.OtherTaxRate = Convert.ToDouble(.Item("Other_Tax_Rate"))
                                            End If
                                            If Not IsDBNull(.Item("Preferential_Rate")) Then
                                                hsc.PreferentialRate = Convert.ToDouble(.Item("Preferential_Rate"))
                                            End If

                                            ' The PO indicators are overwritten unconditionally,
                                            ' like the other indicators, with only '0' giving
                                            ' False.
                                            If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                                hsc.POImportIndicator = False
                                            Else
                                                hsc.POImportIndicator = True
                                            End If

                                            If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                                hsc.POExportIndicator = False
                                            Else
                                                hsc.POExportIndicator = True
                                            End If

                                            If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                                hsc.POBothIndicator = False
                                            Else
                                                hsc.POBothIndicator = True
                                            End If

                                            ' The PO description, the three CA descriptions and
                                            ' the release number keep their stored values when the
                                            ' cell is blank.
                                            If Len(Convert.ToString(.Item("PO_Description")).Trim) <> 0 Then
                                                hsc.PODescription = Convert.ToString(.Item("PO_Description"))
                                            End If
                                            If Len(Convert.ToString(.Item("IM_CA_Description")).Trim) <> 0 Then
                                                hsc.ImportCADescription = Convert.ToString(.Item("IM_CA_Description"))
                                            End If
                                            If Len(Convert.ToString(.Item("EX_CA_Description")).Trim) <> 0 Then
                                                hsc.ExportCADescription = Convert.ToString(.Item("EX_CA_Description"))
                                            End If
                                            If Len(Convert.ToString(.Item("TP_CA_Description")).Trim) <> 0 Then
                                                hsc.TranshipmentCADescription = Convert.ToString(.Item("TP_CA_Description"))
                                            End If
                                            If Len(Convert.ToString(.Item("ReleaseNumber")).Trim) <> 0 Then
                                                hsc.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                            End If
                                            ' Dates are always overwritten too: a null or minimum
                                            ' date resets the stored date to
                                            ' CalnoRixConstant.MinDate instead of keeping the
                                            ' loaded one.
                                            If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = Date.MinValue Or .Item("ReleaseDate") = CalnoRixConstant.MinDate()) Then
                                                hsc.ReleaseDate = CalnoRixConstant.MinDate()
                                            Else
                                                hsc.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                            End If
                                            ' The previous release number and reference ID are
                                            ' written unconditionally and trimmed, so a blank cell
                                            ' clears them.
                                            hsc.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                                            If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = Date.MinValue Or .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate()) Then
                                                hsc.PreviousReleaseDate = CalnoRixConstant.MinDate()
                                            Else
                                                hsc.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                            End If
                                            hsc.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim

                                            If IsDBNull(.Item("EffectiveDate")) OrElse (.Item("EffectiveDate") = Date.MinValue Or .Item("EffectiveDate") = CalnoRixConstant.MinDate()) Then
                                                hsc.EffectiveDate = CalnoRixConstant.MinDate()
                                            Else
                                                hsc.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                            End If
                                            If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = Date.MinValue Or .Item("ExpiryDate") = CalnoRixConstant.MinDate()) Then
                                                hsc.ExpiryDate = CalnoRixConstant.MinDate()
                                            Else
                                                hsc.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                            End If

                                        End With
                                        ' The changed record is written back with Update, passing
                                        ' 'HSOnly', instead of Save as in the ADD branch.
                                        hsc.Update("HSOnly")
                                    End If
                                End If
                            ElseIf value_ = "DEL" Then
                                ' DEL needs a found record that has a short code; otherwise the
                                ' row is skipped quietly, so deleting an unknown code is not an
                                ' error and does not change the result.
                                If hsc Is Nothing OrElse hsc.InhouseShortCode Is Nothing Then
                                    Continue For
                                End If
                                ' Deletion acts on the object loaded above. Apart from the lookup
                                ' by short code and the non-blank HS_Code check, no other cell of
                                ' the row affects it.
                                hsc.Delete()
                            End If
                        End If
                    Next
                End If


            End If
            ' This line is reached when the loop ends normally or when there is nothing to
            ' process. True says nothing about how many rows were applied or skipped.
            Return True
        Catch ex As Exception
            ' The exception is logged only for users in the Administrator role, goes to the error
            ' database for everyone, and is never rethrown. The rows after the failing one are not
            ' processed.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then CalnoRixExceptionEvent.LogNoPrompt(ex)
            ' The exception reaches the error database whatever the user's role, and the caller
            ' sees the failure only through the False result.
            TradEConnectDC.ErrorDatabase.LogException(ex)
            Return False
        End Try
    End Function

#End Region

End Class
