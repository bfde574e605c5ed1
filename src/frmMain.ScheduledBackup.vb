Option Strict Off
Option Explicit On
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.SqlServer.Management.Smo
Imports CLord.Utilities
Imports TradEConnectDC

Partial Class frmMain

#Region "Scheduled Database Backup"

    ''' <summary>
    ''' The next time of day the daily backup runs, set when the timer is armed.
    ''' </summary>
    Private mdteNextScheduleBackup As DateTime

    ''' <summary>
    ''' Reads the backup schedule from ttec_ted_database_maintainence (SQLEXPRESS only, as frmDBBackup)
    ''' and arms TradEConnectBackupTimer when the daily backup is on. Returns True when the schedule was read.
    ''' </summary>
    Public Function GetBackupScheduleInfo() As Boolean
        Dim strDBType As String = CLordRegReader.getDatabaseType
        GetBackupScheduleInfo = False
        If strDBType = "SQLEXPRESS" Then
            Dim SrvObj As Server = New Server
            Dim dt As DataTable
            Try
                SrvObj.ConnectionContext.ConnectionString = CLordRegReader.getConnString(strDBType, "")
                SrvObj.ConnectionContext.Connect()
                ' The default backup file path is the server's root directory plus
                ' Backup\TECSYSTEM_FULL_BACKUP.BAK, uppercased, and the SMO connection is closed
                ' again before the table is read through DBHelper.
                CheckDefaultPath = UCase(SrvObj.Information.RootDirectory & "\Backup\TECSYSTEM_FULL_BACKUP.BAK")
                SrvObj.ConnectionContext.Disconnect()

                ' Only the first row is used. With no rows, the fields keep their earlier values
                ' and the function returns False, but the timer is still armed or disarmed from
                ' CheckDBIndicator below.
                dt = DBHelper.GetDataTable("SELECT Backup_Time,Scan_Indicator,BackUp_Location,ManualBK_Indicator FROM ttec_ted_database_maintainence")
                If dt.Rows.Count > 0 Then
                    ' The "0" prefix turns an empty column into 0 instead of a conversion error,
                    ' and "1" becomes "01", which is still 1.
                    CheckDBIndicator = CInt("0" & dt.Rows(0).Item("Scan_Indicator").ToString)
                    CheckDBPath = dt.Rows(0).Item("BackUp_Location").ToString
                    ' An empty Backup_Time leaves CheckDBScantime at whatever it held before.
                    If dt.Rows(0).Item("Backup_Time").ToString <> "" Then
                        CheckDBScantime = CDate(dt.Rows(0).Item("Backup_Time").ToString)
                    End If
                    CheckMnlIndicator = CInt("0" & dt.Rows(0).Item("ManualBK_Indicator").ToString)
                    AppPublicVariables.mbolScheduleBackupTime = CheckDBScantime
                    AppPublicVariables.mbolScheduleBackupPath = CheckDBPath
                    GetBackupScheduleInfo = True
                End If

                ' The timer checks every 10 seconds whether the scheduled time of day is reached.
                If CheckDBIndicator = 1 Then
                    ' The run is today's date at the stored time of day, moved to tomorrow if that
                    ' moment has passed. With 02:00 stored and the clock at 09:30 it is tomorrow
                    ' 02:00, and with 22:00 stored it is today 22:00.
                    mdteNextScheduleBackup = Date.Today.Add(CheckDBScantime.TimeOfDay)
                    If mdteNextScheduleBackup <= Date.Now Then mdteNextScheduleBackup = mdteNextScheduleBackup.AddDays(1)
                    TradEConnectBackupTimer.Enabled = True
                Else
                    TradEConnectBackupTimer.Enabled = False
                End If
            Catch ex As Exception
                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                    CLord.Utilities.CLordExceptionEvent.LogNoPrompt(ex)
                End If
                TradEConnectDC.ErrorDatabase.LogException(ex)
            End Try
        End If
    End Function

    Private Sub TradEConnectBackupTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TradEConnectBackupTimer.Tick
        ' Both conditions must hold, so clearing the indicator stops backups even while the timer
        ' is still enabled.
        If CheckDBIndicator = 1 And Date.Now >= mdteNextScheduleBackup Then
            ' Once a day: the next run is set before the backup starts.
            mdteNextScheduleBackup = mdteNextScheduleBackup.AddDays(1)
            ' CheckDBPath comes from BackUp_Location, and the scheduled run always shows the
            ' splash.
            DB_DailySheduleBackUp(CheckDBPath, True)
        End If
    End Sub

    ''' <summary>
    ''' Full and log backup of the SQLEXPRESS database through SMO, as frmDBBackup's manual backup, to
    ''' strBakFile and TECSYSTEM_LOG_FULL_BACKUP.BAK beside it, zipped into "Tradenet DBBackup.zip".
    ''' bolShowSplash shows frmBackupSplash with the progress. Returns True when the backup completed.
    ''' </summary>
    Public Function DB_DailySheduleBackUp(ByVal strBakFile As String, ByVal bolShowSplash As Boolean) As Boolean
        Dim strDBType As String = CLordRegReader.getDatabaseType
        Dim SrvObj As Server = New Server
        Dim dbObj As Database = Nothing
        Dim strDatabaseName As String = CLordRegReader.getDatabaseName()
        Dim strLogFile As String
        DB_DailySheduleBackUp = False
        ' Other database types return False without touching the server.
        If strDBType <> "SQLEXPRESS" Then Exit Function
        Try
            ' frmscr is shared with ScheduleBackupProgress, so it must exist before any backup set
            ' starts when bolShowSplash is True.
            If bolShowSplash Then
                frmscr = New frmBackupSplash
                frmscr.Show()
                frmscr.TradeEProgressBar.Value = 0
                frmscr.TradeEProgressBar.Step = 5
                frmscr.Update()
            End If
            ' The log backup goes into the same folder as strBakFile, so C:\Bk\full.bak gives
            ' C:\Bk\TECSYSTEM_LOG_FULL_BACKUP.BAK.
            strLogFile = System.IO.Path.GetDirectoryName(strBakFile) & "\TECSYSTEM_LOG_FULL_BACKUP.BAK"

            SrvObj.ConnectionContext.ConnectionString = CLordRegReader.getConnString(strDBType, "")
            SrvObj.ConnectionContext.Connect()
            ' If the server is not in the Existing state, dbObj stays Nothing and the check below
            ' skips the backup.
            If SrvObj.State = SqlSmoState.Existing Then
                dbObj = SrvObj.Databases(strDatabaseName)
            End If
            ' As the manual backup: no system database, no Simple recovery, and a clean table check.
            If dbObj Is Nothing OrElse dbObj.IsSystemObject OrElse dbObj.DatabaseOptions.RecoveryModel = RecoveryModel.Simple _
                OrElse dbObj.CheckTables(RepairType.None).Count > 0 Then
                ' Exit Try skips both backups and the zip. The result stays False and Finally
                ' still runs, so the splash reports failure. Simple recovery is excluded because
                ' SQL Server takes no log backup under it.
                Exit Try
            End If

            ' The full backup runs before the log backup, because a log backup needs a full backup
            ' of the database first.
            ScheduleBackupSet(SrvObj, strDatabaseName, strBakFile, "TECSYSTEM_FULL_BACKUP", BackupActionType.Database, bolShowSplash)
            ScheduleBackupSet(SrvObj, strDatabaseName, strLogFile, "TECSYSTEM_LOG_FULL_BACKUP", BackupActionType.Log, bolShowSplash)

            Dim SrceFiles() As String = {strBakFile, strLogFile}
            ' The .BAK files are deleted only when CreateZip returns True, and otherwise they stay
            ' on disk. The result is True in either case.
            If ZipUtility.CreateZip(SrceFiles, System.IO.Path.GetDirectoryName(strBakFile) & "\" & "Tradenet DBBackup.zip") Then
                For Each strFile As String In SrceFiles
                    System.IO.File.Delete(strFile)
                Next
            End If
            DB_DailySheduleBackUp = True
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                CLord.Utilities.CLordExceptionEvent.LogNoPrompt(ex)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            ' The disconnect is guarded because Connect may have thrown before the connection
            ' opened.
            If SrvObj.ConnectionContext.IsOpen Then SrvObj.ConnectionContext.Disconnect()
            If bolShowSplash And frmscr IsNot Nothing Then
                ' The function's own return value tells whether the end of the Try was reached.
                frmscr.lblStatusinfo.Text = IIf(DB_DailySheduleBackUp, "Database Backup Completed.", "Database Backup Failed.")
                frmscr.Update()
                ' The one-second pause keeps the final status visible before the splash closes.
                System.Threading.Thread.Sleep(1000)
                frmscr.Close()
                frmscr = Nothing
            End If
        End Try
    End Function

    ''' <summary>One backup set (full or log) of strDatabaseName to strFile, with the options of frmDBBackup's manual backup.</summary>
    Private Sub ScheduleBackupSet(ByVal SrvObj As Server, ByVal strDatabaseName As String, ByVal strFile As String, ByVal strSetName As String, _
                                  ByVal enmAction As BackupActionType, ByVal bolShowSplash As Boolean)
        ' Each set gets its own Backup object, so the progress handler is attached only to that
        ' object.
        Dim bkp As New Backup
        bkp.Devices.AddDevice(strFile, DeviceType.File)
        bkp.BackupSetDescription = strSetName
        bkp.BackupSetName = strSetName
        bkp.Database = strDatabaseName
        bkp.Action = enmAction
        ' Initialize and FormatMedia overwrite the file, so each file holds only the newest set.
        bkp.Initialize = True
        bkp.Checksum = True
        bkp.FormatMedia = True
        bkp.SkipTapeHeader = True
        ' SMO raises progress every 10 percent. With the splash's Step of 5, ten notifications add
        ' 50 per set, which makes 100 across the two sets.
        bkp.PercentCompleteNotification = 10
        ' The handler is attached only with the splash, since it writes into frmscr.
        If bolShowSplash Then AddHandler bkp.PercentComplete, AddressOf ScheduleBackupProgress
        bkp.SqlBackup(SrvObj)
    End Sub

    Private Sub ScheduleBackupProgress(ByVal sender As Object, ByVal e As PercentCompleteEventArgs)
        ' Update repaints the splash at once rather than waiting for the message loop while
        ' SqlBackup runs.
        frmscr.lblStatusinfo.Text = e.Percent.ToString + "% backed up"
        frmscr.TradeEProgressBar.PerformStep()
        frmscr.Update()
    End Sub

#End Region

End Class
