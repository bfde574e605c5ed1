' Lets a user configure, run and maintain backups of a SQL Server Express database through SMO and
' ADO.NET, with each database call placed behind a check that the registry reader reports the
' SQLEXPRESS type. Settings live in the first row of the ttec_ted_database_maintainence table.
' BindBackupInfomation loads them into the controls, the checkbox and picker handlers set
' mbolSettingChanged and enable Save, and UpdateDatabase writes them back from Save, close or
' CheckOn_FormChanges. A manual backup runs CheckDBPath to fill the two backup file fields, then
' GetSpaceInDrives to refuse a nearly full drive, then Do_DatabaseBackUp, which writes a full and
' a log backup, zips every .bak file in that folder and deletes the .bak files. The Task menu
' handlers shrink the database, shrink its log or rebuild indexes, switching the recovery model
' around the shrinks. Callers set the display properties and ReadDefaultPath before Bind_Controls,
' because binding compares the stored path with that default.
Option Strict Off
Option Explicit On
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.SqlServer.Management.Smo
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports CLord.Utilities
Imports TradEConnectDC

Public Class frmDBBackup
#Region "Declarations"
    ''' <summary>
    ''' Shown in the status strip on Load, so DisplayCRNumber and DisplayUserID must be set before
    ''' the form is shown.
    ''' </summary>
    Private mstrCRNumber As String
    Private mstrUserID As String
    ''' <summary>
    ''' Stored by DisplayDateTime; Load shows Date.Now rather than this value.
    ''' </summary>
    Private mstrDate As Date
    ''' <summary>
    ''' Splash form that ProgressEventHandler updates; PerformanceTuningToolStripMenuItem_Click
    ''' replaces it with a fresh instance on each run and disposes it at the end.
    ''' </summary>
    Private frmscr As New frmBackupSplash
    ''' <summary>
    ''' Default backup folder supplied through ReadDefaultPath; BindBackupInfomation ticks Use
    ''' Default when the stored path contains its upper-cased form.
    ''' </summary>
    Dim CheckDefaultPath As String
    ''' <summary>
    ''' Read once at construction; BindBackupInfomation later replaces it with the upper-cased name,
    ''' which is the key used in SMO's Databases collection and the backup target.
    ''' </summary>
    Private mstrDatabaseName As String = CLordRegReader.getDatabaseName()
    Private mstrScanTime As DateTime
    Private mdteDBScanTime As DateTime
    Private mstrDbLogDefaultPath As String
    ''' <summary>
    ''' Target files for the full and log backups, filled by CheckDBPath (the log one also by
    ''' btnsetDBPath_Click) and read by Do_DatabaseBackUp, so CheckDBPath must run first.
    ''' </summary>
    Private mstrDBBackLocation As String = ""
    Private mstrDBLOGBackLocation As String = ""
    ''' <summary>
    ''' 1 when the daily scan is enabled, 0 otherwise; loaded from Scan_Indicator and saved from
    ''' cbxEnableScan.
    ''' </summary>
    Private mstrDBIndicator As Integer
    Private mstrDBSetPath As String
    ''' <summary>
    ''' 1 when automatic backup is chosen, loaded from ManualBK_Indicator and shown through
    ''' txtMnlIndicator, whose text is what UpdateDatabase saves.
    ''' </summary>
    Private mstrMnlScanIndicator As Integer
    ''' <summary>
    ''' Set True once a settings row has been loaded.
    ''' </summary>
    Private mbolDBDailyScan As Boolean = False
    ''' <summary>
    ''' Dirty flag for the settings: each settings handler sets it, and Save, Close and FormClosing
    ''' read it to decide whether to prompt.
    ''' </summary>
    Private mbolSettingChanged As Boolean = False
    Private mstrLogFilepath As String
    ''' <summary>
    ''' Holds the most recent SMO Backup; Do_DatabaseBackUp replaces it for each of its two backups.
    ''' </summary>
    Private bkp As Backup
#End Region

#Region "Form_Load"
    ''' <summary>
    ''' Save starts disabled, so it is enabled only by a change event raised after the form has
    ''' loaded.
    ''' </summary>
    Private Sub frmDBBackup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tsCRNumber.Text = mstrCRNumber
        tsUserID.Text = mstrUserID
        tsDateTime.Text = Date.Now
        btnsaveSetting.Enabled = False
        bkpProgressbar.Visible = False
    End Sub

    Public WriteOnly Property DisplayCRNumber() As String
        Set(ByVal Value As String)
            mstrCRNumber = Value
        End Set
    End Property

    Public WriteOnly Property DisplayUserID() As String
        Set(ByVal Value As String)
            mstrUserID = Value
        End Set
    End Property

    Public WriteOnly Property DisplayDateTime() As Date
        Set(ByVal Value As Date)
            mstrDate = Value
        End Set
    End Property

    Public WriteOnly Property ReadDefaultPath() As String
        Set(ByVal value As String)
            CheckDefaultPath = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the checkbox live, so the value includes changes that have not been saved.
    ''' </summary>
    Public ReadOnly Property UseScanIndicator() As Boolean
        Get
            UseScanIndicator = cbxEnableScan.Checked
        End Get
    End Property

    ''' <summary>
    ''' Setting the value also moves dtpScanTime; when the value differs, its ValueChanged handler
    ''' marks the settings changed and enables Save.
    ''' </summary>
    Public Property DisplayScanTime() As DateTime
        Get
            DisplayScanTime = mstrScanTime
        End Get
        Set(ByVal Value As DateTime)
            mstrScanTime = Value
            dtpScanTime.Value = mstrScanTime
        End Set
    End Property

    ''' <summary>
    ''' Public entry point that loads the stored settings into the controls; ReadDefaultPath should
    ''' be set first, because the default-path test uses it.
    ''' </summary>
    Public Sub Bind_Controls()
        BindBackupInfomation()
    End Sub
