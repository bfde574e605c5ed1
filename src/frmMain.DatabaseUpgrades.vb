' Schema and reference-data upgrades for the main form, each in its own method that reads the
' configured database type and acts only for "SQLEXPRESS" or "SQLite". Most methods exit at once
' when a marker file exists in the system directory. Those that also write the marker do so only
' after their work ends without an exception escaping, so a failed run is tried again on the next
' call. Script-driven upgrades execute a file from the database directory inside one transaction
' and roll back on error, while the column additions probe for the column first.
' PerformTradeNetUpgrade chains the two version 4.1 steps that show the update form, the first
' only after a database backup succeeds.
Option Explicit On
Imports System.Data.SqlClient, System.Data.SQLite
Imports System.IO
Imports System.Text
Imports TradEConnect.General
Imports TradEConnect.XML.undg
Imports CalnoRix.Utilities.CalnoRixRegReader
Imports TradEConnect.BL
Imports TradEConnect.frmTradeNetUpdates
Imports CalnoRix.Windows.Control.Base
Imports MySql.Data

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Database"

    ''' <summary>
    ''' Widens Item_Invoice_Number in ttec_ted_item_certificate to VARCHAR(35) on SQL Server. No
    ''' marker file guards it, so the ALTER is issued on every call.
    ''' </summary>
    Private Sub _AlterItemCertificateInvoiceNumber()

        ' The returned string selects the branch; any value other than the two cases falls through
        ' and the method does nothing.
        Dim strDBType As String = getDatabaseType()

        Select Case strDBType

            Case "SQLEXPRESS"
                Dim strConnString As String = getConnString(strDBType, "")
                Dim mySqlConnection As New SqlConnection(strConnString)

                Dim pSQLCmd As New SqlCommand

                Dim pSQLTransaction As SqlTransaction = Nothing
                Try
                    mySqlConnection.Open()
                    ' The single ALTER runs under this transaction so that a failure can be rolled
                    ' back before the exception is passed on to the caller.
                    pSQLTransaction = mySqlConnection.BeginTransaction()

                    With pSQLCmd
                        .Connection = mySqlConnection
                        .Transaction = pSQLTransaction
                        .CommandType = CommandType.Text
                        .CommandText = "ALTER TABLE ttec_ted_item_certificate ALTER COLUMN Item_Invoice_Number VARCHAR(35);"
                        .ExecuteNonQuery()
                    End With

                    pSQLTransaction.Commit()
                    mySqlConnection.Close()
                    pSQLCmd = Nothing

                Catch ex As SqlException
                    ' Rollback is attempted only when BeginTransaction succeeded, because a
                    ' failure in Open leaves the transaction Nothing. The connection is closed
                    ' before the exception is rethrown.
                    If pSQLTransaction IsNot Nothing Then pSQLTransaction.Rollback()
                    pSQLTransaction = Nothing
                    mySqlConnection.Close()
                    Throw ex
                Catch ex As Exception
                    If pSQLTransaction IsNot Nothing Then pSQLTransaction.Rollback()
                    pSQLTransaction = Nothing
                    mySqlConnection.Close()
                    Throw ex
                End Try

            ' No statement runs for SQLite, so the call returns without changing anything.
            Case "SQLite"

        End Select

    End Sub

    ''' <summary>
    ''' Applies the statement batches in _IncreaseColLenCodeMaintainence.sql from the database
    ''' directory once, using an empty marker file in the system directory to remember completion.
    ''' </summary>
    Private Sub _IncreaseColLenCodeMaintainence()

        ' The marker is checked before the script, so once the marker is written the script is
        ' never read again, even if its contents change.
        If File.Exists(getSystemDirectory() & "_IncreaseColLenCodeMaintainence.txt") = True Then Exit Sub

        Dim strDBType As String = getDatabaseType()
        Dim reader As StreamReader = Nothing
        Dim pSB As StringBuilder = Nothing
        Dim line As String = ""

        Dim FileName As String = getDatabaseDirectory() & "_IncreaseColLenCodeMaintainence.sql"
        ' Without the script nothing is done and no marker is written, so the method looks for the
        ' script again on the next call.
        If File.Exists(FileName) = False Then Exit Sub

        Select Case strDBType

            Case "SQLEXPRESS"
                Dim strConnString As String = getConnString(strDBType, "")
                Dim mySqlConnection As New SqlConnection(strConnString)

                Dim pSQLCmd As New SqlCommand

                Dim pSQLTransaction As SqlTransaction = Nothing

                ' The reader is opened before the Try, and the Finally below closes it whether the
                ' batches succeed or fail.
                reader = New StreamReader(FileName)
                pSB = New StringBuilder

                Try
                    mySqlConnection.Open()
                    pSQLTransaction = mySqlConnection.BeginTransaction()

                    ' Batches are separated by lines that equal GO as read, before trimming. Each
                    ' other line is trimmed and prefixed with a new line. For the lines "ALTER A",
                    ' "GO", "ALTER B", "GO", the first pass sends ALTER A and the second sends
                    ' ALTER B. The third pass reads Nothing at once and leaves.
                    Do
                        pSB = New StringBuilder
                        line = reader.ReadLine
                        ' When ReadLine returns Nothing, VB compares it to "GO" as an empty
                        ' string, so evaluating both sides of the Or does not throw.
                        Do Until line = "GO" Or line Is Nothing
                            pSB.Append(vbNewLine & Trim(line))
                            line = reader.ReadLine
                        Loop

                        ' A batch is sent only when its closing GO has been read. Text after the
                        ' last GO reaches end of file here and is not executed, so each script
                        ' must end with a GO line.
                        If line Is Nothing Then Exit Do

                        ' Each batch gets a new command bound to the same connection and
                        ' transaction, so all batches commit or roll back together.
                        pSQLCmd = New SqlCommand

                        With pSQLCmd
                            .Connection = mySqlConnection
                            .Transaction = pSQLTransaction
                            .CommandType = CommandType.Text
                            .CommandText = pSB.ToString
                            .ExecuteNonQuery()
                        End With

                    Loop Until line Is Nothing

                    ' Commit comes only after every batch has executed. An error in any batch
                    ' rolls back all of them and rethrows.
                    pSQLTransaction.Commit()
                    pSQLCmd = Nothing
                    mySqlConnection.Close()

                Catch ex As SqlException
                    If pSQLTransaction IsNot Nothing Then pSQLTransaction.Rollback()
                    pSQLTransaction = Nothing
                    mySqlConnection.Close()
                    Throw ex
                Catch ex As Exception
                    If pSQLTransaction IsNot Nothing Then pSQLTransaction.Rollback()
                    pSQLTransaction = Nothing
                    mySqlConnection.Close()
                    Throw ex
                Finally
                    If reader IsNot Nothing Then
                        reader.Close()
                    End If
                End Try

            ' SQLite runs nothing here, yet execution still falls through to create the marker
            ' below.
            Case "SQLite"

        End Select
        ' Reached for any database type when no exception escaped. Close releases the stream that
        ' File.Create returns, leaving an empty marker file.
        File.Create(getSystemDirectory() & "_IncreaseColLenCodeMaintainence.txt").Close()

    End Sub

    ''' <summary>
    ''' Same run-once script pattern as the column-length upgrade, reading
    ''' _NewCPCCodesMarch2013.sql, but with a SQLite branch that executes the same GO-separated
    ''' batches.
    ''' </summary>
    Private Sub _NewCPCCodesMarch2013()

        If File.Exists(getSystemDirectory() & "_NewCPCCodesMarch2013.txt") = True Then Exit Sub

        Dim strDBType As String = getDatabaseType()
        Dim reader As StreamReader = Nothing
        Dim pSB As StringBuilder = Nothing
        Dim line As String = ""

        Dim FileName As String = getDatabaseDirectory() & "_NewCPCCodesMarch2013.sql"
        ' A missing script exits before the marker is written, so a later call can still apply the
        ' script once it is present.
        If File.Exists(FileName) = False Then
            Exit Sub
        End If

        Select Case strDBType

            Case "SQLEXPRESS"
                Dim strConnString As String = getConnString(strDBType, "")
                Dim mySqlConnection As New SqlConnection(strConnString)

                Dim pSQLCmd As New SqlCommand

                Dim pSQLTransaction As SqlTransaction = Nothing

                ' As in the column-length upgrade, batches are split on exact GO lines and sent
                ' only when their GO is read.
                reader = New StreamReader(FileName)
                pSB = New StringBuilder

                Try
                    mySqlConnection.Open()
                    pSQLTransaction = mySqlConnection.BeginTransaction()

                    Do
                        pSB = New StringBuilder
                        line = reader.ReadLine
                        Do Until line = "GO" Or line Is Nothing
                            pSB.Append(vbNewLine & Trim(line))
                            line = reader.ReadLine
                        Loop

                        If line Is Nothing Then Exit Do

                        pSQLCmd = New SqlCommand

                        With pSQLCmd
                            .Connection = mySqlConnection
                            .Transaction = pSQLTransaction
                            .CommandType = CommandType.Text
                            .CommandText = pSB.ToString
                            .ExecuteNonQuery()
                        End With

                    Loop Until line Is Nothing

                    pSQLTransaction.Commit()
                    pSQLCmd = Nothing
                    mySqlConnection.Close()

                Catch ex As SqlException
                    If pSQLTransaction IsNot Nothing Then pSQLTransaction.Rollback()
                    pSQLTransaction = Nothing
                    mySqlConnection.Close()
                    Throw ex
                Catch ex As Exception
                    If pSQLTransaction IsNot Nothing Then pSQLTransaction.Rollback()
                    pSQLTransaction = Nothing
                    mySqlConnection.Close()
                    Throw ex
                Finally
                    If reader IsNot Nothing Then
                        reader.Close()
                    End If
                End Try

            ' This branch mirrors the SQL Server one through the SQLite provider types. Its own
            ' transaction keeps all batches together.
            Case "SQLite"
                Dim strConnString As String = getConnString(strDBType, "")
                Dim mySqlConnection As New SQLiteConnection(strConnString)

                Dim pSQLCmd As New SQLiteCommand

                Dim pSQLTransaction As SQLiteTransaction = Nothing

                reader = New StreamReader(FileName)
                pSB = New StringBuilder

                Try
                    mySqlConnection.Open()
                    pSQLTransaction = mySqlConnection.BeginTransaction()

                    Do
                        pSB = New StringBuilder
                        line = reader.ReadLine
                        Do Until line = "GO" Or line Is Nothing
                            ' Unlike the SQL Server branch, lines are appended untrimmed here, so
                            ' leading and trailing whitespace in the script reaches SQLite
                            ' unchanged.
                            pSB.Append(vbNewLine & line)
                            line = reader.ReadLine
                        Loop

                        If line Is Nothing Then Exit Do

                        pSQLCmd = New SQLiteCommand

                        With pSQLCmd
                            .Connection = mySqlConnection
                            .Transaction = pSQLTransaction
                            .CommandType = CommandType.Text
                            .CommandText = pSB.ToString
                            .ExecuteNonQuery()
                        End With

                    Loop Until line Is Nothing

                    ' All batches are committed at once, after the loop has executed each of them.
                    pSQLTransaction.Commit()
                    pSQLCmd = Nothing
                    mySqlConnection.Close()

                Catch ex As SqlException
                    pSQLTransaction.Rollback()
                    pSQLTransaction = Nothing
                    mySqlConnection.Close()
                    Throw ex
                Catch ex As Exception
                    If pSQLTransaction IsNot Nothing Then pSQLTransaction.Rollback()
                    pSQLTransaction = Nothing
                    mySqlConnection.Close()
                    Throw ex
                Finally
                    If reader IsNot Nothing Then
                        reader.Close()
                    End If
                End Try

        End Select

        ' The marker is written after either branch commits. It is also written for any other
        ' database type, where no work was done.
        File.Create(getSystemDirectory() & "_NewCPCCodesMarch2013.txt").Close()

    End Sub

    ''' <summary>
    ''' Runs the system upgrade before the code-maintenance upgrade. Each checks its own marker, so
    ''' either may return at once.
    ''' </summary>
    Private Function PerformTradeNetUpgrade() As Boolean

        TradeNetUpgrade41()
        TradeNetUpgrade41Code()

    End Function

    Public Sub TradeNetUpgrade41()
        ' Nothing in this method creates the marker. Until the marker exists, every call repeats
        ' the backup and the dialog.
        If File.Exists(getSystemDirectory() & "UpdateTradeNetSystemv4.1.txt") Then Exit Sub
        Dim strBakFile As String = String.Empty
        Try
            Dim strDBType As String = getDatabaseType()
            Select Case strDBType
                Case "SQLEXPRESS"
                    ' The upgrade needs backup schedule information. When GetBackupScheduleInfo
                    ' returns False, neither the backup nor the dialog happens.
                    If GetBackupScheduleInfo() = True Then
                        ' A non-empty scheduled backup path is used as the backup target. An empty
                        ' path falls back to the fixed default full-backup file.
                        If AppPublicVariables.mbolScheduleBackupPath.Length > 0 Then
                            strBakFile = AppPublicVariables.mbolScheduleBackupPath
                        Else
                            strBakFile = "C:\Program Files\Microsoft SQL Server\MSSQL.1\MSSQL\Backup\TECSYSTEM_FULL_BACKUP.BAK"
                        End If

                        ' The update dialog opens only after DB_DailySheduleBackUp reports
                        ' success, so a failed backup leaves the database untouched by this
                        ' method.
                        If DB_DailySheduleBackUp(strBakFile, True) = True Then
                            Dim frm As New frmTradeNetUpdates
                            ' ShowDialog blocks until the form closes, so the Update and DoEvents
                            ' calls that follow run only afterwards.
                            frm.ShowDialog()
                            frm.Update()
                            Application.DoEvents()
                            frm = Nothing
                        End If
                    End If
                Case "SQLite"
            End Select
        Catch ex As Exception

        Finally
            ' The empty Catch swallows every exception from the backup or the dialog. The cursor
            ' is reset to the default whether or not anything ran.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Shows the update form for SQL Server databases without taking a backup first. Other database
    ''' types, or an existing marker, make it a no-op, and this method never writes the marker.
    ''' </summary>
    Public Sub TradeNetUpgrade41Code()
        If File.Exists(getSystemDirectory() & "UpdateCodeMaintainencev4.1.txt") Then Exit Sub

        Dim strDBType As String = CalnoRix.Utilities.CalnoRixRegReader.getDatabaseType()

        Select Case strDBType
            Case "SQLEXPRESS"
                Dim frm As New frmTradeNetUpdates
                frm.ShowDialog()
                frm = Nothing

        End Select
    End Sub

#End Region

#Region " Maintenance "

    ''' <summary>
    ''' Adds User_Last_Logout_DateTime to ttec_account and stamps every row with the current time.
    ''' The marker is written only when bolUpgraded has been set.
    ''' </summary>
    Private Sub AlterUserAccountTable_Oct2018()
        If File.Exists(getSystemDirectory() & "AlterUserAccountTable_Oct2018.txt") Then Exit Sub

        ' Starts False. It is set only by a completed SQL Server pass or by a SQLite pass that had
        ' to add the column.
        Dim bolUpgraded As Boolean

        Dim strDBType As String = CalnoRix.Utilities.CalnoRixRegReader.getDatabaseType()

        Select Case strDBType

            Case "SQLEXPRESS"
                Dim strConnString As String = getConnString(strDBType, "")
                Dim mySqlConnection As New SqlConnection(strConnString)
                Dim pSQLCmd As New SqlCommand

                Try
                    mySqlConnection.Open()

                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandType = CommandType.Text
                        ' The IF NOT EXISTS guard makes the ADD a no-op when the column is
                        ' present, so a rerun after a later failure does not fail on the ALTER.
                        .CommandText = "IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE  TABLE_NAME = 'ttec_account' AND COLUMN_NAME IN ('User_Last_Logout_DateTime')) "
                        .CommandText = .CommandText & "ALTER TABLE ttec_account ADD User_Last_Logout_DateTime datetime;"
                        .ExecuteNonQuery()
                    End With

                    ' The command is reused with a 120-second timeout for an UPDATE that touches
                    ' every row. No transaction joins the two steps, so the column can exist
                    ' without the stamp if this step fails.
                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        .CommandText = "UPDATE ttec_account SET User_Last_Logout_DateTime = GETDATE();"
                        .ExecuteNonQuery()
                    End With

                    bolUpgraded = True
                    mySqlConnection.Close()
                    pSQLCmd = Nothing

                Catch ex As SqlException
                    ' A failure closes the connection and rethrows, leaving bolUpgraded False so
                    ' that no marker is written.
                    mySqlConnection.Close()
                    Throw ex

                Catch ex As Exception
                    mySqlConnection.Close()
                    Throw ex
                End Try

            Case "SQLite"
                Dim strConnString As String = getConnString(strDBType, "")
                Dim mySqlConnection As New SQLiteConnection(strConnString)
                Dim pSQLCmd As New SQLiteCommand

                Try
                    mySqlConnection.Open()

                    ' SQLite is probed by selecting the column. If the SELECT succeeds, the column
                    ' exists and nothing else is done.
                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        .CommandText = "SELECT User_Last_Logout_DateTime FROM ttec_account LIMIT 1;"
                        .ExecuteNonQuery()
                    End With

                Catch ex As Exception
                    ' Any exception from the probe, not only a missing column, leads to the ALTER
                    ' and the UPDATE. If either of these fails, its exception escapes after the
                    ' Finally closes the connection.
                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        .CommandText = "ALTER TABLE ttec_account ADD User_Last_Logout_DateTime DATETIME;"
                        .ExecuteNonQuery()
                    End With

                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        ' In SQLite, datetime() with no arguments yields the current UTC time as
                        ' text. GETDATE on SQL Server returns the server's local time.
                        .CommandText = "UPDATE ttec_account SET User_Last_Logout_DateTime = datetime();"
                        .ExecuteNonQuery()
                    End With

                    ' Only this path sets the flag for SQLite. When the column already exists, no
                    ' marker is written and the probe repeats on each call.
                    bolUpgraded = True

                Finally
                    mySqlConnection.Close()
                    mySqlConnection.Dispose()
                    pSQLCmd.Dispose()
                End Try

        End Select

        If bolUpgraded = True Then
            File.Create(getSystemDirectory() & "AlterUserAccountTable_Oct2018.txt").Close()
        End If

    End Sub

    ''' <summary>
    ''' Adds four login-tracking columns to ttec_account and resets them for every account, once per
    ''' marker file.
    ''' </summary>
    Private Sub AlterUserAccountTable()
        If File.Exists(getSystemDirectory() & "AlterUserAccountTable4.1.txt") Then Exit Sub

        Dim bolUpgraded As Boolean

        Dim strDBType As String = CalnoRix.Utilities.CalnoRixRegReader.getDatabaseType()

        Select Case strDBType
            Case "SQLEXPRESS"
                Dim strConnString As String = getConnString(strDBType, "")
                Dim mySqlConnection As New SqlConnection(strConnString)

                Dim pSQLCmd As New SqlCommand

                Try
                    mySqlConnection.Open()

                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        ' The guard skips the ALTER when any of the four listed columns already
                        ' exists. All four are added together only when none of them is present.
                        .CommandText = "IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE  TABLE_NAME = 'ttec_account' AND COLUMN_NAME IN ('User_Login_Status', 'User_Last_Login_DateTime', 'User_Last_Login_HostName', 'User_Last_Login_HostIP')) "
                        .CommandText = .CommandText & "ALTER TABLE ttec_account ADD User_Login_Status SMALLINT, User_Last_Login_DateTime DATETIME, User_Last_Login_HostName varchar(30), User_Last_Login_HostIP varchar(30);"
                        .ExecuteNonQuery()
                    End With


                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        ' Every account is reset to status 0, last login now, and empty host name
                        ' and IP, each time this step runs.
                        .CommandText = "UPDATE ttec_account SET User_Login_Status=0, "
                        .CommandText = .CommandText & "User_Last_Login_DateTime = GETDATE(), "
                        .CommandText = .CommandText & "User_Last_Login_HostName ='', "
                        .CommandText = .CommandText & "User_Last_Login_HostIP = ''"
                        .ExecuteNonQuery()
                    End With

                    mySqlConnection.Close()
                    mySqlConnection.Dispose()
                    pSQLCmd.Dispose()
                    ' bolUpgraded is set only after both statements succeed. The empty Catch below
                    ' swallows any error and leaves it False, so the next call tries again.
                    bolUpgraded = True

                Catch ex As Exception
                Finally
                    mySqlConnection.Close()
                    mySqlConnection.Dispose()
                End Try

            Case "SQLite"
                Dim strConnString As String = getConnString(strDBType, "")
                Dim mySqlConnection As New SQLiteConnection(strConnString)

                Dim pSQLCmd As New SQLiteCommand

                Try
                    mySqlConnection.Open()

                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        ' The probe names all four columns, so it fails when any one of them is
                        ' missing.
                        .CommandText = "SELECT User_Login_Status, User_Last_Login_DateTime, User_Last_Login_HostName, User_Last_Login_HostIP FROM ttec_account LIMIT 1"
                        .ExecuteNonQuery()
                    End With

                Catch ex As Exception
                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        ' The four ALTER statements are sent to SQLite as one semicolon-separated
                        ' command text and executed in order.
                        .CommandText = "ALTER TABLE ttec_account ADD User_Login_Status SMALLINT;"
                        .CommandText = .CommandText & "ALTER TABLE ttec_account ADD User_Last_Login_DateTime DATETIME;"
                        .CommandText = .CommandText & "ALTER TABLE ttec_account ADD User_Last_Login_HostName varchar(30);"
                        .CommandText = .CommandText & "ALTER TABLE ttec_account ADD User_Last_Login_HostIP varchar(30);"
                        .ExecuteNonQuery()
                    End With

                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        ' The '0' is text, but SQLite stores it as the integer 0 because a
                        ' SMALLINT column has integer affinity.
                        .CommandText = "UPDATE ttec_account SET User_Login_Status = '0', "
                        .CommandText = .CommandText & "User_Last_Login_DateTime = datetime(), "
                        .CommandText = .CommandText & "User_Last_Login_HostName ='', "
                        .CommandText = .CommandText & "User_Last_Login_HostIP = ''"
                        .ExecuteNonQuery()
                    End With

                    ' Set only when the columns had to be added. A successful probe leaves no
                    ' marker, so the probe runs again on later calls.
                    bolUpgraded = True
                Finally
                    mySqlConnection.Close()
                    mySqlConnection.Dispose()
                    pSQLCmd.Dispose()
                End Try

        End Select

        If bolUpgraded = True Then
            File.Create(getSystemDirectory() & "AlterUserAccountTable4.1.txt").Close()
        End If

    End Sub

    ''' <summary>
    ''' Adds the Duty_Exemption_Indicator tinyint column to ttec_ted_header, once per marker file.
    ''' </summary>
    Private Sub AlterHeaderTable()
        If File.Exists(getSystemDirectory() & "AlterHeaderTable4.1.txt") Then Exit Sub

        Dim bolUpgraded As Boolean

        Dim strDBType As String = CalnoRix.Utilities.CalnoRixRegReader.getDatabaseType()

        Select Case strDBType
            Case "SQLEXPRESS"
                Dim strConnString As String = getConnString(strDBType, "")
                Dim mySqlConnection As New SqlConnection(strConnString)

                Dim pSQLCmd As New SqlCommand

                Try
                    mySqlConnection.Open()

                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        ' The closing parenthesis of the guard is followed directly by ALTER,
                        ' which SQL Server parses as the guarded statement, so the column is added
                        ' only when absent.
                        .CommandText = "IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'ttec_ted_header' AND COLUMN_NAME = 'Duty_Exemption_Indicator')"
                        .CommandText = .CommandText & "ALTER TABLE ttec_ted_header ADD Duty_Exemption_Indicator tinyint;"
                        .ExecuteNonQuery()
                    End With

                    mySqlConnection.Close()
                    mySqlConnection.Dispose()
                    pSQLCmd.Dispose()
                    ' Set only after the guarded ALTER succeeds. The empty Catch leaves it False,
                    ' so no marker is written and the next call tries again.
                    bolUpgraded = True

                Catch ex As Exception
                Finally
                    mySqlConnection.Close()
                    mySqlConnection.Dispose()
                End Try

            Case "SQLite"
                Dim strConnString As String = getConnString(strDBType, "")
                Dim mySqlConnection As New SQLiteConnection(strConnString)

                Dim pSQLCmd As New SQLiteCommand

                Try
                    mySqlConnection.Open()

                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        ' The probe succeeds when the column exists, and then the method ends
                        ' without writing a marker.
                        .CommandText = "SELECT Duty_Exemption_Indicator FROM ttec_ted_header LIMIT 1"
                        .ExecuteNonQuery()
                    End With

                Catch ex As Exception
                    With pSQLCmd
                        .Connection = mySqlConnection
                        .CommandTimeout = 120
                        ' SQLite accepts tinyint as a type name and gives the column integer
                        ' affinity.
                        .CommandText = "ALTER TABLE ttec_ted_header ADD Duty_Exemption_Indicator tinyint"
                        .ExecuteNonQuery()
                    End With

                    bolUpgraded = True
                Finally
                    mySqlConnection.Close()
                    mySqlConnection.Dispose()
                    pSQLCmd.Dispose()
                End Try

        End Select

        If bolUpgraded = True Then
            File.Create(getSystemDirectory() & "AlterHeaderTable4.1.txt").Close()
        End If

    End Sub

    ''' <summary>
    ''' Applies the statements in UpdateHSCodeExciseRate022011.txt, one per line and all in a single
    ''' transaction, then writes the UpdateExciseDutyFeb2012 marker.
    ''' </summary>
    Private Sub UpdateExciseDutyFeb2012()

        If File.Exists(getSystemDirectory() & "UpdateExciseDutyFeb2012.txt") = True Then Exit Sub

        Dim strDBType As String = getDatabaseType()
        Dim reader As StreamReader = Nothing
        Dim line As String = ""

        ' The source file is read from the database directory under a different name from the
        ' marker, which lives in the system directory.
        If File.Exists(getDatabaseDirectory() & "UpdateHSCodeExciseRate022011.txt") = False Then Exit Sub

        Try
            Select Case strDBType
                Case "SQLEXPRESS"
                    Dim strConnString As String = getConnString(strDBType, "")
                    Dim mySqlConnection As New SqlConnection(strConnString)

                    Dim pSQLCmd As New SqlCommand

                    Dim pSQLTransaction As SqlTransaction = Nothing

                    reader = New StreamReader(getDatabaseDirectory() & "UpdateHSCodeExciseRate022011.txt")

                    Try
                        mySqlConnection.Open()
                        pSQLTransaction = mySqlConnection.BeginTransaction()

                        ' Each line is sent as its own complete statement, with no GO splitting.
                        ' For a file of three UPDATE lines, three commands run, and the fourth
                        ' ReadLine returns Nothing and ends the loop.
                        Do
                            line = reader.ReadLine
                            If line Is Nothing Then Exit Do


                            pSQLCmd = New SqlCommand

                            With pSQLCmd
                                .Connection = mySqlConnection
                                .Transaction = pSQLTransaction
                                .CommandType = CommandType.Text
                                .CommandText = line.ToString
                                .ExecuteNonQuery()
                            End With

                        Loop Until line Is Nothing

                        ' All lines commit together, so a failing line rolls back every line
                        ' before it.
                        pSQLTransaction.Commit()
                        pSQLCmd = Nothing
                        mySqlConnection.Close()

                    Catch ex As SqlException
                        If pSQLTransaction IsNot Nothing Then pSQLTransaction.Rollback()
                        pSQLTransaction = Nothing
                        mySqlConnection.Close()
                        Throw ex
                    Catch ex As Exception
                        If pSQLTransaction IsNot Nothing Then pSQLTransaction.Rollback()
                        pSQLTransaction = Nothing
                        mySqlConnection.Close()
                        Throw ex
                    Finally

                        If reader IsNot Nothing Then
                            reader.Close()
                        End If

                    End Try

                Case "SQLite"
                    Dim strConnString As String = getConnString(strDBType, "")
                    Dim mySqlConnection As New SQLiteConnection(strConnString)

                    Dim pSQLCmd2 As New SQLiteCommand

                    Dim pSQLTransaction As SQLiteTransaction = Nothing

                    ' The SQLite branch reads the same file line by line through SQLite provider
                    ' types under one transaction.
                    reader = New StreamReader(getDatabaseDirectory() & "UpdateHSCodeExciseRate022011.txt")

                    Try
                        mySqlConnection.Open()
                        pSQLTransaction = mySqlConnection.BeginTransaction()

                        Do
                            line = reader.ReadLine
                            If line Is Nothing Then Exit Do

                            pSQLCmd2 = New SQLiteCommand

                            With pSQLCmd2
                                .Connection = mySqlConnection
                                .Transaction = pSQLTransaction
                                .CommandType = CommandType.Text
                                .CommandText = line.ToString
                                .ExecuteNonQuery()
                            End With

                        Loop Until line Is Nothing

                        ' The SQLite changes commit only after every line has executed.
                        pSQLTransaction.Commit()
                        pSQLCmd2 = Nothing
                        mySqlConnection.Close()

                    Catch ex As SqlException
                        pSQLTransaction.Rollback()
                        pSQLTransaction = Nothing
                        mySqlConnection.Close()
                        Throw ex
                    Catch ex As Exception
                        If pSQLTransaction IsNot Nothing Then pSQLTransaction.Rollback()
                        pSQLTransaction = Nothing
                        mySqlConnection.Close()
                        Throw ex
                    Finally

                        If reader IsNot Nothing Then
                            reader.Close()
                        End If

                    End Try

            End Select

            ' Reached only when the chosen branch returned normally. The inner handlers roll back
            ' and rethrow, and the empty outer Catch swallows the error, so on failure no marker
            ' is written and the next call tries again without reporting anything.
            File.Create(getSystemDirectory() & "UpdateExciseDutyFeb2012.txt").Close()

        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
