' Refreshes the CUSCOM code tables on the updates form and keeps the SQL Server database compact.
' PerformCuscomUpdateTrxn reads six pending-update counters and runs each matching update routine
' in a fixed order, driving the shared captions and progress bar as it goes. ImportSGPlaceCode
' inserts Singapore place-code rows from an imported table through the caller's connection and
' transaction, skipping codes that already exist in the reference data. ShrinkDatabase opens its
' own connection to shrink the database and its log, switching the recovery model around the log
' shrink.
Imports TradEConnect.Constant
Imports TradEConnect.CommonFunc
Imports TradEConnectShared.Common
Imports System.Data.SqlClient
Imports CalnoRix.Utilities
Imports System.Threading
Imports System.Net.Sockets
Imports MySql.Data.MySqlClient
Imports System.Data.SQLite
Imports CalnoRixCommunication.Constant

Partial Public NotInheritable Class frmTradeNetUpdates
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does work only when strDatabaseType is "SQLEXPRESS"; for any other value, including
    ''' "SQLite", nothing is inserted. The caller owns the connection and the transaction, so commit
    ''' or rollback is its job. Each import row must have at least 15 columns laid out in the INSERT
    ''' column order, plus a column named "Inhouse Short Code", because parameter i takes drRow(i).
    ''' </summary>
    Private Sub ImportSGPlaceCode(ByVal dtImportTable As DataTable, _
                                ByVal strDatabaseType As String, _
                                ByVal destConnection As System.Data.SqlClient.SqlConnection, _
                                ByVal trans As System.Data.SqlClient.SqlTransaction)

        Dim dsRef As DataSet
        Dim intLoop As Integer
        Dim cmdToExecute As SqlClient.SqlCommand
        Dim objSingaporePlaceDC As TradEConnectDC.SingaporePlaceDC
        Dim strSQLCmd As String
        Dim dtRef As DataTable
        Dim strFilterExpr As String
        Dim dr() As DataRow
        Dim drRow As DataRow
        Dim strSort As String

        Select Case strDatabaseType
            Case "SQLEXPRESS"
                ' This column order fixes the parameter order. The loop below addresses parameters
                ' by index 0 to 14, so adding or reordering a column needs matching changes to
                ' this list, the parameter list and the index cases.
                strSQLCmd = "INSERT INTO ttec_singapore_place_code " & _
                            "([Inhouse_Short_Code],[Place_Code],[Place_Description],[Place_Name_Address_1]" & _
                            ",[Place_Name_Address_2],[Place_Name_Address_3],[Place_Category]" & _
                            ",[Time_Stamp],[ReleaseNumber]" & _
                            ",[ReleaseDate],[PreviousReleaseNumber]" & _
                            ",[PreviousReleaseDate],[ReferenceID]" & _
                            ",[EffectiveDate],[ExpiryDate])" & _
                            "VALUES (@Inhouse_Short_Code,@Place_Code,@Place_Description,@Place_Name_Address_1" & _
                            ",@Place_Name_Address_2,@Place_Name_Address_3,@Place_Category" & _
                            ",@Time_Stamp,@ReleaseNumber" & _
                            ",@ReleaseDate,@PreviousReleaseNumber" & _
                            ",@PreviousReleaseDate,@ReferenceID" & _
                            ",@EffectiveDate,@ExpiryDate) "

                cmdToExecute = New SqlClient.SqlCommand(strSQLCmd, destConnection)
                cmdToExecute.Transaction = trans
                cmdToExecute.CommandType = CommandType.Text

                ' The parameters are created once, in the VALUES order, and reused for every row;
                ' only their values change on each pass.
                cmdToExecute.Parameters.AddWithValue("@Inhouse_Short_Code", SqlDbType.VarChar)
                cmdToExecute.Parameters.AddWithValue("@Place_Code", SqlDbType.VarChar)
                cmdToExecute.Parameters.AddWithValue("@Place_Description", SqlDbType.VarChar)
                cmdToExecute.Parameters.AddWithValue("@Place_Name_Address_1", SqlDbType.VarChar)
                cmdToExecute.Parameters.AddWithValue("@Place_Name_Address_2", SqlDbType.VarChar)
                cmdToExecute.Parameters.AddWithValue("@Place_Name_Address_3", SqlDbType.VarChar)
                cmdToExecute.Parameters.AddWithValue("@Place_Category", SqlDbType.VarChar)

                cmdToExecute.Parameters.AddWithValue("@Time_Stamp", SqlDbType.DateTime)
                cmdToExecute.Parameters.AddWithValue("@ReleaseNumber", SqlDbType.VarChar)
                cmdToExecute.Parameters.AddWithValue("@ReleaseDate", SqlDbType.DateTime)
                cmdToExecute.Parameters.AddWithValue("@PreviousReleaseNumber", SqlDbType.VarChar)
                cmdToExecute.Parameters.AddWithValue("@PreviousReleaseDate", SqlDbType.DateTime)
                cmdToExecute.Parameters.AddWithValue("@ReferenceID", SqlDbType.VarChar)
                cmdToExecute.Parameters.AddWithValue("@EffectiveDate", SqlDbType.DateTime)
                cmdToExecute.Parameters.AddWithValue("@ExpiryDate", SqlDbType.DateTime)

                ' The reference set is loaded once, before the loop, and is never refreshed.
                ' Duplicates inside dtImportTable itself are therefore not caught by the lookup
                ' below.
                objSingaporePlaceDC = New TradEConnectDC.SingaporePlaceDC
                dsRef = New DataSet
                dsRef.Merge(objSingaporePlaceDC.LoadProxy)
                dtRef = dsRef.Tables(0)

                For Each drRow In dtImportTable.Rows
                    ' Index mapping: 7 (Time_Stamp) gets the current time, and 3 to 5 (the address
                    ' lines) get empty strings. Every other index copies the import column at the
                    ' same position, so for example parameter 8 (ReleaseNumber) takes drRow(8).
                    For intLoop = 0 To 14
                        Select Case intLoop

                            Case "7"
                                cmdToExecute.Parameters(intLoop).Value = Date.Now

                            Case "3", "4", "5"
                                cmdToExecute.Parameters(intLoop).Value = ""

                            Case Else
                                cmdToExecute.Parameters(intLoop).Value = drRow(intLoop)

                        End Select
                    Next
                    ' Single quotes are doubled so that a code containing an apostrophe still
                    ' forms a valid DataTable filter literal. The value is trimmed first, so " ABC
                    ' " matches a stored "ABC".
                    strFilterExpr = "Inhouse_Short_Code = '" & Convert.ToString(drRow.Item("Inhouse Short Code")).Trim.Replace("'", "''") & "'"
                    strSort = "Inhouse_Short_Code ASC"

                    dr = dtRef.Select(strFilterExpr, strSort)

                    ' A row is inserted, and the bar advanced, only when no reference row has that
                    ' short code. Skipped rows leave their filled values in the parameters, and
                    ' the next row overwrites them.
                    If dr.Length = 0 Then

                        cmdToExecute.ExecuteNonQuery()

                        TradeEProgressBar.PerformStep()
                    End If
                Next
                cmdToExecute = Nothing
                dtImportTable = Nothing
                objSingaporePlaceDC = Nothing
                dsRef = Nothing
                dtRef = Nothing

            Case "SQLite"

        End Select
    End Sub

    ''' <summary>
    ''' Acts only when the configured database type is "SQLEXPRESS", using a new connection rather
    ''' than any update transaction. It shrinks the database, switches to SIMPLE recovery, shrinks
    ''' the log file, then restores FULL recovery. Exceptions are caught here and not passed to the
    ''' caller.
    ''' </summary>
    Private Sub ShrinkDatabase()
        Dim strDBType As String = CalnoRixRegReader.getDatabaseType
        Dim cmdForShrink As SqlCommand
        Dim conForShrink As SqlConnection
        Dim strConString As String
        Dim ex As Exception

        Select Case strDBType
            Case "SQLEXPRESS"
                strConString = CalnoRixRegReader.getConnString(strDBType, "")
                conForShrink = New SqlConnection(strConString)
                cmdForShrink = New SqlCommand
                Try
                    conForShrink.Open()
                    With cmdForShrink
                        .Connection = conForShrink
                        .CommandTimeout = 120
                        ' Closing brackets are doubled so that a name containing "]" stays one
                        ' bracketed identifier. The 10 is the percentage of free space left in the
                        ' files after shrinking.
                        .CommandText = "DBCC SHRINKDATABASE ([" & Replace(mstrDatabaseName, "]", "]]") & "], 10)"
                        .ExecuteNonQuery()
                    End With
                    With cmdForShrink
                        .Connection = conForShrink
                        .CommandTimeout = 120
                        ' Under SIMPLE recovery the log can be truncated, which lets the
                        ' SHRINKFILE below release its space.
                        .CommandText = "ALTER DATABASE [" & Replace(mstrDatabaseName, "]", "]]") & "] SET RECOVERY SIMPLE;"
                        .ExecuteNonQuery()
                    End With
                    Try
                        With cmdForShrink
                            .Connection = conForShrink
                            .CommandTimeout = 120
                            ' Names the logical log file directly, whatever mstrDatabaseName
                            ' holds; a target size of 0 shrinks it as far as possible within the
                            ' 120-second timeout.
                            .CommandText = "DBCC SHRINKFILE ([TECSYSTEM_LOG], 0)"
                            .ExecuteNonQuery()
                        End With
                    Finally
                        ' Runs even when the log shrink throws, so the database goes back to FULL
                        ' recovery. If this statement fails as well, the outer Catch handles it.
                        With cmdForShrink
                            .Connection = conForShrink
                            .CommandTimeout = 120
                            .CommandText = "ALTER DATABASE [" & Replace(mstrDatabaseName, "]", "]]") & "] SET RECOVERY FULL;"
                            .ExecuteNonQuery()
                        End With
                    End Try
                    conForShrink.Close()
                    cmdForShrink.Dispose()
                    conForShrink.Dispose()
                Catch ex
                    conForShrink.Close()

                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Runs each pending code-table update in the order HS, CASC, Country, Customs Procedure, Port,
    ''' Singapore place. The whole run works on the UI controls, so the caption and bar changes are
    ''' its only progress report.
    ''' </summary>
    Private Function PerformCuscomUpdateTrxn() As Boolean

        ' Both bounds are taken from the same clock read pattern. For a run at 14:30 on a given
        ' day, the range is that day from 00:00:00 to 23:59:59, and it is passed unchanged to
        ' every update routine.
        Dim dtFromDate As DateTime = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
        Dim dtToDate As DateTime = New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59)


        ' The header caption appears, and any update runs, only when at least one counter is
        ' nonzero; when all six are zero the method does nothing.
        If mintCASCCode <> 0 Or _
            mintCountryCode <> 0 Or _
            mintCPCCode <> 0 Or _
            mintHSCCode <> 0 Or _
            mintPortCode <> 0 Or _
            mintSGPlaceCode <> 0 Then

            PaneCaption3.Caption = "By SG CUSTOMS - CUSCOM code updates available"
            PaneCaption3.Update()

            ' Each block follows one pattern: set the bar to 0 with step 10, run the update, force
            ' the bar to 100 whatever the update stepped, and pause 200 ms. With the default
            ' maximum of 100, ten PerformStep calls fill the bar, and further steps stay at the
            ' maximum.
            If mintHSCCode <> "0" Then
                PaneCaption1.Caption = "HSCode update in progress, Please wait..."
                ' Update repaints the caption at once, so the message appears before the
                ' long-running call below starts.
                PaneCaption1.Update()

                TradeEProgressBar.Value = 0
                TradeEProgressBar.Step = 10

                PerformUpdateHSCode(dtFromDate, dtToDate)

                TradeEProgressBar.Value = 100

                PaneCaption1.Caption = "HSCode update completed."
                PaneCaption1.Update()

                Thread.Sleep(200)
            End If

            If mintCASCCode <> "0" Then
                PaneCaption1.Caption = "CASCCode update in progress, Please wait..."
                PaneCaption1.Update()

                TradeEProgressBar.Value = 0
                TradeEProgressBar.Step = 10

                PerformUpdateCASCCode(dtFromDate, dtToDate)

                TradeEProgressBar.Value = 100

                PaneCaption1.Caption = "CASCCode update completed."
                PaneCaption1.Update()

                Thread.Sleep(200)
            End If

            If mintCountryCode <> "0" Then
                PaneCaption1.Caption = "CountryCode update in progress, Please wait..."
                PaneCaption1.Update()

                TradeEProgressBar.Value = 0
                TradeEProgressBar.Step = 10

                PerformUpdateCountryCode(dtFromDate, dtToDate)

                TradeEProgressBar.Value = 100

                PaneCaption1.Caption = "CountryCode update completed."
                PaneCaption1.Update()

                Thread.Sleep(200)
            End If

            If mintCPCCode <> "0" Then
                PaneCaption1.Caption = "CustomsProcedureCode update in progress, Please wait..."
                PaneCaption1.Update()

                TradeEProgressBar.Value = 0
                TradeEProgressBar.Step = 10

                ' For the Customs Procedure counter, the routine called is the one that also links
                ' procedure codes to HS codes.
                PerformUpdateCustomsProcedureCodeLinkHS(dtFromDate, dtToDate)

                TradeEProgressBar.Value = 100

                PaneCaption1.Caption = "CustomsProcedureCode update completed."
                PaneCaption1.Update()

                Thread.Sleep(200)
            End If

            If mintPortCode <> "0" Then
                PaneCaption1.Caption = "PortCode update in progress, Please wait..."
                PaneCaption1.Update()

                TradeEProgressBar.Value = 0
                TradeEProgressBar.Step = 10

                PerformUpdateInternationalPort(dtFromDate, dtToDate)

                TradeEProgressBar.Value = 100

                PaneCaption1.Caption = "PortCode update completed."
                PaneCaption1.Update()

                Thread.Sleep(200)
            End If

            If mintSGPlaceCode <> "0" Then
                PaneCaption1.Caption = "SingaporePlaceCode update in progress, Please wait..."
                PaneCaption1.Update()

                TradeEProgressBar.Value = 0
                TradeEProgressBar.Step = 10

                PerformUpdateSingaporePlace(dtFromDate, dtToDate)

                TradeEProgressBar.Value = 100

                PaneCaption1.Caption = "SingaporePlaceCode update completed."
                PaneCaption1.Update()

                Thread.Sleep(200)
            End If

            ' The final 2-second pause keeps the last completion captions on screen before the
            ' method returns.
            Thread.Sleep(2000)
        End If

    End Function

End Class