#End Region


#Region "BackUp"

    ''' <summary>
    ''' A backup runs only after CheckDBPath accepts a path and fills both target fields, and only
    ''' if GetSpaceInDrives finds enough room; GetSpaceInDrives returns True when the drive is too
    ''' full.
    ''' </summary>
    Private Sub btBackup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBackup.Click, BackUpToolStripMenuItem1.Click
        Try
            If CheckDBPath() Then
                If GetSpaceInDrives() Then Exit Sub
                Me.Cursor = Cursors.WaitCursor
                Call Do_DatabaseBackUp()
            End If
        Catch ex As Exception
            ' SMO operations report the server's error in an inner exception, so that message is
            ' preferred when one exists.
            Dim strErrMessage As String = ex.Message
            If ex.InnerException IsNot Nothing Then
                strErrMessage = ex.InnerException.Message
            End If
            MessageBox.Show("TradeConnect Database Backup Error: " & strErrMessage & ControlChars.NewLine & "Database Backup Terminated.", "Database BackUp", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every exit, including when the path or space check stops the backup, so the
            ' cursor, progress bar and memory trim are always reset.
            Me.Cursor = Cursors.Default
            bkpProgressbar.Visible = False
            FlushMemory()
        End Try
    End Sub

#End Region


#Region "UTILITIES"

    ''' <summary>
    ''' Backup stays disabled while the user picks a file. On OK the chosen file becomes the
    ''' full-backup target and the log file goes beside it, e.g. D:\Bk\mine.bak gives
    ''' D:\Bk\TECSYSTEM_LOG_FULL_BACKUP.BAK. On cancel the path falls back to the server's default
    ''' Backup folder.
    ''' </summary>
    Private Sub btnsetDBPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnsetDBPath.Click
        btnBackup.Enabled = False
        mbolSettingChanged = True
        If SaveFiledlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtDBPath.Text = SaveFiledlg.FileName
            Dim strDirectory As String = Path.GetDirectoryName(txtDBPath.Text)
            mstrDBLOGBackLocation = strDirectory & "\TECSYSTEM_LOG_FULL_BACKUP.BAK"
            ' cbxUseDefault_CheckedChanged disables this browse button whenever the box is
            ' checked, so this normally changes nothing; if it did clear the box, that handler
            ' would clear the path just chosen.
            cbxUseDefault.Checked = False
            btnsaveSetting.Enabled = True
            btnBackup.Enabled = True
        Else
            Dim strDBType As String = CLord.Utilities.CLordRegReader.getDatabaseType
            Dim SrvObj As Server = New Server
            Dim strConnstring As String

            ' Only for SQLEXPRESS does the server's RootDirectory supply the default Backup folder
            ' for both files; for other types the text box keeps what it held.
            If strDBType = "SQLEXPRESS" Then
                strConnstring = CLordRegReader.getConnString(strDBType, "")
                SrvObj.ConnectionContext.ConnectionString = strConnstring
                SrvObj.ConnectionContext.Connect()
                txtDBPath.Text = SrvObj.Information.RootDirectory & "\Backup\TECSYSTEM_FULL_BACKUP.BAK"
                mstrDBLOGBackLocation = SrvObj.Information.RootDirectory & "\Backup\TECSYSTEM_LOG_FULL_BACKUP.BAK"
                SrvObj.ConnectionContext.Disconnect()
                SrvObj = Nothing
            End If
            ' If the box was clear, checking it fires cbxUseDefault_CheckedChanged, which disables
            ' btnsetDBPath and recomputes the same default path.
            cbxUseDefault.Checked = True
            btnsaveSetting.Enabled = True
            btnBackup.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Acts only when something changed and a path is present. Yes saves through UpdateDatabase and
    ''' clears the flag, while No keeps the flag set so that closing will prompt again.
    ''' </summary>
    Private Sub btnsaveSetting_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnsaveSetting.Click
        If mbolSettingChanged Then
            If (txtDBPath.Text.Trim.Length = 0) Then
                MessageBox.Show("Please select path for Database Backup", "Database Backup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtDBPath.Clear()
                Exit Sub
            Else
                Dim Ans As DialogResult = MessageBox.Show("The Database Backup Settings has Changed. Do you want to save changes?", "Database Backup", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If Ans = Windows.Forms.DialogResult.Yes Then
                    btnsaveSetting.Enabled = True
                    ' After a save, the Cancel button serves as a plain Close.
                    btnCancel.Text = "&Close"
                    mbolSettingChanged = False
                    Call UpdateDatabase()
                ElseIf Ans = Windows.Forms.DialogResult.No Then
                    btnsaveSetting.Enabled = True
                    mbolSettingChanged = True
                ElseIf Ans = Windows.Forms.DialogResult.Cancel Then
                    btnsaveSetting.Enabled = True
                    mbolSettingChanged = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' An empty path blocks closing. Otherwise the dirty flag is cleared before Close, so
    ''' FormClosing does not prompt and unsaved changes are dropped.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click, ExitToolStripMenuItem.Click
        If (txtDBPath.Text.Trim.Length = 0) Then
            MessageBox.Show("Please select path for Database Backup", "Database Backup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDBPath.Clear()
        Else
            mbolSettingChanged = False
            If (txtDBPath.Text.Trim.Length = 0) Then
                UpdateDatabase()
            End If
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Checking the box switches to the server's default Backup file and locks the browse button.
    ''' Unchecking clears the path and moves focus to browse; an empty path makes CheckDBPath refuse
    ''' a backup until a new one is chosen. Either way the settings count as changed.
    ''' </summary>
    Private Sub cbxUseDefault_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbxUseDefault.CheckedChanged
        Dim strDBType As String = CLord.Utilities.CLordRegReader.getDatabaseType
        Dim SrvObj As Server = New Server
        Dim strConnstring As String
        Dim strCreatePath As String = ""
        mbolSettingChanged = True
        btnsaveSetting.Enabled = True
        If Me.cbxUseDefault.Checked Then
            btnsetDBPath.Enabled = False
            If strDBType = "SQLEXPRESS" Then
                strConnstring = CLordRegReader.getConnString(strDBType, "")
                SrvObj.ConnectionContext.ConnectionString = strConnstring
                SrvObj.ConnectionContext.Connect()
                txtDBPath.Text = SrvObj.Information.RootDirectory & "\Backup\TECSYSTEM_FULL_BACKUP.BAK"
                SrvObj.ConnectionContext.Disconnect()
                SrvObj = Nothing
            End If
        Else
            txtDBPath.Clear()
            btnsetDBPath.Enabled = True
            btnsetDBPath.Focus()
        End If
    End Sub

    ''' <summary>
    ''' txtMnlIndicator carries the value that UpdateDatabase saves to ManualBK_Indicator: 1 for
    ''' automatic backup, which also disables the manual Backup button, and 0 to allow manual
    ''' backup.
    ''' </summary>
    Private Sub cbxAutoBackup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxAutoBackup.CheckedChanged
        mbolSettingChanged = True
        If Me.cbxAutoBackup.Checked Then
            txtMnlIndicator.Text = "1"
            btnBackup.Enabled = False
            btnsaveSetting.Enabled = True
        Else
            txtMnlIndicator.Text = "0"
            btnBackup.Enabled = True
            btnsaveSetting.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The Checked reassignments write the value the box already has, so they raise no further
    ''' event; only the picker's enabled state follows the box.
    ''' </summary>
    Private Sub cbxEnableScan_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbxEnableScan.CheckedChanged
        mbolSettingChanged = True
        If Me.cbxEnableScan.Checked Then
            cbxEnableScan.Checked = True
            dtpScanTime.Enabled = True
            btnsaveSetting.Enabled = True
        Else
            dtpScanTime.Enabled = False
            cbxEnableScan.Checked = False
            btnsaveSetting.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Any path change, including Clear and assignments made during binding, re-enables Backup;
    ''' CheckDBPath is what rejects a bad path later.
    ''' </summary>
    Private Sub txtDBPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDBPath.TextChanged
        btnBackup.Enabled = True
    End Sub

    ''' <summary>
    ''' Also fires when DisplayScanTime or binding sets the value, so those count as changes until
    ''' BindBackupInfomation resets the flag at its end.
    ''' </summary>
    Private Sub dtpScanTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpScanTime.ValueChanged
        mbolSettingChanged = True
        btnsaveSetting.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads the first row of ttec_ted_database_maintainence into the fields, but only after
    ''' confirming the table exists; a missing table or empty result leaves the fields as they were.
    ''' The Finally block pushes the fields into the controls whether or not the read succeeded, and
    ''' it resets the dirty flag last because the control assignments fire change handlers that set
    ''' it.
    ''' </summary>
    Public Sub BindBackupInfomation()
        Dim strDBType As String = CLord.Utilities.CLordRegReader.getDatabaseType
        If strDBType = "SQLEXPRESS" Then
            Dim sqlComm As SqlClient.SqlCommand
            Dim sqlConn As SqlClient.SqlConnection
            Dim strConnstring As String = CLordRegReader.getConnString(strDBType, "")
            sqlConn = New SqlClient.SqlConnection(strConnstring)
            sqlComm = New SqlClient.SqlCommand

            Dim sqlDa As SqlClient.SqlDataAdapter
            Dim ds As New DataSet
            Dim dt As New DataTable

            sqlDa = New SqlClient.SqlDataAdapter(sqlComm)
            Try
                sqlConn.Open()

                With sqlComm
                    .Connection = sqlConn
                    .CommandTimeout = 120
                    .CommandText = "USE [" & CLord.Utilities.CLordRegReader.getDatabaseName & "];"
                End With

                With sqlComm
                    .Connection = sqlConn
                    .CommandTimeout = 120
                    ' The IF EXISTS form returns exactly one row whose RESULTS column says whether
                    ' the settings table exists, so Rows(0) is present for any outcome.
                    .CommandText = "IF EXISTS (SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' "
                    .CommandText &= "AND TABLE_NAME = 'ttec_ted_database_maintainence') SELECT 'TABLE EXISTS' AS RESULTS ELSE SELECT 'TABLE NOT EXISTS' AS RESULTS;"
                End With
                sqlDa.Fill(dt)

                If dt.Rows(0).Item("RESULTS").ToString = "TABLE EXISTS" Then
                    With sqlComm
                        .Connection = sqlConn
                        .CommandTimeout = 120
                        .CommandText = "SELECT Backup_Time,Scan_Indicator,BackUp_Location,ManualBK_Indicator FROM ttec_ted_database_maintainence"
                    End With

                    sqlComm.ExecuteNonQuery()

                    ' The adapter runs the SELECT again to fill ds; only the first row is used, so
                    ' further rows in the table are ignored.
                    sqlDa.Fill(ds)
                    If ds.Tables(0).Rows.Count > 0 Then
                        ' A NULL Scan_Indicator becomes an empty string, which CInt cannot
                        ' convert; the exception jumps to the Catch and leaves the later fields
                        ' unread.
                        mstrDBIndicator = CInt(ds.Tables(0).Rows(0).Item("Scan_Indicator").ToString)
                        mstrDBSetPath = ds.Tables(0).Rows(0).Item("BackUp_Location").ToString
                        ' Backup_Time is optional; an empty value leaves mstrScanTime unchanged.
                        If ds.Tables(0).Rows(0).Item("backup_time").ToString <> "" Then
                            mstrScanTime = CDate(ds.Tables(0).Rows(0).Item("backup_time").ToString)
                            mstrScanTime.ToString("hh:mm tt")
                        End If
                        mstrMnlScanIndicator = CInt(ds.Tables(0).Rows(0).Item("ManualBK_Indicator").ToString)
                        mbolDBDailyScan = True
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show("Bind Backup Information : " & ex.Message & ".", "Database Backup", MessageBoxButtons.OK, MessageBoxIcon.Error)

                ' Administrators also get the CLordExceptionEvent log, while every error goes to
                ' ErrorDatabase.
                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                    CLord.Utilities.CLordExceptionEvent.LogNoPrompt(ex)
                End If

                TradEConnectDC.ErrorDatabase.LogException(ex)
            Finally
                sqlConn.Close()
                sqlComm = Nothing
                sqlDa = Nothing
                ds = Nothing
                sqlConn = Nothing


                mstrDatabaseName = UCase(CLordRegReader.getDatabaseName)
                txtDBPath.Text = mstrDBSetPath
                ' With the scan enabled, the picker shows the stored time; otherwise it is
                ' disabled and keeps its current value.
                If mstrDBIndicator = 1 Then
                    cbxEnableScan.Checked = True
                    dtpScanTime.Enabled = True
                    mdteDBScanTime = CDate(mstrScanTime.ToString("hh:mm tt"))
                    dtpScanTime.Value = mstrScanTime
                Else
                    cbxEnableScan.Checked = False
                    dtpScanTime.Enabled = False
                End If

                ' String.Contains is case-sensitive, so the stored path must contain the
                ' upper-cased default folder exactly. A match ticks Use Default, and if that
                ' changes the box, its handler may replace the path with the server default.
                If txtDBPath.Text.Contains(UCase(CheckDefaultPath)) Then
                    cbxUseDefault.Checked = True
                    btnBackup.Enabled = True
                Else
                    cbxUseDefault.Checked = False
                    btnBackup.Enabled = False
                End If

                ' The Integer is converted to "1" or "0". This test runs after the default-path
                ' test, so it has the last word on whether Backup is enabled.
                txtMnlIndicator.Text = mstrMnlScanIndicator
                If txtMnlIndicator.Text = "1" Then
                    cbxAutoBackup.Checked = True
                    btnBackup.Enabled = False
                Else
                    cbxAutoBackup.Checked = False
                    btnBackup.Enabled = True
                End If
                mbolSettingChanged = False
                cbxAutoBackup.Enabled = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True when a backup may proceed, with both target fields set. With Use Default
    ''' ticked, the targets come from the server's RootDirectory Backup folder (SQLEXPRESS only;
    ''' other types keep the previous values) regardless of the text box. Otherwise the text box
    ''' path must be non-empty and contain ':\'. On success Backup is disabled, so it cannot be
    ''' clicked again while the backup runs.
    ''' </summary>
    Public Function CheckDBPath() As Boolean
        Dim DriveList As System.IO.DriveInfo() = System.IO.DriveInfo.GetDrives()
        Dim objSmoServer As Server = New Server
        Dim strDBType As String = CLord.Utilities.CLordRegReader.getDatabaseType
        Dim strConnstring As String
        CheckDBPath = False
        If cbxUseDefault.Checked Then
            If strDBType = "SQLEXPRESS" Then
                strConnstring = CLordRegReader.getConnString(strDBType, "")
                objSmoServer.ConnectionContext.ConnectionString = strConnstring
                objSmoServer.ConnectionContext.Connect()
                mstrDBBackLocation = objSmoServer.Information.RootDirectory & "\Backup\TECSYSTEM_FULL_BACKUP.BAK"
                mstrDBLOGBackLocation = objSmoServer.Information.RootDirectory & "\Backup\TECSYSTEM_LOG_FULL_BACKUP.BAK"
                objSmoServer.ConnectionContext.Disconnect()
                objSmoServer = Nothing
            End If
            btnBackup.Enabled = False
            CheckDBPath = True
            Exit Function
        Else
            If txtDBPath.Text.Length > 0 Then
                ' The ':\' test does not depend on the drive being visited, so it gives the same
                ' answer on each pass. A failing path is reset to C:\ and the function returns
                ' False; with no drives listed, the test is skipped.
                For Each drive As DriveInfo In DriveList
                    If txtDBPath.Text.Contains(":\") = False Then
                        MessageBox.Show("Invalid Directory! Please select other directory to continue backup", "Databse Backup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Call txtDBPath.Clear()
                        txtDBPath.Text = "C:\"
                        txtDBPath.Focus()
                        Exit Function
                    End If
                Next
                mstrDBBackLocation = txtDBPath.Text
                Dim DBLogPath As String = ""
                ' The log file always goes beside the full backup: D:\Bk\TECSYSTEM_FULL_BACKUP.BAK
                ' becomes D:\Bk\TECSYSTEM_LOG_FULL_BACKUP.BAK by replacement, and D:\Bk\mine.bak
                ' gives the same log path from its folder.
                If txtDBPath.Text.Contains("TECSYSTEM_FULL_BACKUP.BAK") = True Then
                    DBLogPath = txtDBPath.Text
                    mstrDBLOGBackLocation = DBLogPath.Replace("TECSYSTEM_FULL_BACKUP.BAK", "TECSYSTEM_LOG_FULL_BACKUP.BAK")
                Else
                    DBLogPath = Path.GetDirectoryName(txtDBPath.Text)
                    mstrDBLOGBackLocation = DBLogPath & "\TECSYSTEM_LOG_FULL_BACKUP.BAK"
                End If

                btnBackup.Enabled = False
                CheckDBPath = True
            Else
                CheckDBPath = False
                Me.Cursor = Cursors.Default
                MessageBox.Show("BackUp Terminated...!.Please check Backup path/Change Directory to Continue...", "Database BackUp", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True, after a warning, when the drive that the text box path starts on has under 50
    ''' MB free. Integer division is used, e.g. 52,428,799 bytes \ 1024 = 51,199, then \ 1024 = 49,
    ''' so the backup is refused; 52,428,800 bytes gives exactly 50 and passes.
    ''' </summary>
    Private Function GetSpaceInDrives() As Boolean
        GetSpaceInDrives = False

        ' Get drive information.
        Dim drives As DriveInfo() = DriveInfo.GetDrives()
        Dim availableFreeSpace As Long
        For Each Drive As DriveInfo In drives
            If Drive.IsReady = True Then
                availableFreeSpace = CLng(Drive.AvailableFreeSpace.ToString) \ 1024 \ 1024
            End If

            ' Drive names look like 'D:\', so the first three characters of the path select the
            ' drive. A path that matches no drive name, such as a UNC path, is never refused.
            If Drive.Name = Mid(txtDBPath.Text, 1, 3) Then
                If availableFreeSpace < 50 Then
                    GetSpaceInDrives = True
                    MessageBox.Show("Disk space not enough to make backup.Please choose other Drive to continue...", "Databse Backup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        Next Drive
    End Function

    ''' <summary>
    ''' Needs CheckDBPath to have filled both target fields. For SQLEXPRESS it connects through SMO
    ''' and backs up only when the database is not a system object, is not in Simple recovery and
    ''' passes CheckTables. SQL Server cannot take a log backup under Simple recovery, so that case
    ''' is refused.
    ''' </summary>
    Private Sub Do_DatabaseBackUp()
        Dim strDBType As String = CLord.Utilities.CLordRegReader.getDatabaseType
        Dim SrvObj As Microsoft.SqlServer.Management.Smo.Server = New Microsoft.SqlServer.Management.Smo.Server
        Dim dbObj As Microsoft.SqlServer.Management.Smo.Database = New Microsoft.SqlServer.Management.Smo.Database
        Dim StrArray As System.Collections.Specialized.StringCollection
        Dim strConnstring As String
        Dim IsValidDB As Boolean = False

        bkpProgressbar.Visible = True
        bkpProgressbar.Value = 0
        bkpProgressbar.Step = 10
        If strDBType = "SQLEXPRESS" Then
            strConnstring = CLordRegReader.getConnString(strDBType, "")
            SrvObj.ConnectionContext.ConnectionString = strConnstring
            SrvObj.ConnectionContext.Connect()
            IsValidDB = True
            If SrvObj.State = SqlSmoState.Existing Then
                dbObj = SrvObj.Databases(mstrDatabaseName)
            End If
            If dbObj.IsSystemObject Or dbObj.DatabaseOptions.RecoveryModel = RecoveryModel.Simple Then
                IsValidDB = False
            End If
            ' RepairType.None only checks the tables; any returned message line counts as a failed
            ' check.
            StrArray = dbObj.CheckTables(RepairType.None)
            If StrArray.Count > 0 Then
                IsValidDB = False
            End If
            If IsValidDB Then
                bkp = New Backup
                ' Initialize and FormatMedia overwrite the file instead of appending, so each run
                ' leaves one backup set per file. A notification every 10 percent advances the bar
                ' by its Step of 10.
                bkp.Devices.AddDevice(mstrDBBackLocation, DeviceType.File)
                bkp.BackupSetDescription = "TECSYSTEM_FULL_BACKUP"
                bkp.BackupSetName = "TECSYSTEM_FULL_BACKUP"
                bkp.Database = mstrDatabaseName
                bkp.Action = BackupActionType.Database
                bkp.Initialize = True
                bkp.Checksum = True
                bkp.FormatMedia = True
                bkp.SkipTapeHeader = True
                bkp.PercentCompleteNotification = 10
                AddHandler bkp.PercentComplete, AddressOf bkpProgressEventHandler
                bkp.SqlBackup(SrvObj)

                ' The log backup follows the full one on the same connection with the same
                ' overwrite settings, and its percent events keep stepping the same bar.
                bkp = New Backup
                bkp.Devices.AddDevice(mstrDBLOGBackLocation, DeviceType.File)
                bkp.BackupSetDescription = "TECSYSTEM_LOG_FULL_BACKUP"
                bkp.BackupSetName = "TECSYSTEM_LOG_FULL_BACKUP"
                bkp.Database = mstrDatabaseName
                bkp.Action = BackupActionType.Log
                bkp.Initialize = True
                bkp.Checksum = True
                bkp.FormatMedia = True
                bkp.SkipTapeHeader = True
                bkp.PercentCompleteNotification = 10
                AddHandler bkp.PercentComplete, AddressOf bkpProgressEventHandler
                bkp.SqlBackup(SrvObj)

                SrvObj.ConnectionContext.Disconnect()
                StrArray = Nothing
                dbObj = Nothing

                bkpProgressbar.Visible = False

                ' Every .bak file in the target folder is zipped into one archive there. Only
                ' after CreateZip succeeds does ClearZipTemp delete all of them, including .bak
                ' files this run did not write. If it returns False, the .bak files stay and no
                ' success message appears.
                Dim Dir_Name As String = System.IO.Path.GetDirectoryName(Me.mstrDBBackLocation)
                Dim ZipFeLn As String = System.IO.Path.GetDirectoryName(Me.mstrDBBackLocation)
                Dim SrceFiles() As String = System.IO.Directory.GetFiles(Dir_Name, "*.bak")
                If ZipUtility.CreateZip(SrceFiles, ZipFeLn & "\" & "Tradenet DBBackup.zip") Then
                    ClearZipTemp(Dir_Name)
                    MessageBox.Show(String.Concat("The backup of database '", mstrDatabaseName, "' completed successfully."), "TradeConnect Database BackUp", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("TradeConnect Database Backup Terminated.", "Database BackUp", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Me.Cursor = Cursors.Default
            SrvObj.ConnectionContext.Disconnect()
            bkpProgressbar.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the reported percentage on the splash form and advances its bar one step.
    ''' </summary>
    Private Sub ProgressEventHandler(ByVal sender As Object, ByVal e As Microsoft.SqlServer.Management.Smo.PercentCompleteEventArgs)
        frmscr.lblStatusinfo.Text = e.Percent.ToString + "% backed up"
        frmscr.TradeEProgressBar.PerformStep()
        frmscr.Update()
    End Sub

    ''' <summary>
    ''' Advances the form's own bar by its Step, which Do_DatabaseBackUp sets to 10.
    ''' </summary>
    Private Sub bkpProgressEventHandler(ByVal sender As Object, ByVal e As Microsoft.SqlServer.Management.Smo.PercentCompleteEventArgs)
        bkpProgressbar.PerformStep()
    End Sub

    ''' <summary>
    ''' Deletes every .bak file in the folder through a late-bound Scripting.FileSystemObject, which
    ''' Option Strict Off permits. Any failure is swallowed and ends the loop, leaving the remaining
    ''' files in place.
    ''' </summary>
    Private Sub ClearZipTemp(ByVal strFilePath As String)
        Dim FileCnt As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strFilePath)
        Dim fso As Object
        Try
            fso = CreateObject("Scripting.FileSystemObject")
            If FileCnt.Exists Then
                Dim FilName As System.IO.FileInfo() = FileCnt.GetFiles("*.bak")
                Dim f1 As System.IO.FileInfo
                For Each f1 In FilName
                    fso.Deletefile(f1.FullName)
                Next
            End If
        Catch ex As Exception
            fso = Nothing
        Finally
            fso = Nothing
        End Try

    End Sub

#End Region


#Region "Database Changed"

    ''' <summary>
    ''' Same prompt as Save, but after a Yes save it closes the form; No keeps the flag set and
    ''' leaves the form shown.
    ''' </summary>
    Private Sub CheckOn_FormChanges()
        If mbolSettingChanged Then
            If (txtDBPath.Text.Trim.Length = 0) Then
                MessageBox.Show("Please select path for Database Backup", "Database Backup", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtDBPath.Clear()
                Exit Sub
            Else
                Dim Ans As DialogResult = MessageBox.Show("The Database Backup Settings has Changed. Do you want to save changes?", "Database Backup", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If Ans = Windows.Forms.DialogResult.Yes Then
                    btnsaveSetting.Enabled = False
                    mbolSettingChanged = False
                    Call UpdateDatabase()
                    Me.Close()
                ElseIf Ans = Windows.Forms.DialogResult.No Then
                    btnsaveSetting.Enabled = True
                    mbolSettingChanged = True
                    Me.Show()
                ElseIf Ans = Windows.Forms.DialogResult.Cancel Then
                    btnsaveSetting.Enabled = True
                    mbolSettingChanged = True
                    Me.Show()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the two checkboxes to 1 or 0 and writes all four settings in one UPDATE. The statement
    ''' has no WHERE clause, so every row gets the same values, matching BindBackupInfomation
    ''' reading only the first row. With no rows, nothing is saved and no error is raised.
    ''' </summary>
    Private Sub UpdateDatabase()
        btnBackup.Enabled = True
        If Me.cbxEnableScan.Checked Then
            mstrDBIndicator = 1
        Else
            mstrDBIndicator = 0
        End If
        If Me.cbxAutoBackup.Checked Then
            mstrMnlScanIndicator = 1
        Else
            mstrMnlScanIndicator = 0
        End If

        Dim strDBType As String = CLord.Utilities.CLordRegReader.getDatabaseType
        Dim sqlComm As SqlClient.SqlCommand
        Dim sqlConn As SqlClient.SqlConnection
        Dim strConnstring As String

        If strDBType = "SQLEXPRESS" Then
            strConnstring = CLordRegReader.getConnString(strDBType, "")
            sqlConn = New SqlClient.SqlConnection(strConnstring)
            sqlComm = New SqlClient.SqlCommand
            Try
                sqlConn.Open()
                With sqlComm
                    .Connection = sqlConn
                    .CommandTimeout = 120
                    .CommandText = "UPDATE ttec_ted_database_maintainence SET Backup_time = @Time_Stamp,Scan_Indicator = @DBAuto_Indicator,Backup_location = @BackupPath,ManualBK_Indicator = @DBManual_Indicator"
                    .Parameters.AddWithValue("@BackupPath", Me.txtDBPath.Text)
                    .Parameters.AddWithValue("@Time_Stamp", Me.dtpScanTime.Value)
                    .Parameters.AddWithValue("@DBAuto_Indicator", mstrDBIndicator)
                    ' The manual indicator comes from txtMnlIndicator's text, which
                    ' cbxAutoBackup_CheckedChanged and binding keep at '1' or '0', not from
                    ' mstrMnlScanIndicator.
                    .Parameters.AddWithValue("@DBManual_Indicator", Me.txtMnlIndicator.Text)
                    .ExecuteNonQuery()
                End With
                If Me.dtpScanTime.Enabled = True Then
                    MessageBox.Show("Please restart iTradeConnect application to activate Daily Backup Schedule.", "Database Backup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                sqlConn.Close()
                sqlComm = Nothing
                sqlConn = Nothing
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageBox.Show("Backup Error: " + ex.Message, "Database Backup", MessageBoxButtons.OK, MessageBoxIcon.Error)

                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                    CLord.Utilities.CLordExceptionEvent.LogNoPrompt(ex)
                End If

                TradEConnectDC.ErrorDatabase.LogException(ex)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region


#Region "Task"


    ''' <summary>
    ''' Shrinks the whole database to leave 10 percent free space, but only when its status is
    ''' Normal; otherwise it only refreshes. The completion message appears in both cases.
    ''' </summary>
    Private Sub DatabaseToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DatabaseToolStripMenuItem.Click
        Dim strDBType As String = CLord.Utilities.CLordRegReader.getDatabaseType
        Dim SrvObj As Microsoft.SqlServer.Management.Smo.Server = New Microsoft.SqlServer.Management.Smo.Server
        Dim dbObj As Microsoft.SqlServer.Management.Smo.Database = New Microsoft.SqlServer.Management.Smo.Database
        Dim strConnstring As String


        If strDBType = "SQLEXPRESS" Then
            strConnstring = CLordRegReader.getConnString(strDBType, "")
            SrvObj.ConnectionContext.ConnectionString = strConnstring
            SrvObj.ConnectionContext.Connect()

            Try
                Dim DBAction As Boolean
                DBAction = True
                If SrvObj.State = SqlSmoState.Existing Then
                    dbObj = SrvObj.Databases(mstrDatabaseName)
                End If
                If DBAction = True And dbObj.Status = DatabaseStatus.Normal Then
                    dbObj.Shrink(10, ShrinkMethod.Default)
                    dbObj.Refresh()
                Else
                    dbObj.Refresh()
                End If
                MessageBox.Show("Shrink Database completed", "Shrink Database", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageBox.Show("Database Shrink Error: " + ex.Message, "Shrink Database", MessageBoxButtons.OK, MessageBoxIcon.Error)

                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                    CLord.Utilities.CLordExceptionEvent.LogNoPrompt(ex)
                End If

                TradEConnectDC.ErrorDatabase.LogException(ex)
            Finally
                Me.Cursor = Cursors.Default
                SrvObj.ConnectionContext.Disconnect()
                bkpProgressbar.Visible = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shrinks the first log file as far as possible: it switches to Simple recovery, shrinks to a
    ''' 0 MB target, then returns to Full. If the status is not Normal or a step throws, the switch
    ''' back is skipped and the database stays in Simple recovery, which Do_DatabaseBackUp then
    ''' refuses to back up.
    ''' </summary>
    Private Sub FilesToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FilesToolStripMenuItem.Click
        Dim strDBType As String = CLord.Utilities.CLordRegReader.getDatabaseType
        Dim SrvObj As Microsoft.SqlServer.Management.Smo.Server = New Microsoft.SqlServer.Management.Smo.Server
        Dim dbObj As Microsoft.SqlServer.Management.Smo.Database = New Microsoft.SqlServer.Management.Smo.Database
        Dim strConnstring As String


        If strDBType = "SQLEXPRESS" Then
            strConnstring = CLordRegReader.getConnString(strDBType, "")
            SrvObj.ConnectionContext.ConnectionString = strConnstring
            SrvObj.ConnectionContext.Connect()

            Try
                Dim DBAction As Boolean
                DBAction = True
                If SrvObj.State = SqlSmoState.Existing Then
                    dbObj = SrvObj.Databases(mstrDatabaseName)
                End If

                dbObj.DatabaseOptions.RecoveryModel = RecoveryModel.Simple
                dbObj.Alter()

                If DBAction = True And dbObj.Status = DatabaseStatus.Normal Then
                    dbObj.LogFiles(0).Shrink(0, ShrinkMethod.Default)

                    dbObj.Refresh()
                    dbObj.DatabaseOptions.RecoveryModel = RecoveryModel.Full
                    dbObj.Alter()
                    dbObj.Refresh()
                Else
                    dbObj.Refresh()
                End If
                MessageBox.Show("Shrink files completed", "Shrink Files", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageBox.Show("Database Shrink files Error: " + ex.Message, "Database Shrink Files", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                    CLord.Utilities.CLordExceptionEvent.LogNoPrompt(ex)
                End If

                TradEConnectDC.ErrorDatabase.LogException(ex)
            Finally
                Me.Cursor = Cursors.Default
                SrvObj.ConnectionContext.Disconnect()
                bkpProgressbar.Visible = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows a splash form. Then, for a non-system database that is not in Simple recovery and has
    ''' Normal status, it rebuilds each table's indexes at fill factor 80, updates statistics,
    ''' shrinks the data (10 percent free) and the log, and returns to Full recovery. Finally
    ''' disposes the splash on every path.
    ''' </summary>
    Private Sub PerformanceTuningToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PerformanceTuningToolStripMenuItem.Click
        Dim strDBType As String = CLord.Utilities.CLordRegReader.getDatabaseType
        Dim SrvObj As Microsoft.SqlServer.Management.Smo.Server = New Microsoft.SqlServer.Management.Smo.Server
        Dim dbObj As Microsoft.SqlServer.Management.Smo.Database = New Microsoft.SqlServer.Management.Smo.Database
        Dim strConnstring As String
        Dim objTable As Table
        Dim x As System.Collections.Specialized.StringCollection = New System.Collections.Specialized.StringCollection
        Dim ii As Integer = 0


        Try

            frmscr = New frmBackupSplash
            frmscr.Show()
            frmscr.lblStatusinfo.Text = "Database Performance Tuning progressing now..."
            frmscr.PaneCaption4.InactiveGradientHighColor = Color.WhiteSmoke
            frmscr.PaneCaption4.InactiveGradientLowColor = Color.WhiteSmoke
            frmscr.Update()

            If strDBType = "SQLEXPRESS" Then
                strConnstring = CLordRegReader.getConnString(strDBType, "")
                SrvObj.ConnectionContext.ConnectionString = strConnstring

                'Make a connection to the database.
                SrvObj.ConnectionContext.Connect()
                Dim DBAction As Boolean
                DBAction = True

                'Determine if the database is an existing database.
                If SrvObj.State = SqlSmoState.Existing Then
                    dbObj = SrvObj.Databases(mstrDatabaseName)
                End If

                'Skip system databases and databases in the simple recovery model.
                If dbObj.IsSystemObject Or dbObj.DatabaseOptions.RecoveryModel = RecoveryModel.Simple Then
                    DBAction = False
                End If


                If DBAction = True And dbObj.Status = DatabaseStatus.Normal Then

                    frmscr.TradeEProgressBar.Value = 0
                    frmscr.TradeEProgressBar.Step = 1
                    frmscr.TradeEProgressBar.Maximum = 100

                    ' The bar steps by 1 per table up to a maximum of 100, and the label shows the
                    ' count of tables so far rather than a true percentage. A table whose rebuild
                    ' throws is skipped without a step.
                    For Each objTable In dbObj.Tables
                        ii = ii + 1
                        Try
                            dbObj.Tables(objTable.Name, objTable.Schema).RebuildIndexes(80)
                            frmscr.lblStatusinfo.Text = "Performance Tuning progressing % " & ii.ToString
                            frmscr.TradeEProgressBar.PerformStep()
                            frmscr.Update()
                        Catch ex As Exception
                        End Try
                    Next

                    ' The bar is then forced to fixed milestones of 75, 85 and 100 however many
                    ' tables there were, and each PerformStep after a milestone adds 1.
                    frmscr.TradeEProgressBar.Value = 75
                    frmscr.lblStatusinfo.Text = "Performance Tuning progressing % 75"
                    frmscr.TradeEProgressBar.PerformStep()
                    frmscr.Update()

                    dbObj.UpdateIndexStatistics()

                    frmscr.TradeEProgressBar.Value = 85
                    frmscr.lblStatusinfo.Text = "Performance Tuning progressing % 85"
                    frmscr.TradeEProgressBar.PerformStep()
                    frmscr.Update()

                    ' Simple recovery is set before both shrinks and Full is restored after them;
                    ' an exception in between leaves the database in Simple, and the Catch only
                    ' shows a failure label.
                    dbObj.DatabaseOptions.RecoveryModel = RecoveryModel.Simple
                    dbObj.Alter()


                    dbObj.Shrink(10, ShrinkMethod.Default)

                    frmscr.TradeEProgressBar.Value = 100
                    frmscr.lblStatusinfo.Text = "Performance Tuning progressing % 100"
                    frmscr.TradeEProgressBar.PerformStep()
                    frmscr.Update()
                    dbObj.LogFiles(0).Shrink(0, ShrinkMethod.Default)
                    dbObj.DatabaseOptions.RecoveryModel = RecoveryModel.Full
                    dbObj.Alter()
                    dbObj.Refresh()
                    frmscr.lblStatusinfo.Text = "Performance Tuning Completed"
                    frmscr.Update()
                    ' The one-second pause keeps the final status readable before Finally disposes
                    ' the splash.
                    System.Threading.Thread.Sleep(1000)
                Else
                    dbObj.Refresh()
                    frmscr.lblStatusinfo.Text = "Performance Tuning Failed."
                    frmscr.Update()
                    System.Threading.Thread.Sleep(1000)
                End If
            End If

        Catch ex As Exception
            frmscr.lblStatusinfo.Text = "Performance Tuning Failed."
            frmscr.Update()
            System.Threading.Thread.Sleep(1000)
        Finally
            SrvObj.ConnectionContext.Disconnect()
            frmscr.Dispose()
        End Try
    End Sub


#End Region

#Region " FormClosing "

    ''' <summary>
    ''' Prompts only when settings changed: Yes saves before the form closes, and No closes without
    ''' saving.
    ''' </summary>
    Private Sub frmDBBackup_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mbolSettingChanged Then
            Dim Ans As DialogResult = MessageBox.Show("The Database Backup Settings has Changed. Do you want to save changes?", "Database Backup", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If Ans = Windows.Forms.DialogResult.Yes Then
                Call UpdateDatabase()
            ElseIf Ans = Windows.Forms.DialogResult.No Then
                Exit Sub
            ElseIf Ans = Windows.Forms.DialogResult.Cancel Then
                eventArgs.Cancel = True
            End If
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Win32 call; passing -1 for both sizes asks Windows to trim the process's working set as far
    ''' as it can.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="SetProcessWorkingSetSize", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function SetProcessWorkingSetSize(ByVal process As IntPtr, ByVal minimumWorkingSetSize As Integer, ByVal maximumWorkingSetSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' Collects garbage and waits for finalizers, then trims the working set of this process and of
    ''' every process with the given name. Any error is ignored, so this cleanup never interrupts
    ''' the caller's Finally block.
    ''' </summary>
    Private Sub FlushMemory()
        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess().Handle, -1, -1)
                Dim procs As Process() = Process.GetProcessesByName("TradEConnect")
                For Each p As Process In procs
                    SetProcessWorkingSetSize(p.Handle, -1, -1)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
