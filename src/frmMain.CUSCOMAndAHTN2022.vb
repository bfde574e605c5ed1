' Runs one-off database upgrades and CUSCOM update checks for the main form against whichever
' backend getDatabaseType reports, either SQL Server Express or SQLite. Each one-time step is
' gated by a marker file in the system directory. A step is skipped when its marker exists and
' creates the marker only after it succeeds, so deleting a marker makes that step run again on the
' next call. The CPC script runner splits a .sql file on GO lines and runs every batch in one
' transaction. The CUSCOM checks count staged or expired rows across six code tables in a single
' multi-statement query, and the AHTN 2022 methods create tables, load codes from an Excel
' workbook and switch the status bar once the cutover day arrives.
Imports TradEConnect.TradEConnectDC
Imports System.Data.SqlClient
Imports CalnoRix.Utilities.CalnoRixSQLExpress

Imports System.Data.SQLite
Imports System.Security.Cryptography
Imports CalnoRix.Utilities.CalnoRixFileFolders
Imports System.Deployment.Application
Imports CalnoRix.Utilities
Imports CalnoRix.Utilities.CalnoRixRegReader
Imports CalnoRix.Utilities.CalnoRixExceptionEvent
Imports TradEConnect.TradEConnect_Utilities
Imports CalnoRix.Windows.Control
Imports CalnoRix.Windows.Control.Base


