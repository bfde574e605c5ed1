' Applies a batch of code-table changes from a DataSet to country and international port records.
' Each row of the first table gives a code and an operation (ADD, UPD or DEL). The matching
' business object is fetched through its manager's GetInstance, loaded, filled from the row, and
' then saved, updated or deleted. The two methods take the same steps and differ only in the
' object type and the code and name columns they read. Each returns True when every row has been
' handled or there is nothing to do. Each returns False after logging the first exception, which
' stops the remaining rows.
Imports CalnoRix.Utilities
Imports TradEConnectUC

Partial Public Class frmCodeUpdates
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads only ds.Tables(0), so any further tables are ignored. Every column named below must
    ''' exist, because a missing column throws and sends control straight to the Catch.
    ''' </summary>
    Private Function PerformUpdateCountryCode(ByVal ds As DataSet) As Boolean
        Try
            ' With no tables, or an empty first table, the loop is skipped and the method still
            ' returns True, so an empty batch counts as success.
            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                Dim i As Integer = 0
                For i = 0 To ds.Tables(0).Rows.Count - 1
                    Dim oDobject As New TradEConnectUC.Country
                    ' The manager is fetched through GetInstance on every row, and the lookup
                    ' below goes through it.
                    Dim oMgr As TradEConnectUC.CountryMgr = TradEConnectUC.CountryMgr.GetInstance()

                    ' Rows whose trimmed Country_Code is empty are skipped without error, whatever
                    ' their operation. This includes DBNull, which Convert.ToString turns into an
                    ' empty string.
                    If Len(Convert.ToString(ds.Tables(0).Rows(i).Item("Country_Code")).Trim) <> 0 Then
                        ' The lookup uses the trimmed code. A Nothing result means no existing
                        ' record and decides the branch taken in each operation below.
                        oDobject = oMgr.Item(Convert.ToString(ds.Tables(0).Rows(i).Item("Country_Code")).Trim)

                        If oDobject IsNot Nothing Then
                            ' LoadRecord fills the found object before it is compared or changed,
                            ' which is what lets UPD keep stored values for fields the row leaves
                            ' blank.
                            oDobject.LoadRecord()
                        End If

                        ' Any operation code other than ADD, UPD or DEL matches no Case, so the
                        ' row is ignored.
                        Select Case Trim(ds.Tables(0).Rows(i).Item("OperationCode").ToString)
                            Case "ADD"
                                ' ADD works as insert-or-replace. When a record with the same code
                                ' already exists, it is held here and a fresh object is built from
                                ' the row instead of editing the stored one.
                                Dim oDobjectOld As TradEConnectUC.Country = Nothing
                                If oDobject IsNot Nothing Then

                                    ' Example: a row code of " DE " trims to "DE". If the found
                                    ' record's CountryCode is "DE", that record becomes the old
                                    ' one to delete. If the codes do not match, the found object
                                    ' itself is overwritten below and saved.
                                    If oDobject.CountryCode = Convert.ToString(ds.Tables(0).Rows(i).Item("Country_Code")).Trim Then
                                        oDobjectOld = oDobject
                                        oDobject = New TradEConnectUC.Country

                                    End If
                                Else
                                    oDobject = New TradEConnectUC.Country

                                End If

                                ' ADD copies every field from the row, even blank ones. UPD, by
                                ' contrast, keeps the stored name and description when the row's
                                ' values are blank.
                                With ds.Tables(0).Rows(i)
                                    oDobject.CountryCode = Convert.ToString(.Item("Country_Code")).Trim
                                    oDobject.CountryName = Convert.ToString(.Item("Country_Name")).Trim

                                    ' Only the exact string "0" clears an indicator. "1", an empty
                                    ' string from DBNull, or " 0" with a leading space all set it
                                    ' to True.
                                    If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                        oDobject.POImportIndicator = False
                                    Else
                                        oDobject.POImportIndicator = True
                                    End If

                                    If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                        oDobject.POExportIndicator = False
                                    Else
                                        oDobject.POExportIndicator = True
                                    End If

                                    If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                        oDobject.POBothIndicator = False
                                    Else
                                        oDobject.POBothIndicator = True
                                    End If

                                    oDobject.PODescription = Convert.ToString(.Item("PO_Description")).Trim

                                    ' ReleaseNumber is the one text field copied without Trim, so
                                    ' any surrounding spaces in the row are kept.
                                    oDobject.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))

                                    ' Both DateTime.MinValue and CalnoRixConstant.MinDate mean "no
                                    ' date" and are stored as CalnoRixConstant.MinDate, so later
                                    ' code only has to test for that one sentinel.
                                    If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = DateTime.MinValue Or .Item("ReleaseDate") = CalnoRixConstant.MinDate) Then

                                        oDobject.ReleaseDate = CalnoRixConstant.MinDate
                                    Else

                                        ' A value that cannot be read as a date throws here, and
                                        ' the rest of the batch is abandoned in the Catch.
                                        oDobject.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                    End If

                                    oDobject.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim

                                    If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = DateTime.MinValue Or .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate) Then

                                        oDobject.PreviousReleaseDate = CalnoRixConstant.MinDate
                                    Else

                                        oDobject.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                    End If

                                    oDobject.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim

                                    If IsDBNull(.Item("EffectiveDate")) OrElse (.Item("EffectiveDate") = DateTime.MinValue Or .Item("EffectiveDate") = CalnoRixConstant.MinDate) Then

                                        oDobject.EffectiveDate = CalnoRixConstant.MinDate
                                    Else

                                        oDobject.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                    End If

                                    If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = DateTime.MinValue Or .Item("ExpiryDate") = CalnoRixConstant.MinDate) Then

                                        oDobject.ExpiryDate = CalnoRixConstant.MinDate
                                    Else

                                        oDobject.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                    End If

                                End With

                                ' The old record is deleted before the replacement is saved, so
                                ' the two are never persisted side by side under one code. If
                                ' Delete throws, Save is never called.
                                If oDobjectOld IsNot Nothing Then
                                    oDobjectOld.Delete()
                                End If
                                oDobject.Save()

                            ' UPD changes only a record the lookup found. An unknown code is
                            ' skipped silently rather than created.
                            Case "UPD"

                                If oDobject IsNot Nothing Then
                                    ' A found object whose CountryCode is Nothing is treated as no
                                    ' record, and Continue For moves on to the next row.
                                    If oDobject.CountryCode Is Nothing Then
                                        Continue For
                                    End If
                                    With ds.Tables(0).Rows(i)
                                        ' The code is rewritten with the same trimmed value used
                                        ' as the lookup key, so the record keeps its code.
                                        oDobject.CountryCode = Convert.ToString(.Item("Country_Code")).Trim

                                        ' A blank name keeps the stored one. For example, a
                                        ' Country_Name of "  " trims to empty and CountryName
                                        ' stays as loaded.
                                        If Len(Convert.ToString(.Item("Country_Name")).Trim) <> 0 Then
                                            oDobject.CountryName = Convert.ToString(.Item("Country_Name")).Trim
                                        End If

                                        ' Unlike name and description, the indicators, release
                                        ' fields, reference ID and dates are always overwritten. A
                                        ' blank text value therefore replaces the stored one, and
                                        ' a blank date becomes CalnoRixConstant.MinDate.
                                        If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                            oDobject.POImportIndicator = False
                                        Else
                                            oDobject.POImportIndicator = True
                                        End If

                                        If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                            oDobject.POExportIndicator = False
                                        Else
                                            oDobject.POExportIndicator = True
                                        End If

                                        If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                            oDobject.POBothIndicator = False
                                        Else
                                            oDobject.POBothIndicator = True
                                        End If

                                        If Len(Convert.ToString(.Item("PO_Description")).Trim) <> 0 Then
                                            oDobject.PODescription = Convert.ToString(.Item("PO_Description")).Trim
                                        End If

                                        oDobject.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))

                                        If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = DateTime.MinValue Or .Item("ReleaseDate") = CalnoRixConstant.MinDate) Then

                                            oDobject.ReleaseDate = CalnoRixConstant.MinDate
                                        Else

                                            oDobject.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                        End If


                                        oDobject.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim

                                        If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = DateTime.MinValue Or .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate) Then

                                            oDobject.PreviousReleaseDate = CalnoRixConstant.MinDate
                                        Else

                                            oDobject.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                        End If

                                        oDobject.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim

                                        If IsDBNull(.Item("EffectiveDate")) OrElse (.Item("EffectiveDate") = DateTime.MinValue Or .Item("EffectiveDate") = CalnoRixConstant.MinDate) Then

                                            oDobject.EffectiveDate = CalnoRixConstant.MinDate
                                        Else

                                            oDobject.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                        End If

                                        If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = DateTime.MinValue Or .Item("ExpiryDate") = CalnoRixConstant.MinDate) Then

                                            oDobject.ExpiryDate = CalnoRixConstant.MinDate
                                        Else

                                            oDobject.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                        End If

                                    End With
                                    ' Existing records go through Update, while the ADD branch
                                    ' uses Save.
                                    oDobject.Update()
                                End If
                            ' DEL also needs a found record. Deleting a code the manager does not
                            ' return does nothing.
                            Case "DEL"

                                If oDobject IsNot Nothing Then
                                    ' As in UPD, a found object with a Nothing CountryCode counts
                                    ' as absent, and the row is skipped.
                                    If oDobject.CountryCode Is Nothing Then
                                        Continue For
                                    End If
                                    oDobject.Delete()
                                End If
                        End Select

                    End If

                Next

            End If

            ' This return is reached only when every row has finished without an exception.
            Return True
        Catch ex As Exception
            ' Exceptions end processing of the rest of the batch and are not rethrown. They are
            ' logged only when the Windows user is in the Administrators role; every failure goes
            ' to the error database.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then

                Call CalnoRixExceptionEvent.LogNoPrompt(ex)

            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
        ' False means a row threw. Records already saved, updated or deleted for earlier rows are
        ' not rolled back by this method.
        Return False

    End Function


    ''' <summary>
    ''' Takes the same steps as PerformUpdateCountryCode, but for InternationalPort records. It is
    ''' keyed by Port_Code, uses Port_Name as the name, and reads the other columns under the same
    ''' names.
    ''' </summary>
    Private Function PerformUpdateInternationalPort(ByVal ds As DataSet) As Boolean
        Try
            ' An empty first table or a DataSet without tables still returns True.
            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                Dim i As Integer = 0
                For i = 0 To ds.Tables(0).Rows.Count - 1
                    Dim oMgr As TradEConnectUC.InternationalPortMgr = TradEConnectUC.InternationalPortMgr.GetInstance()

                    ' Rows with a blank or DBNull Port_Code are skipped, whatever their operation.
                    If Len(Convert.ToString(ds.Tables(0).Rows(i).Item("Port_Code")).Trim) <> 0 Then
                        Dim oDobjectPort As New TradEConnectUC.InternationalPort
                        ' The trimmed Port_Code is the lookup key. A Nothing result means no
                        ' stored port, which changes the meaning of each operation below.
                        oDobjectPort = oMgr.Item(Convert.ToString(ds.Tables(0).Rows(i).Item("Port_Code")).Trim)

                        If oDobjectPort IsNot Nothing Then
                            ' The found port is loaded first, so UPD can keep its stored name and
                            ' description when the row leaves them blank.
                            oDobjectPort.LoadRecord()
                        End If

                        ' Rows whose operation is not ADD, UPD or DEL fall through the Select
                        ' unchanged.
                        Select Case Trim(ds.Tables(0).Rows(i).Item("OperationCode").ToString)
                            Case "ADD"
                                ' When the code already exists, ADD replaces the record: the
                                ' stored port is kept here for deletion, and a new object takes
                                ' the row's values.
                                Dim oDobjectPortOld As TradEConnectUC.InternationalPort = Nothing
                                If oDobjectPort IsNot Nothing Then

                                    ' Example: a row code of " ABC " trims to "ABC". If the found
                                    ' port's PortCode is "ABC", it is replaced. If the codes
                                    ' differ, the found port itself is filled from the row and
                                    ' saved.
                                    If oDobjectPort.PortCode = Convert.ToString(ds.Tables(0).Rows(i).Item("Port_Code")).Trim Then
                                        oDobjectPortOld = oDobjectPort
                                        oDobjectPort = New TradEConnectUC.InternationalPort

                                    End If
                                Else
                                    oDobjectPort = New TradEConnectUC.InternationalPort

                                End If

                                ' Every field is set from the row, blanks included, because the
                                ' object is either new or being fully overwritten.
                                With ds.Tables(0).Rows(i)
                                    oDobjectPort.PortCode = Convert.ToString(.Item("Port_Code")).Trim
                                    oDobjectPort.PortName = Convert.ToString(.Item("Port_Name")).Trim

                                    ' Only the exact string "0" gives False. Any other value,
                                    ' including the empty string from DBNull, gives True.
                                    If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                        oDobjectPort.POImportIndicator = False
                                    Else
                                        oDobjectPort.POImportIndicator = True
                                    End If

                                    If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                        oDobjectPort.POExportIndicator = False
                                    Else
                                        oDobjectPort.POExportIndicator = True
                                    End If

                                    If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                        oDobjectPort.POBothIndicator = False
                                    Else
                                        oDobjectPort.POBothIndicator = True
                                    End If

                                    oDobjectPort.PODescription = Convert.ToString(.Item("PO_Description")).Trim

                                    ' ReleaseNumber is copied without Trim, unlike the other text
                                    ' fields.
                                    oDobjectPort.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))

                                    ' DateTime.MinValue and CalnoRixConstant.MinDate are both
                                    ' stored as CalnoRixConstant.MinDate, the single "no date"
                                    ' value.
                                    If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = DateTime.MinValue Or .Item("ReleaseDate") = CalnoRixConstant.MinDate) Then

                                        oDobjectPort.ReleaseDate = CalnoRixConstant.MinDate
                                    Else

                                        ' A value that cannot be read as a date throws, which ends
                                        ' the batch in the Catch.
                                        oDobjectPort.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                    End If

                                    oDobjectPort.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim

                                    If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = DateTime.MinValue Or .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate) Then

                                        oDobjectPort.PreviousReleaseDate = CalnoRixConstant.MinDate
                                    Else

                                        oDobjectPort.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                    End If

                                    oDobjectPort.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim

                                    If IsDBNull(.Item("EffectiveDate")) OrElse (.Item("EffectiveDate") = DateTime.MinValue Or .Item("EffectiveDate") = CalnoRixConstant.MinDate) Then

                                        oDobjectPort.EffectiveDate = CalnoRixConstant.MinDate
                                    Else

                                        oDobjectPort.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                    End If

                                    If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = DateTime.MinValue Or .Item("ExpiryDate") = CalnoRixConstant.MinDate) Then

                                        oDobjectPort.ExpiryDate = CalnoRixConstant.MinDate
                                    Else

                                        oDobjectPort.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                    End If

                                End With

                                ' The stored port is removed before the replacement is saved. If
                                ' Delete throws, the new port is never saved.
                                If oDobjectPortOld IsNot Nothing Then
                                    oDobjectPortOld.Delete()
                                End If
                                oDobjectPort.Save()

                            ' UPD edits only a port the lookup found. Unknown codes are skipped,
                            ' not added.
                            Case "UPD"

                                If oDobjectPort IsNot Nothing Then
                                    ' A found port with a Nothing PortCode is treated as missing,
                                    ' and the loop moves to the next row.
                                    If oDobjectPort.PortCode Is Nothing Then
                                        Continue For
                                    End If
                                    With ds.Tables(0).Rows(i)
                                        oDobjectPort.PortCode = Convert.ToString(.Item("Port_Code")).Trim

                                        ' A blank Port_Name leaves the loaded name in place.
                                        If Len(Convert.ToString(.Item("Port_Name")).Trim) <> 0 Then
                                            oDobjectPort.PortName = Convert.ToString(.Item("Port_Name")).Trim
                                        End If

                                        ' Indicators, release fields, reference ID and dates are
                                        ' always overwritten in UPD, even from blank row values.
                                        If Convert.ToString(.Item("PO_Import_Indicator")) = "0" Then
                                            oDobjectPort.POImportIndicator = False
                                        Else
                                            oDobjectPort.POImportIndicator = True
                                        End If

                                        If Convert.ToString(.Item("PO_Export_Indicator")) = "0" Then
                                            oDobjectPort.POExportIndicator = False
                                        Else
                                            oDobjectPort.POExportIndicator = True
                                        End If

                                        If Convert.ToString(.Item("PO_Both_Indicator")) = "0" Then
                                            oDobjectPort.POBothIndicator = False
                                        Else
                                            oDobjectPort.POBothIndicator = True
                                        End If

                                        ' A blank PO_Description leaves the loaded description in
                                        ' place.
                                        If Len(Convert.ToString(.Item("PO_Description")).Trim) <> 0 Then
                                            oDobjectPort.PODescription = Convert.ToString(.Item("PO_Description")).Trim
                                        End If

                                        oDobjectPort.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))

                                        If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = DateTime.MinValue Or .Item("ReleaseDate") = CalnoRixConstant.MinDate) Then

                                            oDobjectPort.ReleaseDate = CalnoRixConstant.MinDate
                                        Else

                                            oDobjectPort.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                        End If


                                        oDobjectPort.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim

                                        If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = DateTime.MinValue Or .Item("PreviousReleaseDate") = CalnoRixConstant.MinDate) Then

                                            oDobjectPort.PreviousReleaseDate = CalnoRixConstant.MinDate
                                        Else

                                            oDobjectPort.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                        End If

                                        oDobjectPort.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim

                                        If IsDBNull(.Item("EffectiveDate")) OrElse (.Item("EffectiveDate") = DateTime.MinValue Or .Item("EffectiveDate") = CalnoRixConstant.MinDate) Then

                                            oDobjectPort.EffectiveDate = CalnoRixConstant.MinDate
                                        Else

                                            oDobjectPort.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                        End If

                                        If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = DateTime.MinValue Or .Item("ExpiryDate") = CalnoRixConstant.MinDate) Then

                                            oDobjectPort.ExpiryDate = CalnoRixConstant.MinDate
                                        Else

                                            oDobjectPort.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                        End If

                                    End With
                                    ' Existing ports are written back with Update. Save is used
                                    ' only in the ADD branch.
                                    oDobjectPort.Update()
                                End If
                            ' DEL removes only a port the lookup found. A missing code is ignored.
                            Case "DEL"

                                If oDobjectPort IsNot Nothing Then
                                    ' A found port with a Nothing PortCode is skipped rather than
                                    ' deleted.
                                    If oDobjectPort.PortCode Is Nothing Then
                                        Continue For
                                    End If
                                    oDobjectPort.Delete()
                                End If
                        End Select

                    End If

                Next

            End If

            ' True means every row was handled or there was nothing to do.
            Return True
        Catch ex As Exception
            ' Errors end the batch without being rethrown and are logged only for users in the
            ' Administrators role; every failure goes to the error database.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then

                Call CalnoRixExceptionEvent.LogNoPrompt(ex)

            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
        ' False is returned after the first failure. Changes already applied for earlier rows stay
        ' in place.
        Return False

    End Function


End Class
