Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports CLord.Utilities
Imports CalnoRix.Utilities.CalnoRixConstant
Imports System.Data.SQLite
Imports TradEConnectUC
Imports cLordCommunication
Imports CLord.Reports

Partial Public NotInheritable Class frmTradeNetUpdates
    Inherits System.Windows.Forms.Form

#Region "Update Special"

#Region "CASC"
    ''' <summary>
    ''' Applies staging rows from TTEC_CASC_PRODUCT_CODE_LINK_HS_TEMP with EffectiveDate before
    ''' mdteDateTo to the local product-link records, then deletes each processed staging row.
    ''' </summary>
    Private Function PerformUpdateCASCCode(ByVal mdteDateFrom As Date, ByVal mdteDateTo As Date) As Boolean
        ' This value is returned only at the end. The paths that set it to False leave by Exit
        ' Function, and failed deletes never touch it, so the final Return always gives True.
        Dim mblnNoError As Boolean = True

        ' The registry setting picks the provider. Only the exact strings "SQLEXPRESS" and
        ' "SQLite" are handled, each with its own read here and its own delete in the loop.
        Dim mstrDatabaseType As String = CLordRegReader.getDatabaseType()
        Dim mdstCASC As New DataSet

        Select Case mstrDatabaseType
            Case "SQLEXPRESS" '2015-01-22
                Dim mstrConn As String = CLordRegReader.getConnString(mstrDatabaseType, "")
                Dim mConn As SqlConnection = New SqlConnection(mstrConn)
                Dim mSQL As SqlCommand = New SqlCommand
                ' The adapter is built over the command before the command has text. Fill runs
                ' whatever text the command holds when Fill is called.
                Dim mDap As SqlDataAdapter = New SqlDataAdapter(mSQL)
                Try
                    mConn.Open()
                    With mSQL
                        .Connection = mConn
                        ' CommandTimeout is in seconds, so a read slower than two minutes throws
                        ' and lands in the Catch below.
                        .CommandTimeout = 120 '2015-07-22
                        ' The comparison is strict, so rows whose EffectiveDate equals mdteDateTo
                        ' stay in staging.
                        .CommandText = "SELECT * FROM TTEC_CASC_PRODUCT_CODE_LINK_HS_TEMP WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"
                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                    End With
                    ' Fill puts the result in Tables(0). The loop works only on this in-memory
                    ' copy, so deletes made during the loop do not change which rows are
                    ' processed.
                    mDap.Fill(mdstCASC)
                    mConn.Close()
                    mDap.Dispose()
                    mSQL.Dispose()
                Catch ex As Exception
                    ' Errors are logged only when the current Windows user is an administrator;
                    ' for other users they are dropped silently.
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CLordExceptionEvent.LogNoPrompt(ex)
                    End If
                    ' Close is allowed on a connection that never opened, so this line runs
                    ' whether Open, Fill or the command setup threw.
                    mConn.Close()
                    ' Exit Function returns the function's own result, which is never assigned
                    ' here and so is False. This assignment does not reach the caller.
                    mblnNoError = False
                    ' A failed read returns before any record is changed or the progress bar
                    ' moves.
                    Exit Function
                End Try
            ' This is the same read as the SQL Server branch through the SQLite provider, with the
            ' same strict date filter, ordering, timeout and error handling.
            Case "SQLite" '2015-01-22
                Dim mstrConn As String = CLordRegReader.getConnString(mstrDatabaseType, "")
                Dim mConn As SQLiteConnection = New SQLiteConnection(mstrConn)
                Dim mSQL As SQLiteCommand = New SQLiteCommand
                Dim mDap As SQLiteDataAdapter = New SQLiteDataAdapter(mSQL)
                Try
                    mConn.Open()
                    With mSQL
                        .Connection = mConn
                        .CommandTimeout = 120 '2015-07-22
                        .CommandText = "SELECT * FROM TTEC_CASC_PRODUCT_CODE_LINK_HS_TEMP WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"
                        .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                    End With
                    mDap.Fill(mdstCASC)
                    mConn.Close()
                    mDap.Dispose()
                    mSQL.Dispose()
                Catch ex As Exception
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CLordExceptionEvent.LogNoPrompt(ex)
                    End If
                    mConn.Close()
                    mblnNoError = False
                    Exit Function
                End Try
        End Select

        ' If the database type matched neither case, the DataSet has no table and nothing is
        ' processed.
        If (mdstCASC.Tables.Count > 0) Then
            If (mdstCASC.Tables(0).Rows.Count > 0) Then
                ' Rows are applied in EffectiveDate order, so for one key an ADD dated day 1
                ' creates the record before an UPD dated day 5 changes it. Rows with equal dates
                ' come in no fixed order.
                For intRowCount As Integer = 0 To (mdstCASC.Tables(0).Rows.Count - 1)
                    ' The lookup below replaces this fresh object. It survives only when the short
                    ' code holds a control character, and then it is never used.
                    Dim mobjItem As New CASCProductLinkHS
                    Dim mobjCASCProductLinkHSMgr As CASCProductLinkHSMgr = CASCProductLinkHSMgr.GetInstance
                    Dim mstrInhouseShortCode As String

                    ' Convert.ToString turns a null column into "". The Trim function removes only
                    ' spaces, so a trailing tab or line break survives and trips the
                    ' control-character test below.
                    mstrInhouseShortCode = Trim(Convert.ToString(mdstCASC.Tables(0).Rows(intRowCount)("Inhouse_Short_Code")))
                    ' Codes containing a carriage return, line feed or tab are never looked up or
                    ' applied, but the staging row is still deleted below.
                    If Not (mstrInhouseShortCode.Contains(vbCr) = True Or mstrInhouseShortCode.Contains(vbLf) = True Or mstrInhouseShortCode.Contains(vbTab) = True) Then
                        ' The lookup key is the in-house short code and the product code joined
                        ' with no separator. "AB" with "C1" and "A" with "BC1" therefore pass the
                        ' same key, "ABC1".
                        mobjItem = mobjCASCProductLinkHSMgr.Item(mstrInhouseShortCode & Trim(Convert.ToString(mdstCASC.Tables(0).Rows(intRowCount)("CASC_Product_Code"))))
                        If Not mobjItem Is Nothing Then
                            ' LoadRecord fills the found object before any operation, so the code
                            ' comparisons and the InhouseShortCode test below see stored values.
                            ' When Item returns Nothing, ADD creates a new record, while UPD and
                            ' DEL change nothing.
                            mobjItem.LoadRecord()
                        End If
                        ' Operation codes are trimmed before matching. Any code other than ADD,
                        ' UPD or DEL applies nothing, but the row is still removed from staging.
                        Select Case Trim(mdstCASC.Tables(0).Rows(intRowCount)("OperationCode").ToString())
                            Case "ADD"
                                If Not mobjItem Is Nothing Then
                                    ' An ADD for a record that already exists is applied as an
                                    ' update, and only when both codes match the loaded record;
                                    ' otherwise the row changes nothing. Blank text fields keep
                                    ' the stored value, as in UPD.
                                    If mobjItem.InhouseShortCode = mstrInhouseShortCode _
                                    And mobjItem.CASCProductCode = Trim(Convert.ToString(mdstCASC.Tables(0).Rows(intRowCount)("CASC_Product_Code"))) Then
                                        Dim mdrCASC As DataRow = mdstCASC.Tables(0).Rows(intRowCount)

                                        ' Len returns the trimmed length, and a non-zero length
                                        ' counts as True. An empty or null source column therefore
                                        ' leaves the stored value unchanged.
                                        If Len(Convert.ToString(mdrCASC("CASC_Product_UOM")).Trim) Then
                                            mobjItem.CASCProductUOM = Convert.ToString(mdrCASC("CASC_Product_UOM")).Trim
                                        End If
                                        If Len(Convert.ToString(mdrCASC("Description_1")).Trim) Then
                                            mobjItem.Description1 = Convert.ToString(mdrCASC("Description_1")).Trim
                                        End If
                                        ' Only the exact string "0" clears an indicator. Null
                                        ' converts to "", so null, "", "N" or " 0" all set it to
                                        ' True.
                                        If Convert.ToString(mdrCASC("Import_Indicator")) = "0" Then
                                            mobjItem.ImportIndicator = False
                                        Else
                                            mobjItem.ImportIndicator = True
                                        End If
                                        If Convert.ToString(mdrCASC("Export_Indicator")) = "0" Then
                                            mobjItem.ExportIndicator = False
                                        Else
                                            mobjItem.ExportIndicator = True
                                        End If
                                        If Convert.ToString(mdrCASC("Transhipment_Indicator")) = "0" Then
                                            mobjItem.TranshipmentIndicator = False
                                        Else
                                            mobjItem.TranshipmentIndicator = True
                                        End If
                                        If Len(Convert.ToString(mdrCASC("IM_Control_Departement")).Trim) Then
                                            mobjItem.IMControlDepartement = Convert.ToString(mdrCASC("IM_Control_Departement")).Trim
                                        End If
                                        If Len(Convert.ToString(mdrCASC("EX_Control_Departement")).Trim) Then
                                            mobjItem.EXControlDepartement = Convert.ToString(mdrCASC("EX_Control_Departement")).Trim
                                        End If
                                        If Len(Convert.ToString(mdrCASC("TP_Control_Departement")).Trim) Then
                                            mobjItem.TPControlDepartement = Convert.ToString(mdrCASC("TP_Control_Departement")).Trim
                                        End If
                                        If Len(Convert.ToString(mdrCASC("IM_CD_Description")).Trim) Then
                                            mobjItem.IMCDDescription = Convert.ToString(mdrCASC("IM_CD_Description")).Trim
                                        End If
                                        If Len(Convert.ToString(mdrCASC("EX_CD_Description")).Trim) Then
                                            mobjItem.EXCDDescription = Convert.ToString(mdrCASC("EX_CD_Description")).Trim
                                        End If
                                        If Len(Convert.ToString(mdrCASC("TP_CD_Description")).Trim) Then
                                            mobjItem.TPCDDescription = Convert.ToString(mdrCASC("TP_CD_Description")).Trim
                                        End If
                                        ' Unlike the text columns above, the release number is
                                        ' copied even when blank, so an empty or null source
                                        ' clears the stored value. PreviousReleaseNumber and
                                        ' ReferenceID below behave the same way.
                                        mobjItem.ReleaseNumber = Convert.ToString(mdrCASC("ReleaseNumber")).Trim
                                        ' Both Date.MinValue and MinDate() are stored as
                                        ' MinDate(), so the record holds one form for an absent
                                        ' date whichever form the download used.
                                        If (IsDBNull(mdrCASC("ReleaseDate")) OrElse mdrCASC("ReleaseDate") = Date.MinValue OrElse mdrCASC("ReleaseDate") = MinDate()) Then
                                            mobjItem.ReleaseDate = MinDate()
                                        Else
                                            ' This line is reached only for a non-null date that
                                            ' is neither form of absent date. OrElse above stops
                                            ' at IsDBNull, so a null column is never compared with
                                            ' a date.
                                            mobjItem.ReleaseDate = Convert.ToDateTime(mdrCASC("ReleaseDate"))
                                        End If
                                        mobjItem.PreviousReleaseNumber = Convert.ToString(mdrCASC("PreviousReleaseNumber")).Trim
                                        If (IsDBNull(mdrCASC("PreviousReleaseDate")) OrElse mdrCASC("PreviousReleaseDate") = Date.MinValue OrElse mdrCASC("PreviousReleaseDate") = MinDate()) Then
                                            mobjItem.PreviousReleaseDate = MinDate()
                                        Else
                                            mobjItem.PreviousReleaseDate = Convert.ToDateTime(mdrCASC("PreviousReleaseDate"))
                                        End If
                                        mobjItem.ReferenceID = Convert.ToString(mdrCASC("ReferenceID")).Trim
                                        ' EffectiveDate needs no IsDBNull test. The read kept only
                                        ' rows with EffectiveDate < @EffectiveDate, and NULL fails
                                        ' that comparison, so every loaded row has a value. Or
                                        ' evaluates both comparisons.
                                        If (mdrCASC("EffectiveDate") = Date.MinValue Or mdrCASC("EffectiveDate") = MinDate()) Then
                                            mobjItem.EffectiveDate = MinDate()
                                        Else
                                            mobjItem.EffectiveDate = Convert.ToDateTime(mdrCASC("EffectiveDate"))
                                        End If
                                        If (IsDBNull(mdrCASC("ExpiryDate")) OrElse mdrCASC("ExpiryDate") = Date.MinValue OrElse mdrCASC("ExpiryDate") = MinDate()) Then
                                            mobjItem.ExpiryDate = MinDate()
                                        Else
                                            mobjItem.ExpiryDate = Convert.ToDateTime(mdrCASC("ExpiryDate"))
                                        End If

                                        ' Clearing this reference leaves the row in mdstCASC. The
                                        ' staging cleanup below still reads it by index.
                                        mdrCASC = Nothing
                                        ' Update writes the loaded record with its changed fields.
                                        ' The quantity column is never read on this path, so an
                                        ' existing record keeps its stored quantity.
                                        mobjItem.Update()
                                    End If
                                Else
                                    ' This branch runs when the lookup returned Nothing. The new
                                    ' object is filled entirely from the staging row and stored
                                    ' with Save rather than Update.
                                    mobjItem = New CASCProductLinkHS
                                    Dim mdrCASC As DataRow = mdstCASC.Tables(0).Rows(intRowCount)

                                    ' Unlike the update paths, every text field is copied even
                                    ' when blank, so a new record can hold empty strings.
                                    mobjItem.InhouseShortCode = Trim(mstrInhouseShortCode)
                                    mobjItem.CASCProductCode = Trim(Convert.ToString(mdrCASC("CASC_Product_Code")))
                                    ' Quantity is set only here, for new records. A null quantity
                                    ' leaves whatever default the object holds.
                                    If Not IsDBNull(mdrCASC("CASC_Product_Quantity")) Then mobjItem.CASCProductQuantity = Convert.ToDouble(mdrCASC("CASC_Product_Quantity"))
                                    mobjItem.CASCProductUOM = Convert.ToString(mdrCASC("CASC_Product_UOM")).Trim
                                    mobjItem.Description1 = Convert.ToString(mdrCASC("Description_1")).Trim
                                    If Convert.ToString(mdrCASC("Import_Indicator")) = "0" Then
                                        mobjItem.ImportIndicator = False
                                    Else
                                        mobjItem.ImportIndicator = True
                                    End If
                                    If Convert.ToString(mdrCASC("Export_Indicator")) = "0" Then
                                        mobjItem.ExportIndicator = False
                                    Else
                                        mobjItem.ExportIndicator = True
                                    End If
                                    If Convert.ToString(mdrCASC("Transhipment_Indicator")) = "0" Then
                                        mobjItem.TranshipmentIndicator = False
                                    Else
                                        mobjItem.TranshipmentIndicator = True
                                    End If
                                    mobjItem.IMControlDepartement = Convert.ToString(mdrCASC("IM_Control_Departement")).Trim
                                    mobjItem.EXControlDepartement = Convert.ToString(mdrCASC("EX_Control_Departement")).Trim
                                    mobjItem.TPControlDepartement = Convert.ToString(mdrCASC("TP_Control_Departement")).Trim
                                    mobjItem.IMCDDescription = Convert.ToString(mdrCASC("IM_CD_Description")).Trim
                                    mobjItem.EXCDDescription = Convert.ToString(mdrCASC("EX_CD_Description")).Trim
                                    mobjItem.TPCDDescription = Convert.ToString(mdrCASC("TP_CD_Description")).Trim
                                    mobjItem.ReleaseNumber = Convert.ToString(mdrCASC("ReleaseNumber")).Trim
                                    If (IsDBNull(mdrCASC("ReleaseDate")) OrElse mdrCASC("ReleaseDate") = Date.MinValue OrElse mdrCASC("ReleaseDate") = MinDate()) Then
                                        mobjItem.ReleaseDate = MinDate()
                                    Else
                                        mobjItem.ReleaseDate = Convert.ToDateTime(mdrCASC("ReleaseDate"))
                                    End If
                                    mobjItem.PreviousReleaseNumber = Convert.ToString(mdrCASC("PreviousReleaseNumber")).Trim
                                    If (IsDBNull(mdrCASC("PreviousReleaseDate")) OrElse mdrCASC("PreviousReleaseDate") = Date.MinValue OrElse mdrCASC("PreviousReleaseDate") = MinDate()) Then
                                        mobjItem.PreviousReleaseDate = MinDate()
                                    Else
                                        mobjItem.PreviousReleaseDate = Convert.ToDateTime(mdrCASC("PreviousReleaseDate"))
                                    End If
                                    mobjItem.ReferenceID = Convert.ToString(mdrCASC("ReferenceID")).Trim
                                    If (mdrCASC("EffectiveDate") = Date.MinValue Or mdrCASC("EffectiveDate") = MinDate()) Then
                                        mobjItem.EffectiveDate = MinDate()
                                    Else
                                        mobjItem.EffectiveDate = Convert.ToDateTime(mdrCASC("EffectiveDate"))
                                    End If
                                    If (IsDBNull(mdrCASC("ExpiryDate")) OrElse mdrCASC("ExpiryDate") = Date.MinValue OrElse mdrCASC("ExpiryDate") = MinDate()) Then
                                        mobjItem.ExpiryDate = MinDate()
                                    Else
                                        mobjItem.ExpiryDate = Convert.ToDateTime(mdrCASC("ExpiryDate"))
                                    End If

                                    mdrCASC = Nothing
                                    ' Save is the only call here that creates a record. An ADD
                                    ' that finds an existing record goes through Update instead.
                                    mobjItem.Save()
                                End If
                            Case "UPD"
                                If Not mobjItem Is Nothing Then
                                    ' A record object without a short code is treated as absent.
                                    ' Exit Select goes straight to the staging cleanup, so the row
                                    ' is still deleted.
                                    If mobjItem.InhouseShortCode Is Nothing Then
                                        Exit Select
                                    End If

                                    ' From here the UPD path repeats the field copies of the
                                    ' ADD-on-existing path, field for field.
                                    Dim mdrCASC As DataRow = mdstCASC.Tables(0).Rows(intRowCount)

                                    ' UPD uses the same rule as ADD on an existing record: blank
                                    ' text columns keep the stored value, while indicators and
                                    ' release, reference and date fields are always overwritten.
                                    If Len(Convert.ToString(mdrCASC("CASC_Product_UOM")).Trim) Then
                                        mobjItem.CASCProductUOM = Convert.ToString(mdrCASC("CASC_Product_UOM")).Trim
                                    End If
                                    If Len(Convert.ToString(mdrCASC("Description_1")).Trim) Then
                                        mobjItem.Description1 = Convert.ToString(mdrCASC("Description_1")).Trim
                                    End If
                                    If Convert.ToString(mdrCASC("Import_Indicator")) = "0" Then
                                        mobjItem.ImportIndicator = False
                                    Else
                                        mobjItem.ImportIndicator = True
                                    End If
                                    If Convert.ToString(mdrCASC("Export_Indicator")) = "0" Then
                                        mobjItem.ExportIndicator = False
                                    Else
                                        mobjItem.ExportIndicator = True
                                    End If
                                    If Convert.ToString(mdrCASC("Transhipment_Indicator")) = "0" Then
                                        mobjItem.TranshipmentIndicator = False
                                    Else
                                        mobjItem.TranshipmentIndicator = True
                                    End If
                                    If Len(Convert.ToString(mdrCASC("IM_Control_Departement")).Trim) Then
                                        mobjItem.IMControlDepartement = Convert.ToString(mdrCASC("IM_Control_Departement")).Trim
                                    End If
                                    If Len(Convert.ToString(mdrCASC("EX_Control_Departement")).Trim) Then
                                        mobjItem.EXControlDepartement = Convert.ToString(mdrCASC("EX_Control_Departement")).Trim
                                    End If
                                    If Len(Convert.ToString(mdrCASC("TP_Control_Departement")).Trim) Then
                                        mobjItem.TPControlDepartement = Convert.ToString(mdrCASC("TP_Control_Departement")).Trim
                                    End If
                                    If Len(Convert.ToString(mdrCASC("IM_CD_Description")).Trim) Then
                                        mobjItem.IMCDDescription = Convert.ToString(mdrCASC("IM_CD_Description")).Trim
                                    End If
                                    If Len(Convert.ToString(mdrCASC("EX_CD_Description")).Trim) Then
                                        mobjItem.EXCDDescription = Convert.ToString(mdrCASC("EX_CD_Description")).Trim
                                    End If
                                    If Len(Convert.ToString(mdrCASC("TP_CD_Description")).Trim) Then
                                        mobjItem.TPCDDescription = Convert.ToString(mdrCASC("TP_CD_Description")).Trim
                                    End If
                                    mobjItem.ReleaseNumber = Convert.ToString(mdrCASC("ReleaseNumber")).Trim
                                    If (IsDBNull(mdrCASC("ReleaseDate")) OrElse mdrCASC("ReleaseDate") = Date.MinValue OrElse mdrCASC("ReleaseDate") = MinDate()) Then
                                        mobjItem.ReleaseDate = MinDate()
                                    Else
                                        mobjItem.ReleaseDate = Convert.ToDateTime(mdrCASC("ReleaseDate"))
                                    End If
                                    mobjItem.PreviousReleaseNumber = Convert.ToString(mdrCASC("PreviousReleaseNumber")).Trim
                                    If (IsDBNull(mdrCASC("PreviousReleaseDate")) OrElse mdrCASC("PreviousReleaseDate") = Date.MinValue OrElse mdrCASC("PreviousReleaseDate") = MinDate()) Then
                                        mobjItem.PreviousReleaseDate = MinDate()
                                    Else
                                        mobjItem.PreviousReleaseDate = Convert.ToDateTime(mdrCASC("PreviousReleaseDate"))
                                    End If
                                    mobjItem.ReferenceID = Convert.ToString(mdrCASC("ReferenceID")).Trim
                                    ' As in the ADD paths, EffectiveDate needs no null test,
                                    ' because the read's strict date filter excludes NULL dates.
                                    If (mdrCASC("EffectiveDate") = Date.MinValue Or mdrCASC("EffectiveDate") = MinDate()) Then
                                        mobjItem.EffectiveDate = MinDate()
                                    Else
                                        mobjItem.EffectiveDate = Convert.ToDateTime(mdrCASC("EffectiveDate"))
                                    End If
                                    If (IsDBNull(mdrCASC("ExpiryDate")) OrElse mdrCASC("ExpiryDate") = Date.MinValue OrElse mdrCASC("ExpiryDate") = MinDate()) Then
                                        mobjItem.ExpiryDate = MinDate()
                                    Else
                                        mobjItem.ExpiryDate = Convert.ToDateTime(mdrCASC("ExpiryDate"))
                                    End If

                                    mdrCASC = Nothing
                                    ' Unlike ADD, UPD does not compare the loaded codes with the
                                    ' staging codes. A record found through the joined key is
                                    ' therefore updated even when its two codes split differently.
                                    mobjItem.Update()
                                End If
                            Case "DEL"
                                If Not mobjItem Is Nothing Then
                                    ' Same rule as UPD: with no short code nothing is deleted
                                    ' locally, but the staging row is still removed.
                                    If mobjItem.InhouseShortCode Is Nothing Then
                                        Exit Select
                                    End If

                                    ' Of a DEL row, only the columns that form the lookup key are
                                    ' read; its other staging columns are ignored.
                                    mobjItem.Delete()
                                End If
                        End Select
                    End If

                    ' This cleanup runs for every staging row, including rows skipped for control
                    ' characters, rows with an unknown operation code, and UPD or DEL rows with no
                    ' local record. Those rows are discarded without being applied. A new
                    ' connection is opened and closed for each row.
                    Select Case mstrDatabaseType
                        Case "SQLEXPRESS" '2015-01-22
                            Dim mstrConn As String = CLordRegReader.getConnString(mstrDatabaseType, "")
                            Dim mConn As SqlConnection = New SqlConnection(mstrConn)
                            Dim mSQL As SqlCommand = New SqlCommand
                            Dim mDap As SqlDataAdapter = New SqlDataAdapter(mSQL)
                            Try
                                mConn.Open()
                                With mSQL
                                    .Connection = mConn
                                    .CommandTimeout = 120 '2015-07-22
                                    ' The delete matches on ReferenceID, product code and
                                    ' operation code but not on Inhouse_Short_Code, so it also
                                    ' removes any other staging rows dated before mdteDateTo that
                                    ' share those three values. Rows like that which are already loaded into
                                    ' mdstCASC are still applied in later passes, because the loop
                                    ' reads only the in-memory copy.
                                    .CommandText = "DELETE FROM TTEC_CASC_PRODUCT_CODE_LINK_HS_TEMP WHERE ReferenceID = @ReferenceID AND CASC_Product_Code = @CASC_Product_Code AND OperationCode = @OperationCode AND EffectiveDate < @EffectiveDate"
                                    ' The key values are trimmed before binding, and the date is
                                    ' the same strict mdteDateTo cut-off as the read, so rows
                                    ' dated exactly mdteDateTo are never deleted here.
                                    .Parameters.AddWithValue("@ReferenceID", Trim(Convert.ToString(mdstCASC.Tables(0).Rows(intRowCount)("ReferenceID"))))
                                    .Parameters.AddWithValue("@CASC_Product_Code", Trim(Convert.ToString(mdstCASC.Tables(0).Rows(intRowCount)("CASC_Product_Code"))))
                                    .Parameters.AddWithValue("@OperationCode", Trim(Convert.ToString(mdstCASC.Tables(0).Rows(intRowCount)("OperationCode"))))
                                    .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                                    ' The number of deleted rows is ignored. Zero is not an error,
                                    ' and it occurs when an earlier pass already removed this row
                                    ' through a matching ReferenceID, product code and operation
                                    ' code.
                                    .ExecuteNonQuery()
                                End With
                                mConn.Close()
                                mDap.Dispose()
                                mSQL.Dispose()
                            Catch ex As Exception
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                                    CLordExceptionEvent.LogNoPrompt(ex)
                                End If
                                ' A failed delete is only logged: the row stays in staging,
                                ' mblnNoError is untouched and the loop moves on. The row is
                                ' therefore read and applied again on the next call.
                                mConn.Close()
                            End Try
                        ' This is the same delete as the SQL Server branch through the SQLite
                        ' provider, with the same parameters and error handling.
                        Case "SQLite" '2015-01-22
                            Dim mstrConn As String = CLordRegReader.getConnString(mstrDatabaseType, "")
                            Dim mConn As SQLiteConnection = New SQLiteConnection(mstrConn)
                            Dim mSQL As SQLiteCommand = New SQLiteCommand
                            Dim mDap As SQLiteDataAdapter = New SQLiteDataAdapter(mSQL)
                            Try
                                mConn.Open()
                                With mSQL
                                    .Connection = mConn
                                    .CommandTimeout = 120 '2015-07-22
                                    .CommandText = "DELETE FROM TTEC_CASC_PRODUCT_CODE_LINK_HS_TEMP WHERE ReferenceID = @ReferenceID AND CASC_Product_Code = @CASC_Product_Code AND OperationCode = @OperationCode AND EffectiveDate < @EffectiveDate"
                                    .Parameters.AddWithValue("@ReferenceID", Trim(Convert.ToString(mdstCASC.Tables(0).Rows(intRowCount)("ReferenceID"))))
                                    .Parameters.AddWithValue("@CASC_Product_Code", Trim(Convert.ToString(mdstCASC.Tables(0).Rows(intRowCount)("CASC_Product_Code"))))
                                    .Parameters.AddWithValue("@OperationCode", Trim(Convert.ToString(mdstCASC.Tables(0).Rows(intRowCount)("OperationCode"))))
                                    .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                                    .ExecuteNonQuery()
                                End With
                                mConn.Close()
                                mDap.Dispose()
                                mSQL.Dispose()
                            Catch ex As Exception
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                                    CLordExceptionEvent.LogNoPrompt(ex)
                                End If
                                mConn.Close()
                            End Try
                    End Select

                    ' The bar steps once per loaded staging row whatever the outcome, so it
                    ' advances Rows.Count times in total.
                    TradeEProgressBar.PerformStep()
                Next
            End If
        End If

        ' Exceptions from Item, LoadRecord, Save, Update or Delete are not caught in this method.
        ' One ends the loop at that row, leaves it and every later row in staging, and leaves the
        ' progress bar short of its total.
        Return mblnNoError
    End Function
#End Region

#End Region

End Class
