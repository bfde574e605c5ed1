' Applies staged changes for customs-procedure-code-to-HS links from the staging table to the
' master records, on either SQL Server Express or SQLite as the registry chooses. The one function
' first reads every staging row dated before the end date into a DataSet, oldest first. It then
' walks those rows in order. For each row it looks up the master record through the link manager,
' then adds, updates or deletes it according to the row's operation code. It next removes the
' matching staging rows over a fresh connection and advances the form's progress bar by one step.
' Database errors set the result to False and are logged only for administrators, and processing
' carries on.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Data.SQLite
Imports CalnoRix.Utilities

Imports TradEPermit.Outward
Imports TradEPermit.InPayment
Imports TradEPermit.InNonPayment
Imports TradEPermit.Refund
Imports TradEPermit.Cancel
Imports TradEPermit.CCP
Imports TradeConnect.Configuration

Imports Country
Imports CCN
Imports Microsoft.VisualBasic.ApplicationServices
Imports UENPartyTrader
Imports Newtonsoft.Json


Imports CustomsProcedureCodeLinkHS = TradEConnectUC.CustomsProcedureCodeLinkHS
Imports CustomsProcedureCodeMgr = TradEConnectUC.CustomsProcedureCodeMgr
Imports CustomsProcedureCodeLinkHSMgr = TradEConnectUC.CustomsProcedureCodeLinkHSMgr

Imports TTPartyTraderTemp = TradEConnectUC.PartyTraderTemp
Imports TTPartyTraderTempMgr = TradEConnectUC.PartyTraderTempMgr
Imports TTUnderbondedPartyTrader = TradEConnectUC.UnderbondedPartyTrader
Imports TTCurrencyExchangeRateTemp = TradEConnectUC.CurrencyExchangeRateTemp
Imports TTCurrencyExchangeRateTempMgr = TradEConnectUC.CurrencyExchangeRateTempMgr

Imports UENPartyTraderLog = TradEConnectUC.UENPartyTraderLog
Imports UENPartyTraderLogMgr = TradEConnectUC.UENPartyTraderLogMgr
Imports UENPartyTraderNonUpdated = TradEConnectUC.UENPartyTraderNonUpdated
Imports UENPartyTraderNonUpdatedMgr = TradEConnectUC.UENPartyTraderNonUpdatedMgr
Imports UENPartyTraderTempMgr = TradEConnectUC.UENPartyTraderTempMgr


Partial Public NotInheritable Class frmTradeNetUpdates
    Inherits Form
#Region "Control Event (Form, FrisbeePanel, Button, MenuBar & Radio)"
#Region "Form Event"
#End Region
#End Region
#Region "Form Function"
#Region "Form Deployment"


#End Region
#Region "Progress Bar Deployment"


#End Region
#Region "Other Form Deployment"


#End Region
#End Region
#Region "Master File"




