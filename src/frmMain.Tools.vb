Imports System.IO
Imports CalnoRix.Utilities
Imports TradEConnectDC

' frmMain's tool-strip jobs: the Tools/Utilities items and the Reports items.
Partial Public Class frmMain

#Region "Tools/Utilities"
    ''' <summary>
    ''' The dialog is created before the Try so the Finally block can dispose it on every path.
    ''' FlushMemory then runs after success and after errors alike.
    ''' </summary>
    Private Sub tsmItemDatabaseBackup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemDatabaseBackup.Click
        Dim frm As New frmDBBackup
        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.ReadDefaultPath = CheckDefaultPath
            ' Bind_Controls runs only after the company number, user ID and default path are
            ' assigned, so whatever it binds can already read them.
            frm.Bind_Controls()
            frm.ShowDialog()
            ' The schedule may have changed: re-arm the backup timer from it.
            GetBackupScheduleInfo()
        Catch ex As Exception
            ShowToolError(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' The archive dialog lives in the form-level field frmArchive. It is replaced by a new
    ''' instance on each click and disposed once ShowDialog returns. Company number and user ID come
    ''' from the status bar panels at that moment.
    ''' </summary>
    Private Sub tsmArchive_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmArchive.Click
        Try
            frmArchive = New CalnoRix.ArchiveRestore.frmArchive
            frmArchive.DisplayCRNumber = sbarPanCRNumber.Text
            frmArchive.DisplayUserID = sbarPanUserID.Text
            frmArchive.ShowDialog()
            frmArchive.Dispose()
        Catch ex As Exception
            ShowToolError(ex)
        End Try
    End Sub

    Private Sub tsmRestore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmRestore.Click
        Try
            ' Same pattern as Archive, using the frmRestore field and the frmRetsore type as
            ' named.
            frmRestore = New CalnoRix.ArchiveRestore.frmRetsore
            frmRestore.DisplayCRNumber = sbarPanCRNumber.Text
            frmRestore.DisplayUserID = sbarPanUserID.Text
            frmRestore.ShowDialog()
            frmRestore.Dispose()
        Catch ex As Exception
            ShowToolError(ex)
        End Try
    End Sub

    Private Sub tsmItemPrinterSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemPrinterSetup.Click
        Try
            ' The dialog's result is not examined here, so whatever settings it keeps are left to
            ' the dialog object itself.
            TradeConnectPrintDlg.ShowDialog()
        Catch ex As Exception
            ShowToolError(ex)
        End Try
    End Sub

    Private Sub tsmPurgeTempFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmPurgeTempFiles.Click
        ' Unlike the other purge items, this asks no confirmation and has no Try. The success
        ' message appears only if both the cleanup and the audit write return normally.
        Startup_CleanTempFiles()
        WriteToolAudit("Purge Temp File", "Purged the temporary files")
        MessageBox.Show("The temporary files have been deleted.", "Purge Files", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub tsmPurgeEventLogFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmPurgeEventLogFiles.Click
        ' Any answer other than Yes, including closing the box, leaves both files untouched.
        If MessageBox.Show("Delete the event log and error files?", "Purge Files", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        Try
            PurgeEventLogFiles()
            MessageBox.Show("The event log and error files have been deleted.", "Purge Files", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ShowToolError(ex)
        End Try
    End Sub

    ''' <summary>Deletes the program's event log file and error file in the system directory; raises EventLogCleared.</summary>
    Private Sub PurgeEventLogFiles()
        ' Each path is the system directory joined directly to the file name, so that directory
        ' string must end with a separator. File.Delete ignores a file that is already absent. Any
        ' other failure on the first file stops the loop before the second is tried.
        For Each strFile As String In New String() {CalnoRixExceptionEvent.EVENTLOGFILENAME, ERRORFILENAME}
            File.Delete(CalnoRixRegReader.getSystemDirectory() & strFile)
        Next
        ' The event fires only after both deletions succeed. The audit record follows the event,
        ' so an exception from a handler skips the audit.
        RaiseEvent EventLogCleared(Me, EventArgs.Empty)
        WriteToolAudit("Purge EventLog File", "Purged the event log and error files")
    End Sub

    Private Sub tsmPurgeAuditTrailLogsFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmPurgeAuditTrailLogsFiles.Click
        If MessageBox.Show("Delete every audit trail record?", "Purge Files", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        Try
            ' PurgeAuditTrail runs while the message text is built. The number shown is the count
            ' of rows deleted and excludes the new audit row.
            MessageBox.Show(PurgeAuditTrail() & " audit trail record(s) deleted.", "Purge Files", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ShowToolError(ex)
        End Try
    End Sub

    ''' <summary>Deletes the audit-trail rows, then records the purge as the first row of the new trail; returns how many went.</summary>
    Private Function PurgeAuditTrail() As Integer
        ' The DELETE has no WHERE clause, so it removes every row in the table, whatever company
        ' or user wrote it.
        Dim intRows As Integer = DBHelper.ExecuteNonQuery("DELETE FROM ttec_audit_trail")
        ' Written after the delete, this becomes the trail's only row. For example, 250 rows
        ' deleted leaves one row reading "Purged 250 audit trail record(s)". If this write throws,
        ' the rows are already gone and the caller reports the error.
        WriteToolAudit("Purge AuditTrailLog File", "Purged " & intRows & " audit trail record(s)")
        Return intRows
    End Function

    Private Sub tsmItemPermitDeletion_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemPermitDeletion.Click
        ' The date dialog is built in code each time, with no designer form. The picker starts one
        ' year before today, and AddYears(-1) on 29 February gives 28 February.
        Dim frm As New Form
        Dim dtpDate As New DateTimePicker
        Dim btnDelete As New Button
        Dim btnCancel As New Button
        Dim lblDate As New Label
        frm.Text = "Deletion by Date"
        frm.FormBorderStyle = FormBorderStyle.FixedDialog
        frm.MaximizeBox = False
        frm.MinimizeBox = False
        frm.StartPosition = FormStartPosition.CenterParent
        frm.ClientSize = New Size(340, 80)
        dtpDate.Format = DateTimePickerFormat.Short
        dtpDate.Value = Date.Today.AddYears(-1)
        dtpDate.Bounds = New Rectangle(230, 12, 100, 20)
        btnDelete.Text = "&Delete"
        ' Setting DialogResult on the buttons closes the form with that result. AcceptButton and
        ' CancelButton below map Enter and Esc to them.
        btnDelete.DialogResult = DialogResult.OK
        btnDelete.Bounds = New Rectangle(174, 45, 75, 25)
        btnCancel.Text = "&Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Bounds = New Rectangle(255, 45, 75, 25)
        lblDate.Text = "Delete declarations created before:"
        lblDate.Bounds = New Rectangle(10, 15, 215, 20)
        frm.Controls.AddRange(New Control() {lblDate, dtpDate, btnDelete, btnCancel})
        frm.AcceptButton = btnDelete
        frm.CancelButton = btnCancel
        Try
            ' Deletion needs two approvals: OK on the date dialog, then Yes on the warning.
            If frm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            If MessageBox.Show("Delete the declarations created before " & dtpDate.Value.ToShortDateString & "? They cannot be restored.", _
                               "Deletion by Date", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
            ' The wait cursor is reset on the success path and in the Catch. The early Exit Sub
            ' lines run before it is set and need no reset.
            Me.Cursor = Cursors.WaitCursor
            ' .Date passes midnight at the start of the chosen day as the cutoff, dropping any
            ' time of day the picker holds.
            Dim intCount As Integer = DeleteDeclarationsByDate(dtpDate.Value.Date)
            Me.Cursor = Cursors.Default
            MessageBox.Show(intCount & " declaration(s) deleted.", "Deletion by Date", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ShowToolError(ex)
        Finally
            ' Disposing the form also disposes the label, picker and buttons added to its
            ' Controls.
            frm.Dispose()
        End Try
    End Sub

    ''' <summary>Deletes the company's declarations created before dteBefore from every declaration table, as Archive does; returns how many.</summary>
    Private Function DeleteDeclarationsByDate(ByVal dteBefore As Date) As Integer
        Dim intCount As Integer
        ' The table list and the delete routine are shared members of the archive form, so this
        ' tool and Archive act on the same tables.
        Dim lstTables As List(Of String) = CalnoRix.ArchiveRestore.frmArchive.DeclarationTables()
        ' Every table is deleted inside one transaction. If any step throws, Commit is never
        ' reached and the Using block disposes the transaction uncommitted. The transaction is
        ' disposed before the connection.
        Using objConn As IDbConnection = DBHelper.OpenConnection(), objTrans As IDbTransaction = objConn.BeginTransaction()
            intCount = CalnoRix.ArchiveRestore.frmArchive.DeleteDeclarations(lstTables, dteBefore, sbarPanCRNumber.Text, objConn, objTrans)
            objTrans.Commit()
        End Using
        ' The audit record is written after the commit and outside the transaction. If this write
        ' fails, the deletion stays committed.
        WriteToolAudit("Deletion By Date", "Deleted " & intCount & " declaration(s) created before " & dteBefore.ToShortDateString)
        Return intCount
    End Function

    Private Sub tsmHouseKeepOldExchangeRate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmHouseKeepOldExchangeRate.Click
        Try
            Dim intRows As Integer = PnlOldCurrencyExchangeRate1.DeleteOldExchangeRates()
            ' The list is reloaded after the delete so the panel shows only the rates that remain.
            LoadListOldCurrencyExchangeRate()
            WriteToolAudit("Delete Old ExchangeRates", "Deleted " & intRows & " old exchange rate(s)")
            MessageBox.Show(intRows & " old exchange rate(s) deleted.", "Purge Files", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ShowToolError(ex)
        End Try
    End Sub

    Private Sub GetPermitsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GetPermitsToolStripMenuItem.Click
        Try
            ' The form is never shown. GetPermits runs on it directly, and the Using block
            ' disposes it before navigation.
            Using frm As New frmCalnoRixDataIntegration
                frm.DisplayCRNumber = sbarPanCRNumber.Text
                frm.DisplayUserID = sbarPanUserID.Text
                frm.DisplayMailboxID = sbarPanMailboxID.Text
                frm.GetPermits()
            End Using
            ' Navigation happens only when GetPermits returns without throwing.
            Navigate("TradeNet Messages")
        Catch ex As Exception
            ShowToolError(ex)
        End Try
    End Sub

    Private Sub tsmItemChangeProgramPassword_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemChangeProgramPassword.Click
        LoadChangeProgramPassword()
    End Sub

    ''' <summary>
    ''' A new Reports object is made for each record. Company number and user ID are read from the
    ''' status bar panels at the moment of writing.
    ''' </summary>
    Private Sub WriteToolAudit(ByVal strModule As String, ByVal strText As String)
        Call New CalnoRix.Reports.Reports().Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, strModule, strText)
    End Sub

    Private Sub ShowToolError(ByVal ex As Exception)
        ' The message box comes first and blocks, so logging waits until the user dismisses it.
        ' The local event log is written only for administrators, while the database log is
        ' written for every user.
        MessageBox.Show("TradeConnect Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
            CalnoRixExceptionEvent.Log(ex)
        End If
        ErrorDatabase.LogException(ex)
    End Sub
#End Region

#Region "Reports"
    ''' <summary>The Code Maintenance and Reports buttons drop down on hover, as the other buttons of their strip.</summary>
    Private Sub tsbCodeMaintenance_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles tsbCodeMaintenance.MouseHover, tsbReports.MouseHover
        ' Both handled buttons must be ToolStripSplitButtons, or this cast throws
        ' InvalidCastException.
        CType(sender, ToolStripSplitButton).ShowDropDown()
    End Sub

    Private Sub tsmItemDeclarationPendingAlertReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemDeclarationPendingAlertReport.Click
        LoadReplyStatus()
    End Sub

    ''' <summary>
    ''' Submitted Declaration and Message Sent share this handler and open the same report.
    ''' </summary>
    Private Sub tsmItemSubmittedDeclaration_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemSubmittedDeclaration.Click, tsmItemMessageSent.Click
        LoadSubmittedDeclarationReport()
    End Sub

    Private Sub tsmItemMessageReceived_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemMessageReceived.Click
        ' Message Received opens the in-tray explorer rather than a report form.
        LoadInTrayExplorer("0", "INTRAY")
    End Sub

    Private Sub tsmItemGSTDutyPayment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemGSTDutyPayment.Click
        LoadGSTDutyReport()
    End Sub

    Private Sub tsmItemAuditTrail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemAuditTrail.Click
        LoadAuditTrailReport()
    End Sub

    Private Sub tsmItemUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemUpdate.Click
        LoadUpdateReport()
    End Sub

    Private Sub tsmItemUserStatistics_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemUserStatistics.Click
        LoadUserStatisticsReport()
    End Sub

    ''' <summary>
    ''' Each remaining report item maps one-to-one to a loader method of frmMain, with no error
    ''' handling of its own here.
    ''' </summary>
    Private Sub tsmItemConditionaNonConditionalPermitMessageReports_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemConditionaNonConditionalPermitMessageReports.Click
        LoadPermitConditionsReport()
    End Sub
#End Region
End Class