Imports System.IO
Imports System.Net.Mail
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "CUSCOM - CPC Code New Scheme of 7000 Code"
    ''' <summary>
    ''' Applies the _NewCPCCodeScheme7000Aug2020.sql script from the database directory once. With
    ''' an unknown database type nothing runs but the marker is still written. With no script file,
    ''' no marker is written, so the check repeats on the next call.
    ''' </summary>
    Private Sub _NewCPCCodeScheme7000Aug2020()
        If System.IO.File.Exists(getSystemDirectory() & "_NewCPCCodeScheme7000Aug2020.txt") Then Exit Sub

        Dim lobjConType As String = getDatabaseType()
        Dim lstrFile As String
        Dim lstrLine As String = ""
        Dim lobjText As IO.StreamReader = Nothing
        Dim lsbSQL As Text.StringBuilder = Nothing

        lstrFile = getDatabaseDirectory() & "_NewCPCCodeScheme7000Aug2020.sql"

        If System.IO.File.Exists(lstrFile) Then
            Select Case lobjConType
                Case "SQLEXPRESS" 'SQLEXPRES
                    Dim lstrConn As String = getConnString(lobjConType, "")
                    Dim lConn As New SqlClient.SqlConnection(lstrConn)
                    Dim lComm As New SqlClient.SqlCommand

                    Dim lTran As SqlClient.SqlTransaction = Nothing

                    ' The reader is opened before the Try, so the Finally block closes it whether
                    ' the batches succeed or throw.
                    lobjText = New System.IO.StreamReader(lstrFile)
                    lsbSQL = New System.Text.StringBuilder
                    Try
                        lConn.Open()
                        ' All batches share one transaction, so a failure in any batch also rolls
                        ' back the batches before it and none of the script stays applied.
                        lTran = lConn.BeginTransaction()

                        Do
                            lsbSQL = New System.Text.StringBuilder

                            ' Collects lines until a line equal to GO or the end of the file. Each
                            ' line is trimmed and prefixed with CRLF, so the lines "A", "B", "GO"
                            ' give the batch CRLF A CRLF B, and the GO line itself is never sent.
                            Do
                                lstrLine = lobjText.ReadLine()
                                If (lstrLine = "GO") Or (lstrLine Is Nothing) Then
                                    Exit Do
                                Else
                                    lsbSQL.Append(vbCrLf & Trim(lstrLine))
                                End If


                            Loop
                            ' End of file exits before executing, so any lines after the last GO
                            ' are not run; the script's final batch must be followed by a GO line.
                            If lstrLine Is Nothing Then Exit Do

                            lComm = New SqlClient.SqlCommand
                            With lComm
                                .Connection = lConn
                                .Transaction = lTran
                                .CommandType = CommandType.Text
                                .CommandText = lsbSQL.ToString()
                                .ExecuteNonQuery()
                            End With

                        Loop While Not lstrLine Is Nothing

                        lTran.Commit()
                        lComm = Nothing
                        lConn.Close()
                    Catch sqlEx As SqlException
                        ' Rollback then rethrow means the marker below is not written, so the
                        ' whole script is tried again on the next call.
                        If Not lTran Is Nothing Then lTran.Rollback()
                        lTran = Nothing
                        lConn.Close()
                        Throw sqlEx
                    Catch ex As Exception
                        If Not lTran Is Nothing Then lTran.Rollback()
                        lTran = Nothing
                        lConn.Close()
                        Throw ex
                    Finally
                        If Not lobjText Is Nothing Then lobjText.Close()
                    End Try
                Case "SQLite"
                    Dim lstrConn As String = getConnString(lobjConType, "")
                    Dim lConn As New SQLiteConnection(lstrConn)
                    Dim lComm As New SQLiteCommand

                    Dim lTran As SQLiteTransaction = Nothing

                    lobjText = New System.IO.StreamReader(lstrFile)
                    lsbSQL = New System.Text.StringBuilder
                    Try
                        lConn.Open()
                        lTran = lConn.BeginTransaction()

                        Do
                            lsbSQL = New System.Text.StringBuilder

                            ' Same batching as the SQL Server branch, except that lines are
                            ' appended untrimmed.
                            Do
                                lstrLine = lobjText.ReadLine()
                                If (lstrLine = "GO") Or (lstrLine Is Nothing) Then
                                    Exit Do
                                Else
                                    lsbSQL.Append(vbCrLf & lstrLine)
                                End If


                            Loop
                            If lstrLine Is Nothing Then Exit Do

                            lComm = New SQLiteCommand
                            With lComm
                                .Connection = lConn
                                .Transaction = lTran
                                .CommandType = CommandType.Text
                                .CommandText = lsbSQL.ToString()
                                .ExecuteNonQuery()
                            End With

                        Loop While Not lstrLine Is Nothing

                        lTran.Commit()
                        lComm = Nothing
                        lConn.Close()
                    Catch sqlEx As SqlException
                        If Not lTran Is Nothing Then lTran.Rollback()
                        lTran = Nothing
                        lConn.Close()
                        Throw sqlEx
                    Catch ex As Exception
                        If Not lTran Is Nothing Then lTran.Rollback()
                        lTran = Nothing
                        lConn.Close()
                        Throw ex
                    Finally
                        If Not lobjText Is Nothing Then lobjText.Close()
                    End Try
            End Select
            ' Reached only when no exception escaped, so the marker records a committed run. Close
            ' releases the handle that File.Create leaves open.
            System.IO.File.Create(getSystemDirectory() & "_NewCPCCodeScheme7000Aug2020.txt").Close()
        End If
    End Sub
#End Region

#Region "CUSCOM Update"
    ''' <summary>
    ''' Asks for counts of staged CUSCOM rows due by the end of today and, when any of the six
    ''' counts is non-zero, shows them in the frmTradeNetUpdates dialog. Return Nothing yields False
    ''' for a Boolean, so the caller always gets False.
    ''' </summary>
    Private Function PerformCuscomUpdateTrxn() As Boolean
        Dim dtsUpdates As DataSet = New DataSet
        ' Today at 23:59:59, so a staged row whose EffectiveDate falls earlier today or on any
        ' earlier day is counted as due.
        Dim dteDateTo As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 23, 59, 59)
        Try

            dtsUpdates = _IsCUSCOMUpdateAvailable(dteDateTo)
            ' _IsCUSCOMUpdateAvailable returns an empty DataSet when its query fails or the
            ' database type is unknown, and this guard skips the dialog in that case. After the
            ' guard, all six tables are read by position.
            If dtsUpdates.Tables.Count > 0 AndAlso
                dtsUpdates.Tables(0).Rows.Count > 0 Then
                ' Table order follows the statement order in the query: 0 CASC product, 1 country,
                ' 2 CPC, 3 HS, 4 international port, 5 Singapore place. The query names the column
                ' Reccount, and the lookup by RecCount still finds it because ADO.NET falls back
                ' to a case-insensitive column match.
                If dtsUpdates.Tables(0).Rows(0).Item("RecCount").ToString() <> "0" _
                    Or dtsUpdates.Tables(1).Rows(0).Item("RecCount").ToString() <> "0" _
                    Or dtsUpdates.Tables(2).Rows(0).Item("RecCount").ToString() <> "0" _
                    Or dtsUpdates.Tables(3).Rows(0).Item("RecCount").ToString() <> "0" _
                    Or dtsUpdates.Tables(4).Rows(0).Item("RecCount").ToString() <> "0" _
                    Or dtsUpdates.Tables(5).Rows(0).Item("RecCount").ToString() <> "0" Then

                    Dim u As New frmTradeNetUpdates

                    u.CASCCount = CLng(dtsUpdates.Tables(0).Rows(0).Item("RecCount"))
                    u.CountryCodeCount = CLng(dtsUpdates.Tables(1).Rows(0).Item("RecCount"))
                    u.CPCCodeCount = CLng(dtsUpdates.Tables(2).Rows(0).Item("RecCount"))
                    u.HSCCodeCount = CLng(dtsUpdates.Tables(3).Rows(0).Item("RecCount"))
                    u.PortCodeCount = CLng(dtsUpdates.Tables(4).Rows(0).Item("RecCount"))
                    u.SGPlaceCodeCount = CLng(dtsUpdates.Tables(5).Rows(0).Item("RecCount"))
                    ' The dialog is modal, so this method waits here until the user closes it.
                    u.ShowDialog()
                    u = Nothing
                End If

            End If
        Catch ex As Exception

            Throw ex

        Finally
            ' Runs on every exit path, including the rethrow.
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Runs six count queries in one command, so one round trip fills six tables, one per staging
    ''' table, in the order the caller maps them. On any error the connection is closed, the
    ''' exception is logged only for administrators and then swallowed, and the DataSet is returned
    ''' as far as it was filled.
    ''' </summary>
    Private Function _IsCUSCOMUpdateAvailable(dteDateTo As DateTime) As DataSet
        Dim lobjConType As String = getDatabaseType()
        Dim dtsUpdates As New DataSet

        Select Case lobjConType
            Case "SQLEXPRESS"
                Dim lstrConn As String = getConnString(lobjConType, "")
                Dim Conn As New SqlConnection(lstrConn)
                Dim Comm As New SqlCommand
                Dim Adp As New SqlDataAdapter(Comm)

                Try
                    Conn.Open()
                    With Comm
                        .Connection = Conn
                        '--needed to check all tables at once
                        .CommandTimeout = 120
                        ' with(nolock) reads without taking shared locks, so the counts do not
                        ' wait on writers and can include uncommitted rows.
                        .CommandText _
                        = "Select count(*) As Reccount from ttec_casc_product_code_link_hs_temp with(nolock) where EffectiveDate < @EffectiveDate;" _
                        & "Select count(*) As Reccount from ttec_country_code_temp with(nolock) where EffectiveDate < @EffectiveDate;" _
                        & "Select count(*) As Reccount from ttec_customs_procedure_code_link_hs_temp with(nolock) where EffectiveDate < @EffectiveDate;" _
                        & "Select count(*) As Reccount from ttec_harmonise_system_code_temp with(nolock) where EffectiveDate < @EffectiveDate;" _
                        & "Select count(*) As Reccount from ttec_international_port_code_temp with(nolock) where EffectiveDate < @EffectiveDate;" _
                        & "Select count(*) As Reccount from ttec_singapore_place_code_temp with(nolock) where EffectiveDate < @EffectiveDate;"


                        ' One parameter serves all six statements because they share this command.
                        .Parameters.AddWithValue("@EffectiveDate", dteDateTo)
                    End With
                    Adp.Fill(dtsUpdates)
                    Conn.Close()
                    Adp.Dispose()
                    Comm.Dispose()

                Catch ex As Exception
                    Conn.Close()
                    Adp.Dispose()
                    Comm.Dispose()
                    ' The administrator check gates only the log; other users get neither a log
                    ' entry nor a prompt.
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        LogNoPrompt(ex)
                    End If


                End Try

            Case "SQLite"
                Dim lstrConn As String = getConnString(lobjConType, "")
                Dim Conn As New SQLiteConnection(lstrConn)
                Dim Comm As New SQLiteCommand
                Dim Adp As New SQLiteDataAdapter(Comm)

                Try
                    Conn.Open()
                    With Comm
                        .Connection = Conn
                        '--needed to check all tables at once
                        .CommandTimeout = 120
                        ' SQLite form of the same six counts, without the SQL Server locking hint.
                        .CommandText _
                        = "Select count(*) As Reccount from ttec_casc_product_code_link_hs_temp where EffectiveDate < @EffectiveDate;" _
                        & "Select count(*) As Reccount from ttec_country_code_temp where EffectiveDate < @EffectiveDate;" _
                        & "Select count(*) As Reccount from ttec_customs_procedure_code_link_hs_temp where EffectiveDate < @EffectiveDate;" _
                        & "Select count(*) As Reccount from ttec_harmonise_system_code_temp where EffectiveDate < @EffectiveDate;" _
                        & "Select count(*) As Reccount from ttec_international_port_code_temp where EffectiveDate < @EffectiveDate;" _
                        & "Select count(*) As Reccount from ttec_singapore_place_code_temp where EffectiveDate < @EffectiveDate;"


                        .Parameters.AddWithValue("@EffectiveDate", dteDateTo)
                    End With
                    Adp.Fill(dtsUpdates)
                    Conn.Close()
                    Adp.Dispose()
                    Comm.Dispose()

                Catch ex As Exception
                    Conn.Close()
                    Adp.Dispose()
                    Comm.Dispose()
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        LogNoPrompt(ex)
                    End If


                End Try

        End Select

        Return dtsUpdates

    End Function

    ''' <summary>
    ''' Same shape as _IsCUSCOMUpdateAvailable, but counts rows in the live code tables whose
    ''' ExpiryDate is before the given date. It returns one single-row table per code table in the
    ''' same order, or an empty DataSet on error.
    ''' </summary>
    Private Function _IsCUSCOMCodeExpired(dteDateTo As DateTime) As DataSet
        Dim lobjConType As String = getDatabaseType()
        Dim dtsUpdates As New DataSet

        Select Case lobjConType
            Case "SQLEXPRESS"
                Dim lstrConn As String = getConnString(lobjConType, "")
                Dim Conn As New SqlConnection(lstrConn)
                Dim Comm As New SqlCommand
                Dim Adp As New SqlDataAdapter(Comm)

                Try
                    Conn.Open()
                    With Comm
                        .Connection = Conn
                        '--needed to check all tables at once
                        .CommandTimeout = 120
                        .CommandText _
                        = "Select count(*) As Reccount from ttec_casc_product_code_link_hs with(nolock) where ExpiryDate < @CurrentDate;" _
                        & "Select count(*) As Reccount from ttec_country_code with(nolock) where ExpiryDate < @CurrentDate;" _
                        & "Select count(*) As Reccount from ttec_customs_procedure_code_link_hs with(nolock) where ExpiryDate < @CurrentDate;" _
                        & "Select count(*) As Reccount from ttec_harmonise_system_code with(nolock) where ExpiryDate < @CurrentDate;" _
                        & "Select count(*) As Reccount from ttec_international_port_code with(nolock) where ExpiryDate < @CurrentDate;" _
                        & "Select count(*) As Reccount from ttec_singapore_place_code with(nolock) where ExpiryDate < @CurrentDate;"


                        .Parameters.AddWithValue("@CurrentDate", dteDateTo)
                    End With
                    Adp.Fill(dtsUpdates)
                    Conn.Close()
                    Adp.Dispose()
                    Comm.Dispose()

                Catch ex As Exception
                    Conn.Close()
                    Adp.Dispose()
                    Comm.Dispose()
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        LogNoPrompt(ex)
                    End If


                End Try

            Case "SQLite"
                Dim lstrConn As String = getConnString(lobjConType, "")
                Dim Conn As New SQLiteConnection(lstrConn)
                Dim Comm As New SQLiteCommand
                Dim Adp As New SQLiteDataAdapter(Comm)

                Try
                    Conn.Open()
                    With Comm
                        .Connection = Conn
                        '--needed to check all tables at once
                        .CommandTimeout = 120
                        .CommandText _
                        = "Select count(*) As Reccount from ttec_casc_product_code_link_hs where ExpiryDate < @CurrentDate;" _
                        & "Select count(*) As Reccount from ttec_country_code where ExpiryDate < @CurrentDate;" _
                        & "Select count(*) As Reccount from ttec_customs_procedure_code_link_hs where ExpiryDate < @CurrentDate;" _
                        & "Select count(*) As Reccount from ttec_harmonise_system_code where ExpiryDate < @CurrentDate;" _
                        & "Select count(*) As Reccount from ttec_international_port_code where ExpiryDate < @CurrentDate;" _
                        & "Select count(*) As Reccount from ttec_singapore_place_code where ExpiryDate < @CurrentDate;"


                        .Parameters.AddWithValue("@CurrentDate", dteDateTo)
                    End With
                    Adp.Fill(dtsUpdates)
                    Conn.Close()
                    Adp.Dispose()
                    Comm.Dispose()

                Catch ex As Exception
                    Conn.Close()
                    Adp.Dispose()
                    Comm.Dispose()
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        LogNoPrompt(ex)
                    End If


                End Try

        End Select

        Return dtsUpdates

    End Function
#End Region

#Region "AHTN 2022 HS Code Upgrade"
    ''' <summary>
    ''' Sets the AHTN labels and status bar from the date and the marker files, and always returns
    ''' False. On or after the cutover day, AHTN2022 is shown only if the cutover marker exists;
    ''' otherwise the status bar is left as it was. Before the cutover, the info panel is shown once
    ''' the AHTN2022 tables marker exists, and without that marker the status bar shows AHTN2017
    ''' when its marker exists, or stays hidden.
    ''' </summary>
    Private Function CheckAndUpdateAHTN2022Status() As Boolean
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' yyyy-MM-dd text sorts in date order, so a string comparison works: "2022-06-18" >=
        ' "2022-06-19" is False and "2022-06-20" is True. And evaluates both sides.
        If Date.Now.Date.ToString("yyyy-MM-dd") >= "2022-06-19" And DateTime.Now.ToString("hh:mm") > "00:00" Then
            Dim lstrFile As String = getSystemDirectory() & "AHTN2022BigBangCutOver.txt"

            If System.IO.File.Exists(lstrFile) Then
                PnlMain1.lblAHTNInfo.Visible = False
                PnlMain1.PnlAHTNInfo.Visible = False
                sbarPanAHTN.Text = "AHTN2022"
                sbarPanAHTN.Visible = True
            End If

        Else
            Dim lstrFileAHTN2022 As String = getSystemDirectory() & "AHTN2022CreateTables.txt"

            If System.IO.File.Exists(lstrFileAHTN2022) Then
                PnlMain1.lblAHTNInfo.Visible = True
                PnlMain1.PnlAHTNInfo.Visible = True
            Else
                ' The status bar is hidden first and shown again with the AHTN2017 text only if
                ' that marker exists.
                sbarPanAHTN.Visible = False 'hide statusbar info
                '-->change to AHTN2017 on statusbar and keep to AHTN2017
                Dim lstrFileAHTN2017 As String = getSystemDirectory() & "AHTN2017BigBangCutOver.txt"
                If System.IO.File.Exists(lstrFileAHTN2017) Then
                    sbarPanAHTN.Text = "AHTN2017"
                    sbarPanAHTN.Visible = True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' The steps run in order: create tables, preload codes, build the menu, and then, only on or
    ''' after the cutover day and once the codes are loaded, alter the tables (and build the menu
    ''' again, now with the AHTN2017 item). True is returned
    ''' only when the alter step succeeds, and every other path returns False.
    ''' </summary>
    Private Function PerformAHTN2022UpgradeCutover() As Boolean
        ' When CreateAHTN2022Tables returns False, every later step is skipped and the method
        ' returns False.
        Try
            If Me.CreateAHTN2022Tables() Then
                Dim bolLoaded As Boolean = PerformAHTN2022CodeUpdates() '--preload all Cuscom codes
                '--Create AHTN2022 items in Menu
                Me.CreateNewAHTNHarmoniseSystemCodeMenu()

                ' And does not short-circuit, so all conditions are evaluated. Because bolLoaded
                ' must be True, a failed code load defers the alter step to a later call.
                If bolLoaded And Date.Now.Date.ToString("yyyy-MM-dd") >= "2022-06-19" And DateTime.Now.ToString("hh:mm") > "00:00" Then 'Activated
                    ' When the alter step returns False, no message is shown and control falls
                    ' through to the False return.
                    If Me.AlterAHTN2022Tables() Then
                        '--The menu as it is after the cut-over, in this session too
                        Me.CreateNewAHTNHarmoniseSystemCodeMenu()
                        System.Windows.Forms.MessageBox.Show("AHTN 2022 HS Codes has been activated!.", "TradeConnect - AHTN 2022 Upgrade Cutover", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                        Return True
                    End If
                End If

            End If

        Catch ex As Exception
            ' The cursor is reset before the modal error box appears.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            System.Windows.Forms.MessageBox.Show("TradeConnect Error: " & ex.Message, "TradeConnect - AHTN 2022 Upgrade Cutover", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ' Errors are shown to the user and always written to the error database. The CalnoRix
            ' log is written only for administrators.
            TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
        ' Nothing converts to False for a Boolean return.
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads AHTN 2022 HS codes and then CASC product codes from the AllCuscomCodes_AHTN2022.xls
    ''' workbook through ConvertExcelToDataTableAHTN2022. Each stage runs once, guarded by its own
    ''' marker file, which is created only when its conversion succeeds. Until the
    ''' AHTN2022CreateTables marker exists, nothing runs and False is returned.
    ''' </summary>
    Private Function PerformAHTN2022CodeUpdates() As Boolean
        ' This flag is only ever set to True, so the result is True if either stage converted or
        ' was already marked. For example, a failed HS conversion with the CASC marker present
        ' still gives True.
        Dim lblnResult As Boolean = False
        Dim dtSource As New DataTable

        '--preload all AHTN2022 Cuscom codes for startup processing with REPLACE QUERY UPDATE
        If System.IO.File.Exists(getSystemDirectory() & "AHTN2022CreateTables.txt") Then
            If Not System.IO.File.Exists(getSystemDirectory() & "AHTN2022HSCodeUpdate.txt") Then
                ' A missing workbook, an empty file or a sheet that yields no rows returns False
                ' at once, so the CASC stage is skipped as well.
                If System.IO.File.Exists(getDatabaseDirectory() & "AllCuscomCodes_AHTN2022.xls") Then
                    Dim FileOne As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(getDatabaseDirectory() & "AllCuscomCodes_AHTN2022.xls")
                    If FileOne.Length <> 0 Then
                        'get data from excel and check if sheet hs exists
                        '--ttec_harmonise_system_code 3602
                        fn_DirectFetchExcelFile(getDatabaseDirectory() & "AllCuscomCodes_AHTN2022.xls", "ttec_harmonise_system_code", dtSource)

                        If dtSource.Rows.Count > 0 Then
                            If ConvertExcelToDataTableAHTN2022(dtSource, "HSCode") Then
                                lblnResult = True
                                If Not System.IO.File.Exists(getSystemDirectory() & "AHTN2022HSCodeUpdate.txt") Then
                                    System.IO.File.Create(getSystemDirectory() & "AHTN2022HSCodeUpdate.txt").Close()
                                End If
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                ' The HS stage already completed on an earlier run.
                lblnResult = True
            End If

            '--ttec_casc_product_code_link_hs 754535
            If Not System.IO.File.Exists(getSystemDirectory() & "AHTN2022CASCProductCodeUpdate.txt") Then
                ' This stage runs even when the HS conversion returned False, because that path
                ' does not return early.
                If System.IO.File.Exists(getDatabaseDirectory() & "AllCuscomCodes_AHTN2022.xls") Then
                    Dim FileOne As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(getDatabaseDirectory() & "AllCuscomCodes_AHTN2022.xls")
                    If FileOne.Length <> 0 Then
                        'get data from excel and check if sheet exists
                        fn_DirectFetchExcelFile(getDatabaseDirectory() & "AllCuscomCodes_AHTN2022.xls", "ttec_casc_product_code_link_hs", dtSource)

                        ' dtSource is the same DataTable instance that was passed for the HS
                        ' sheet.
                        If dtSource.Rows.Count > 0 Then
                            If ConvertExcelToDataTableAHTN2022(dtSource, "CASCProductCode") Then
                                If Not System.IO.File.Exists(getSystemDirectory() & "AHTN2022CASCProductCodeUpdate.txt") Then
                                    System.IO.File.Create(getSystemDirectory() & "AHTN2022CASCProductCodeUpdate.txt").Close()
                                End If
                                lblnResult = True
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                ' Already loaded on an earlier run. With both markers present, the method returns
                ' True without opening the workbook.
                lblnResult = True
            End If


        End If
        Return lblnResult
    End Function
#End Region
End Class