#Region "Varify"

    ''' <summary>
    ''' Returns True unless the staging fetch or a staging delete throws. Exceptions from the master
    ''' record's own LoadRecord, Save, Update or Delete are not caught here and leave the method. If
    ''' the registry names a database type other than the two handled, nothing is fetched, the loop
    ''' is skipped and True is returned.
    ''' </summary>
    Private Function PerformUpdateCustomsProcedureCodeLinkHS(ByVal mdteDateFrom As Date, ByVal mdteDateTo As Date) As Boolean

        ' Starts True and can only be switched to False, so one failed statement marks the whole
        ' run as failed even though a failed staging delete does not stop later rows.
        Dim mblnReturnValue As Boolean = True
        Dim mstrDatabaseType As String = CalnoRixRegReader.getDatabaseType()
        Dim mdatTable As New DataSet
        Select Case mstrDatabaseType

            Case CalnoRixConstant.DatabaseType.SQLEXPRESS
                Dim mstrConnectionString As String = CalnoRixRegReader.GetConnString(mstrDatabaseType, "")

                Using mcnConnection As New SqlConnection(mstrConnectionString)
                    Dim mcmdCommand As New SqlCommand
                    Dim mdtaAdapter As New SqlDataAdapter(mcmdCommand)

                    Try
                        mcnConnection.Open()
                        With mcmdCommand
                            .Connection = mcnConnection
                            .CommandTimeout = 120
                            ' Rows are fetched oldest first, so when one link has several staged
                            ' changes they are applied in effective-date order and the last one
                            ' wins. A row with a NULL effective date never satisfies the less-than
                            ' comparison, so it is never fetched.
                            .CommandText = "SELECT * FROM TTEC_CUSTOMS_PROCEDURE_CODE_LINK_HS_TEMP " _
                                & " WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"
                            .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                        End With
                        mdtaAdapter.Fill(mdatTable)
                        mcnConnection.Close()
                        mdtaAdapter.Dispose()
                        mcmdCommand.Dispose()
                    Catch ex As Exception
                        mblnReturnValue = False
                        If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                            CalnoRixExceptionEvent.LogNoPrompt(ex)
                        End If
                    End Try
                End Using

            Case CalnoRixConstant.DatabaseType.SQLite

                Dim mstrConnectionString As String = CalnoRixRegReader.getConnString(mstrDatabaseType, "")

                Using mcnSqliteConn As New SQLiteConnection(mstrConnectionString)
                    Dim mcmdSqliteCmd As New SQLiteCommand
                    Dim mdtaSqliteAdapter As New SQLiteDataAdapter(mcmdSqliteCmd)
                    Try
                        mcnSqliteConn.Open()
                        With mcmdSqliteCmd
                            .Connection = mcnSqliteConn
                            .CommandTimeout = 120
                            .CommandText = "SELECT * FROM TTEC_CUSTOMS_PROCEDURE_CODE_LINK_HS_TEMP" _
                                & " WHERE EffectiveDate < @EffectiveDate ORDER BY EffectiveDate"
                            .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                        End With

                        mdtaSqliteAdapter.Fill(mdatTable)
                        mcnSqliteConn.Close()
                        mdtaSqliteAdapter.Dispose()
                        mcmdSqliteCmd.Dispose()
                    Catch ex As Exception
                        mblnReturnValue = False
                        If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                            CalnoRixExceptionEvent.LogNoPrompt(ex)
                        End If
                    End Try
                End Using

        End Select

        ' Covers a fetch that never ran or failed before Fill added a table, as well as an empty
        ' staging set.
        If mdatTable.Tables.Count > 0 AndAlso mdatTable.Tables(0).Rows.Count > 0 Then
            Dim mintRow As Integer = 0

            For mintRow = 0 To mdatTable.Tables(0).Rows.Count - 1

                Dim cpLinkHs As New CustomsProcedureCodeLinkHS
                Dim cpLinkHsMgr As CustomsProcedureCodeLinkHSMgr = CustomsProcedureCodeLinkHSMgr.GetInstance
                ' Builds the manager lookup key by plain concatenation of the three trimmed codes
                ' with no separator, so different splits can give one key: short code AB,
                ' additional C, procedure D and short code A, additional BC, procedure D both give
                ' ABCD. A DBNull column converts to an empty string here.
                Dim cpLinkHsId As String = String.Concat(Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("Inhouse_Short_Code")).Trim, Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("AdditionalProcedureCode")).Trim, Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("CustomsProcedureCode")).Trim)
                cpLinkHs = cpLinkHsMgr.Item(cpLinkHsId)
                ' LoadRecord runs on the found object before any field is compared or changed, so
                ' the comparisons below see the stored values.
                If Not cpLinkHs Is Nothing Then
                    cpLinkHs.LoadRecord()
                End If

                Dim mstrOperation As String = Trim(mdatTable.Tables(0).Rows(mintRow)("OperationCode").ToString())

                ' Operation codes are matched exactly after trimming. Any other value, including
                ' lower case, changes no master record, but the staging rows are still deleted
                ' below.
                Select Case mstrOperation
                    Case "ADD"
                        ' When a record is found and its three codes equal the row's, it is
                        ' deleted and replaced by a new object, so ADD acts as delete-then-insert
                        ' and no old field values carry over. If a record comes back under the
                        ' same key but its codes differ, as in the ABCD example, that found object
                        ' is refilled and saved instead.
                        If (Not cpLinkHs Is Nothing) Then
                            If (cpLinkHs.InhouseShortCode = Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("Inhouse_Short_Code")).Trim) And (cpLinkHs.AdditionalProcedureCode = Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("AdditionalProcedureCode")).Trim) And (cpLinkHs.CustomsProcedureCode = Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("CustomsProcedureCode")).Trim) Then
                                cpLinkHs.Delete()
                                cpLinkHs = New CustomsProcedureCodeLinkHS
                            End If
                        Else
                            cpLinkHs = New CustomsProcedureCodeLinkHS
                        End If
                        With mdatTable.Tables(0).Rows(mintRow)
                            cpLinkHs.InhouseShortCode = Convert.ToString(.Item("Inhouse_Short_Code")).Trim
                            cpLinkHs.AdditionalProcedureCode = Convert.ToString(.Item("AdditionalProcedureCode")).Trim
                            cpLinkHs.CustomsProcedureCode = Convert.ToString(.Item("CustomsProcedureCode")).Trim
                            ' Unlike UPD, ADD always takes the staged description, even when it is
                            ' blank.
                            cpLinkHs.Description = Convert.ToString(.Item("Description")).Trim
                            cpLinkHs.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                            ' A default Date (midnight of 1 January 0001) and
                            ' CalnoRixConstant.MinDate both count as "no date" and are stored as
                            ' MinDate. The same rule is applied to every date column below.
                            If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = #12:00:00 AM#) OrElse (.Item("ReleaseDate") = CalnoRixConstant.MinDate) Then
                                cpLinkHs.ReleaseDate = CalnoRixConstant.MinDate
                            Else
                                cpLinkHs.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                            End If
                            cpLinkHs.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                            If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = #12:00:00 AM#) OrElse (.Item("PreviousReleaseDate") = CalnoRixConstant.MinDate) Then
                                cpLinkHs.PreviousReleaseDate = CalnoRixConstant.MinDate
                            Else
                                cpLinkHs.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                            End If
                            cpLinkHs.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim
                            ' No DBNull check is needed here because the fetch's less-than filter
                            ' already excludes NULL effective dates.
                            If (.Item("EffectiveDate") = #12:00:00 AM#) Or (.Item("EffectiveDate") = CalnoRixConstant.MinDate) Then
                                cpLinkHs.EffectiveDate = CalnoRixConstant.MinDate
                            Else
                                cpLinkHs.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                            End If
                            If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = #12:00:00 AM#) OrElse (.Item("ExpiryDate") = CalnoRixConstant.MinDate) Then
                                cpLinkHs.ExpiryDate = CalnoRixConstant.MinDate
                            Else
                                cpLinkHs.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                            End If
                        End With
                        ' Save runs for a new object and, in the mismatched-codes case, for the
                        ' found object as well.
                        cpLinkHs.Save()

                    Case "UPD"
                        If (Not cpLinkHs Is Nothing) Then
                            ' In Visual Basic a string equals Nothing when it is Nothing or empty,
                            ' so a found record with a blank short code is left untouched, as is a
                            ' row whose record is not found; UPD never creates a record.
                            If (cpLinkHs.InhouseShortCode = Nothing) Then

                            Else
                                With mdatTable.Tables(0).Rows(mintRow)
                                    cpLinkHs.InhouseShortCode = Convert.ToString(.Item("Inhouse_Short_Code")).Trim
                                    cpLinkHs.AdditionalProcedureCode = Convert.ToString(.Item("AdditionalProcedureCode")).Trim
                                    cpLinkHs.CustomsProcedureCode = Convert.ToString(.Item("CustomsProcedureCode")).Trim
                                    ' A blank staged description keeps the stored one, while every
                                    ' other field overwrites the record whether blank or not.
                                    If Not Len(Convert.ToString(.Item("Description")).Trim) = 0 Then
                                        cpLinkHs.Description = Convert.ToString(.Item("Description")).Trim
                                    End If
                                    cpLinkHs.ReleaseNumber = Convert.ToString(.Item("ReleaseNumber"))
                                    If IsDBNull(.Item("ReleaseDate")) OrElse (.Item("ReleaseDate") = #12:00:00 AM#) OrElse (.Item("ReleaseDate") = CalnoRixConstant.MinDate) Then
                                        cpLinkHs.ReleaseDate = CalnoRixConstant.MinDate
                                    Else
                                        cpLinkHs.ReleaseDate = Convert.ToDateTime(.Item("ReleaseDate"))
                                    End If
                                    cpLinkHs.PreviousReleaseNumber = Convert.ToString(.Item("PreviousReleaseNumber")).Trim
                                    If IsDBNull(.Item("PreviousReleaseDate")) OrElse (.Item("PreviousReleaseDate") = #12:00:00 AM#) OrElse (.Item("PreviousReleaseDate") = CalnoRixConstant.MinDate) Then
                                        cpLinkHs.PreviousReleaseDate = CalnoRixConstant.MinDate
                                    Else
                                        cpLinkHs.PreviousReleaseDate = Convert.ToDateTime(.Item("PreviousReleaseDate"))
                                    End If
                                    cpLinkHs.ReferenceID = Convert.ToString(.Item("ReferenceID")).Trim
                                    If (.Item("EffectiveDate") = #12:00:00 AM#) Or (.Item("EffectiveDate") = CalnoRixConstant.MinDate) Then
                                        cpLinkHs.EffectiveDate = CalnoRixConstant.MinDate
                                    Else
                                        cpLinkHs.EffectiveDate = Convert.ToDateTime(.Item("EffectiveDate"))
                                    End If
                                    If IsDBNull(.Item("ExpiryDate")) OrElse (.Item("ExpiryDate") = #12:00:00 AM#) OrElse (.Item("ExpiryDate") = CalnoRixConstant.MinDate) Then
                                        cpLinkHs.ExpiryDate = CalnoRixConstant.MinDate
                                    Else
                                        cpLinkHs.ExpiryDate = Convert.ToDateTime(.Item("ExpiryDate"))
                                    End If
                                End With
                                cpLinkHs.Update(cpLinkHs.InhouseShortCode, cpLinkHs.AdditionalProcedureCode, cpLinkHs.CustomsProcedureCode)
                            End If
                        End If

                    Case "DEL"
                        If (Not cpLinkHs Is Nothing) Then
                            ' Same blank-short-code rule as UPD: a missing or blank record makes
                            ' DEL do nothing, and the staging row is still removed.
                            If (cpLinkHs.InhouseShortCode = Nothing) Then

                            Else
                                cpLinkHs.Delete()
                            End If
                        End If
                End Select

                ' Runs for every fetched row whatever the operation did, opening a new connection
                ' each time. Deleted rows leave the table but stay in the in-memory DataSet.
                Select Case mstrDatabaseType
                    ' With two staged rows for one link and one operation code, the first pass
                    ' deletes both from the table. The second DataSet row is still applied to the
                    ' master record, and its delete then affects no rows.
                    Case CalnoRixConstant.DatabaseType.SQLEXPRESS
                        Dim mstrConnectionString As String = CalnoRixRegReader.GetConnString(mstrDatabaseType, "")

                        Using mcnConnection As New SqlConnection(mstrConnectionString)

                            Dim mcmdCommand As New SqlCommand

                            Try
                                mcnConnection.Open()
                                With mcmdCommand
                                    .Connection = mcnConnection
                                    .CommandTimeout = 120
                                    ' The staging row is matched on short code, additional code,
                                    ' procedure code, operation code and the fetch's date filter.
                                    ' Every fetched staging row that shares those values is removed
                                    ' together.
                                    .CommandText = "DELETE FROM ttec_customs_procedure_code_link_hs_temp WHERE Inhouse_Short_Code = @Inhouse_Short_Code AND LTRIM(RTRIM(COALESCE(AdditionalProcedureCode, ''))) = @AdditionalProcedureCode AND CustomsProcedureCode = @CustomsProcedureCode AND OperationCode = @OperationCode AND EffectiveDate < @EffectiveDate"
                                    .Parameters.AddWithValue("@Inhouse_Short_Code", Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("Inhouse_Short_Code")).Trim)
                                    ' AdditionalProcedureCode is trimmed and NULL-coalesced on the
                                    ' SQL side, so a NULL staged value matches the empty string
                                    ' that Convert.ToString gives for DBNull. The other three
                                    ' columns must equal the trimmed parameters exactly.
                                    .Parameters.AddWithValue("@AdditionalProcedureCode", Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("AdditionalProcedureCode")).Trim)
                                    ' Reuses the fetch's end date, so the delete reaches only rows
                                    ' the fetch could also have returned.
                                    .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                                    .Parameters.AddWithValue("@CustomsProcedureCode", Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("CustomsProcedureCode")).Trim)
                                    .Parameters.AddWithValue("@OperationCode", Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("OperationCode")).Trim)
                                    .ExecuteNonQuery()
                                End With
                                mcnConnection.Close()
                                mcmdCommand.Dispose()
                            Catch ex As Exception
                                ' A failed delete leaves that staging row in place, so it is
                                ' fetched and applied again on the next run, and the loop moves on
                                ' to the next row.
                                mblnReturnValue = False
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                                    CalnoRixExceptionEvent.LogNoPrompt(ex)
                                End If
                            End Try
                        End Using

                    Case CalnoRixConstant.DatabaseType.SQLite
                        Dim mstrConnectionString As String = CalnoRixRegReader.getConnString(mstrDatabaseType, "")

                        Using mcnSqliteConn As New SQLiteConnection(mstrConnectionString)

                            Dim mcmdSqliteCmd As New SQLiteCommand

                            Try
                                mcnSqliteConn.Open()
                                With mcmdSqliteCmd
                                    .Connection = mcnSqliteConn
                                    .CommandTimeout = 120
                                    ' Same statement and parameters as the SQL Server branch;
                                    ' SQLite supports the COALESCE, LTRIM and RTRIM calls used
                                    ' here.
                                    .CommandText = "DELETE FROM ttec_customs_procedure_code_link_hs_temp WHERE Inhouse_Short_Code = @Inhouse_Short_Code AND LTRIM(RTRIM(COALESCE(AdditionalProcedureCode, ''))) = @AdditionalProcedureCode AND CustomsProcedureCode = @CustomsProcedureCode AND OperationCode = @OperationCode AND EffectiveDate < @EffectiveDate"
                                    .Parameters.AddWithValue("@Inhouse_Short_Code", Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("Inhouse_Short_Code")).Trim)
                                    .Parameters.AddWithValue("@AdditionalProcedureCode", Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("AdditionalProcedureCode")).Trim)
                                    .Parameters.AddWithValue("@EffectiveDate", mdteDateTo)
                                    .Parameters.AddWithValue("@CustomsProcedureCode", Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("CustomsProcedureCode")).Trim)
                                    .Parameters.AddWithValue("@OperationCode", Convert.ToString(mdatTable.Tables(0).Rows(mintRow)("OperationCode")).Trim)
                                    .ExecuteNonQuery()
                                End With
                                mcnSqliteConn.Close()
                                mcmdSqliteCmd.Dispose()
                            Catch ex As Exception
                                mblnReturnValue = False
                                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                                    CalnoRixExceptionEvent.LogNoPrompt(ex)
                                End If
                            End Try
                        End Using

                End Select

                ' Steps once per fetched row, including rows whose operation changed nothing, so
                ' the bar advances by the DataSet's row count.
                TradeEProgressBar.PerformStep()

            Next

        End If

        ' False means at least one fetch or staging delete threw; it does not say which rows were
        ' affected.
        Return mblnReturnValue
    End Function

#End Region


#End Region
End Class
