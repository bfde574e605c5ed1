Imports System.Data.OleDb 'Import the OLEDB provider for Until Database Connection
Imports System.Data.OleDb.OleDbException 'Using OleDbException from OleDbProvider
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports CalnoRixExcelUtilities

Partial Public Class frmCodeUpdates
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Two paths start work from here: live mode checks that the update server answers, then starts
    ''' DownloadWorker to fetch the workbooks, while manual mode validates one workbook picked by
    ''' the user, then starts UpdateWorker to import it. If neither radio button is checked, the
    ''' click does nothing.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        If rbLive.Checked = True Then
            Me.Cursor = Cursors.WaitCursor
            lblStatusinfo.Text = "Connecting to internet..."
            lblStatusinfo.Update()
            Me.Invalidate()
            ' Reachability is tested only against the first workbook's address. On failure the
            ' method returns before any worker starts, so the buttons keep their current state and
            ' the user can retry.
            If IsConnectionAvailable("http://www.codeupdates.example/tradenet/codes/AllProductCode.xls") = False Then
                Me.Cursor = Cursors.Default
                lblStatusinfo.Text = "You are not connected to the internet." _
                & vbCrLf & "Please have an internet connection before you can updates the Codes."
                lblStatusinfo.Update()
                Me.Invalidate()
                Exit Sub
            Else
                Me.Cursor = Cursors.Default
                ' BackgroundWorker.RunWorkerAsync throws InvalidOperationException if the worker
                ' is already busy, so Update stays disabled until the run finishes. Cancel stays
                ' enabled so the download can be stopped through btnCancel_Click.
                btnUpdate.Enabled = False
                btnCancel.Enabled = True
                TradeEProgressBar.Visible = True
                lblStatusinfo.Text = "Download Code Processing..."
                ' DownloadWorker_DoWork runs off the UI thread and reaches the form only through
                ' Invoke calls.
                DownloadWorker.RunWorkerAsync()
            End If

        ElseIf rbManual.Checked = True Then
            Dim mblnSuccessLoad As Boolean

            If OpenFiledlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                mstrImportFilePath = OpenFiledlg.FileName
                ' Besides returning True or False, fn_VerifyExcelDataFile records which table the
                ' sheet belongs to by setting one mstrImport* marker. UpdateWorker_DoWork reads
                ' that marker to choose the name the file is copied under and the block that
                ' imports it.
                mblnSuccessLoad = fn_VerifyExcelDataFile(mstrImportFilePath)
                If mblnSuccessLoad = False Then
                    MessageBox.Show("Invalid Excel File!. Please check and Import Valid File.", "Error : Validate Excel File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Else
                    TradeEProgressBar.Visible = True
                    TradeEProgressBar.Value = 0
                    ' Marquee style is used because the import reports no percentage while it
                    ' runs.
                    TradeEProgressBar.Style = ProgressBarStyle.Marquee
                    TradeEProgressBar.Update()
                    lblDownload.Text = ""

                    btnUpdate.Enabled = False
                    ' In manual mode both buttons stay disabled until
                    ' UpdateWorker_RunWorkerCompleted enables them again.
                    btnCancel.Enabled = False
                    lblStatusinfo.Text = "Code Updates Processing..."
                    Me.Invalidate()

                    UpdateWorker.WorkerReportsProgress = True
                    ' BackgroundWorker.CancelAsync throws InvalidOperationException unless
                    ' WorkerSupportsCancellation is True, and UpdateWorker.CancelAsync is called
                    ' both from btnCancel_Click and from the local fn_DirectFetchExcelFile on a
                    ' read error.
                    UpdateWorker.WorkerSupportsCancellation = True
                    UpdateWorker.RunWorkerAsync()
                End If
            Else
                ' The dialog was dismissed, so the path and every table marker are cleared;
                ' otherwise a later run could import a stale selection.
                mstrImportFilePath = ""
                mstrImportCASCCode = ""
                mstrImportCountryCode = ""
                mstrImportCPCCode = ""
                mstrImportHSCode = ""
                mstrImportPortCode = ""
                mstrImportSGPlaceCode = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requests cancellation of both workers, deletes the listed workbook names from the database
    ''' directory, then closes the form. The close is skipped while DownloadWorker is still busy,
    ''' because its loop must first see CancellationPending, delete its partial file and report
    ''' through DownloadComplete.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            DownloadWorker.CancelAsync()
            UpdateWorker.CancelAsync()

            ' Only the exact names in the Select Case are deleted; any other .xls file in the
            ' directory returned by getDatabaseDirectory is left in place.
            Dim Dir_Var As New DirectoryInfo(CalnoRix.Utilities.CalnoRixRegReader.getDatabaseDirectory())
            Dim Files() As FileInfo
            'Will get all the xLs files in the directory
            Files = Dir_Var.GetFiles("*.xls")
            Dim i As FileInfo

            'Now you can use the files variable to do the operations on the files.
            For Each i In Files
                Select Case i.Name
                    Case "CASCProductCode.xls", "CountryCode.xls", "CustomsProcedureCode.xls", "HSCode.xls", "PortCode.xls", "SGPlaceCode.xls"
                        i.Delete()
                End Select
            Next

            If Not DownloadWorker.IsBusy Then
                Me.Close()
            End If
        Catch ex As Exception
            ' Any exception during cancellation or file deletion still closes the form, so a
            ' locked or missing file cannot keep the dialog open.
            Me.Close()
        End Try
    End Sub

    Private Sub rbManual_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbManual.Click
        ' The two radio buttons are kept mutually exclusive by hand: each click handler checks its
        ' own button, unchecks the other and sets the matching hint in lblStatusinfo.
        rbManual.Checked = True
        If rbManual.Checked Then
            lblStatusinfo.Text = "Click Update Now button to select File and Updates."
            rbLive.Checked = False
        End If
    End Sub

    Private Sub rbLive_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbLive.Click
        rbLive.Checked = True
        If rbLive.Checked Then
            lblStatusinfo.Text = "To Click Update Now button to start Live Updates."
            rbManual.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when a complete request to strURI gets a response. Failures inside
    ''' GetResponse, including DNS errors, timeouts and HTTP error statuses that surface as
    ''' WebException, return False. A malformed address throws from the Uri constructor, which sits
    ''' outside the Try, so that error goes to the caller.
    ''' </summary>
    Public Function IsConnectionAvailable(ByVal strURI As String) As Boolean
        'Check The Availablity of Internet or Connection Server
        Dim objURI As New Uri(strURI)

        Dim wreq As WebRequest = WebRequest.Create(objURI)
        Dim wresp As WebResponse

        Try
            ' The body is never read; the response is closed at once, so only the status matters.
            wresp = wreq.GetResponse()
            wresp.Close()
            wreq = Nothing

            Return True
        Catch objException As Exception
            wresp = Nothing
            wreq = Nothing

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Downloads the six workbooks in order, one pass per value of injLoop from 1 to 6, with GoTo
    ''' StartLoop starting the next pass. Each pass stores its target in the form fields URL and
    ''' whereToSave, streams the file in 4096-byte chunks and reports progress through ChangeTexts.
    ''' Every exit other than the successful sixth pass calls DownloadComplete with True; only the
    ''' end of the sixth passes False.
    ''' </summary>
    Private Sub DownloadWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles DownloadWorker.DoWork
        Dim injLoop As Integer = 1

StartLoop:
        Select Case injLoop
            Case 1
                URL = "http://www.codeupdates.example/tradenet/codes/AllProductCode.xls"
                whereToSave = mstrDatabasePath & "AllProductCode.xls"
                mstrDownloadingFileNameInfo = "CASCProductCode..."
            Case 2
                ' Country and port codes share one workbook, so cases 2 and 5 fetch the same file
                ' to the same path, and the second download overwrites the first.
                URL = "http://www.codeupdates.example/tradenet/codes/CountryPortCode.xls"
                whereToSave = mstrDatabasePath & "CountryPortCode.xls"
                mstrDownloadingFileNameInfo = "CountryCode..."
            Case 3
                URL = "http://www.codeupdates.example/tradenet/codes/CustomsProcedureCode.xls"
                whereToSave = mstrDatabasePath & "CustomsProcedureCode.xls"
                mstrDownloadingFileNameInfo = "CustomsProcedureCode..."
            Case 4
                URL = "http://www.codeupdates.example/tradenet/codes/HSCode.xls"
                ' The remote HSCode.xls is saved locally as AllHSCode.xls, the name that
                ' UpdateWorker_DoWork looks for.
                whereToSave = mstrDatabasePath & "AllHSCode.xls"
                mstrDownloadingFileNameInfo = "HSCode..."
            Case 5
                URL = "http://www.codeupdates.example/tradenet/codes/CountryPortCode.xls"
                whereToSave = mstrDatabasePath & "CountryPortCode.xls"
                mstrDownloadingFileNameInfo = "PortCode..."
            Case 6
                URL = "http://www.codeupdates.example/tradenet/codes/SGPlaceCode.xls"
                whereToSave = mstrDatabasePath & "SGPlaceCode.xls"
                mstrDownloadingFileNameInfo = "SGPlaceCode..."
        End Select

        Dim uriHandle As New Uri(URL)
        Dim requestHandle As WebRequest
        Dim responseHandle As WebResponse

        ' A failure to get a response stops the whole sequence. Files already downloaded in
        ' earlier passes stay on disk, and DownloadComplete receives True.
        Try
            requestHandle = HttpWebRequest.Create(uriHandle)
            responseHandle = requestHandle.GetResponse()
        Catch ex As Exception
            requestHandle = Nothing
            responseHandle = Nothing

            MessageBox.Show("An error occurred while downloading file. Possibe causes:" _
               & ControlChars.NewLine & "1) File doesn't exist" _
               & ControlChars.NewLine & "2) Remote server error", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Dim dlde As New DownloadCompleteSafe(AddressOf DownloadComplete)
            Invoke(dlde, True)
            Return
        End Try

        ' ContentLength is -1 when the server sends no length, which is why the percentage at the
        ' read step is guarded by fileSize > 0.
        Dim fileSize As Long = responseHandle.ContentLength
        Dim bufferSize As Integer

        Dim ncte As New ChangeTextsSafe(AddressOf ChangeTexts)
        ' Invoke runs ChangeTexts on the UI thread and blocks this thread until it returns. The
        ' first call shows the size with zero bytes read, zero percent and zero speed.
        Invoke(ncte, fileSize, 0, 0, 0)

        ' FileMode.Create truncates an existing file of the same name, so each download replaces
        ' the previous copy.
        Dim fs As New FileStream(whereToSave, FileMode.Create)
        'Initialize stopwatch object
        Dim stopWatch As New Stopwatch()
        Dim speed As Double = -1
        Dim count As Integer = 0

        Dim downloadedAmount As Long = 0

        Dim readTimes As Integer = 0

        Try
            ' Each pass checks for cancellation, reads up to 4096 bytes, reports the running
            ' totals, stops on a zero-byte read and otherwise writes the chunk.
            Do
                'Is cancel pending, then break the loop
                If DownloadWorker.CancellationPending = True Then
                    Exit Do
                End If

                'Start stopwatch
                stopWatch.Start()

                Dim buffer As Byte() = New Byte(4096 - 1) {}
                bufferSize = responseHandle.GetResponseStream().Read(buffer, 0, 4096)
                ' readTimes holds the running total of bytes read, not a count of reads.
                readTimes += bufferSize

                'Calculate percentage (0 while the server gives no length)
                Dim percent As Short = 0
                ' VB's / operator is floating-point division and CShort rounds. For example, 8192
                ' bytes of a 20000-byte file gives 8192 * 100 / 20000 = 40.96, which becomes 41.
                If fileSize > 0 Then percent = CShort(readTimes * 100L / fileSize)
                'Change texts
                Invoke(ncte, fileSize, readTimes, percent, speed)

                ' A zero-byte read marks the end of the response stream. The report just above has
                ' already sent the final totals, so a file whose length matches ContentLength ends
                ' at 100 percent.
                If bufferSize = 0 Then
                    Exit Do
                End If

                fs.Write(buffer, 0, bufferSize)

                'Stop stopwatch
                stopWatch.Stop()

                count += 1
                'Because this loop happens too quickely, wait for 5 loop, then calculate speed
                If count >= 5 Then
                    ' Speed is bytes per second over the last five timed chunks, counting 4096
                    ' bytes per chunk. For example, 5 * 4096 = 20480 bytes in 500 ms gives 20480 /
                    ' 0.5 = 40960. It stays -1 until the first five chunks are timed, and a 0 ms
                    ' reading yields Double infinity rather than an exception.
                    speed = CDbl((4096 * 5) / (stopWatch.ElapsedMilliseconds / 1000))
                    stopWatch.Reset()
                    count = 0
                End If
            Loop

            ' Closing the response stream releases the connection before the next pass opens a new
            ' one.
            responseHandle.GetResponseStream().Close()
            responseHandle = Nothing
            requestHandle = Nothing
            fileSize = 0
            readTimes = 0

            fs.Close()
            fs.Dispose()

            'Dooh, the user select cancel, then delete the file, and set the button's state to Download!
            If DownloadWorker.CancellationPending = True Then
                File.Delete(whereToSave)

                Dim dlde As New DownloadCompleteSafe(AddressOf DownloadComplete)
                Invoke(dlde, True)
                Exit Sub
            End If

            'Set button state to Download completed!
            If injLoop = 6 Then
                mstrImportCASCCode = "CASCProductCode"
                mstrImportCountryCode = "CountryCode"
                mstrImportCPCCode = "CustomsProcedureCode"
                mstrImportHSCode = "HSCode"
                mstrImportPortCode = "PortCode"
                mstrImportSGPlaceCode = "SGPlaceCode"
                Dim dlde As New DownloadCompleteSafe(AddressOf DownloadComplete)
                Invoke(dlde, False)
                Exit Sub
            End If
        Catch ex As Exception
            ' Any read or write error ends the sequence, requests cancellation, disposes the
            ' worker and reports through DownloadComplete with True, the same value used for a
            ' cancel.
            stopWatch.Stop()
            responseHandle = Nothing
            requestHandle = Nothing
            DownloadWorker.CancelAsync()
            DownloadWorker.Dispose()
            Dim dlde As New DownloadCompleteSafe(AddressOf DownloadComplete)
            Invoke(dlde, True)
            Exit Sub
        End Try

        ' Advances to the next workbook. The sixth pass always leaves through one of its own exits
        ' first.
        injLoop = injLoop + 1
        If injLoop <= 6 Then
            GoTo StartLoop
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Imports up to six tables in a fixed order: HS, CASC, Country, Customs Procedure, Port, then
    ''' SG Place. A block runs only if its workbook exists under mstrDatabasePath, its marker is
    ''' non-empty and the file is not zero bytes long. e.Result stays Nothing unless
    ''' fn_PerformExecuteOperation returns False for some table, and a cancel after any read or
    ''' import ends the run with e.Cancel set.
    ''' </summary>
    Private Sub UpdateWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles UpdateWorker.DoWork
        Dim dat As New DataTable
        Dim fi As FileInfo
        Dim conversion As String

        If Len(mstrImportFilePath) > 0 Then ' Manual: the picked file goes in under the name its table's block below reads
            ' Precedence is HS, CASC, Customs Procedure and SG Place, with country and port both
            ' falling to CountryPortCode.xls. For example, a port sheet sets only
            ' mstrImportPortCode, so it is copied as CountryPortCode.xls and then read by the port
            ' block.
            If Len(mstrImportHSCode) > 0 Then
                conversion = "AllHSCode.xls"
            ElseIf Len(mstrImportCASCCode) > 0 Then
                conversion = "AllProductCode.xls"
            ElseIf Len(mstrImportCPCCode) > 0 Then
                conversion = "CustomsProcedureCode.xls"
            ElseIf Len(mstrImportSGPlaceCode) > 0 Then
                conversion = "SGPlaceCode.xls"
            Else
                conversion = "CountryPortCode.xls"
            End If
            ' Comparing full paths skips copying a file onto itself. Otherwise File.Copy with
            ' overwrite True replaces any existing workbook of that name.
            If Path.GetFullPath(mstrImportFilePath) <> Path.GetFullPath(mstrDatabasePath & conversion) Then File.Copy(mstrImportFilePath, mstrDatabasePath & conversion, True)
            ' Clearing the path here makes every block below read its workbook from
            ' mstrDatabasePath.
            mstrImportFilePath = ""
        End If

        If (System.IO.File.Exists(mstrDatabasePath & "AllHSCode.xls") = True And Len(mstrImportHSCode) > 0) Then
            If Len(mstrImportFilePath) > 0 Then
                mstrDatabasePath = Path.GetDirectoryName(mstrImportFilePath) & "\"
            End If
            fi = My.Computer.FileSystem.GetFileInfo(mstrDatabasePath & "AllHSCode.xls")
            If Not fi.Length = 0 Then
                ' If the read fails, the local fn_DirectFetchExcelFile calls
                ' UpdateWorker.CancelAsync and shows the error, so the CancellationPending check
                ' right after it ends the run before this table is imported.
                fn_DirectFetchExcelFile(fi.FullName, LDT_Table:=dat)
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
                ' A table whose rows stopped on an error (logged where it happened) marks the run as
                ' failed in e.Result; the tables after it still go in.
                If fn_PerformExecuteOperation("HSCode", dat) = False Then e.Result = False
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

        If (System.IO.File.Exists(mstrDatabasePath & "AllProductCode.xls") = True And Len(mstrImportCASCCode) > 0) Then
            If Len(mstrImportFilePath) > 0 Then
                mstrDatabasePath = Path.GetDirectoryName(mstrImportFilePath) & "\"
            End If
            fi = My.Computer.FileSystem.GetFileInfo(mstrDatabasePath & "AllProductCode.xls")
            If Not fi.Length = 0 Then
                fn_DirectFetchExcelFile(fi.FullName, LDT_Table:=dat)
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
                If fn_PerformExecuteOperation("CASCProductCode", dat) = False Then e.Result = False
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

        If (System.IO.File.Exists(mstrDatabasePath & "CountryPortCode.xls") = True And Len(mstrImportCountryCode) > 0) Then
            If Len(mstrImportFilePath) > 0 Then
                mstrDatabasePath = Path.GetDirectoryName(mstrImportFilePath) & "\"
            End If
            fi = My.Computer.FileSystem.GetFileInfo(mstrDatabasePath & "CountryPortCode.xls")
            If Not fi.Length = 0 Then
                fn_DirectFetchExcelFile(fi.FullName, LDT_Table:=dat)
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
                If fn_PerformExecuteOperation("CountryCode", dat) = False Then e.Result = False
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

        If (System.IO.File.Exists(mstrDatabasePath & "CustomsProcedureCode.xls") = True And Len(mstrImportCPCCode) <> 0) Then
            If Len(mstrImportFilePath) > 0 Then
                mstrDatabasePath = Path.GetDirectoryName(mstrImportFilePath) & "\"
            End If
            fi = My.Computer.FileSystem.GetFileInfo(mstrDatabasePath & "CustomsProcedureCode.xls")
            If Not fi.Length = 0 Then
                fn_DirectFetchExcelFile(fi.FullName, LDT_Table:=dat)
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
                If fn_PerformExecuteOperation("CustomsProcedureCode", dat) = False Then e.Result = False
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

        If (System.IO.File.Exists(mstrDatabasePath & "CountryPortCode.xls") = True And Len(mstrImportPortCode) > 0) Then
            If Len(mstrImportFilePath) > 0 Then
                mstrDatabasePath = Path.GetDirectoryName(mstrImportFilePath) & "\"
            End If
            fi = My.Computer.FileSystem.GetFileInfo(mstrDatabasePath & "CountryPortCode.xls")
            If Not fi.Length = 0 Then
                fn_DirectFetchExcelFile(fi.FullName, LDT_Table:=dat)
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
                If fn_PerformExecuteOperation("PortCode", dat) = False Then e.Result = False
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

        If (System.IO.File.Exists(mstrDatabasePath & "SGPlaceCode.xls") = True And Len(mstrImportSGPlaceCode) > 0) Then
            If Len(mstrImportFilePath) > 0 Then
                mstrDatabasePath = Path.GetDirectoryName(mstrImportFilePath) & "\"
            End If
            fi = My.Computer.FileSystem.GetFileInfo(mstrDatabasePath & "SGPlaceCode.xls")
            If Not fi.Length = 0 Then
                fn_DirectFetchExcelFile(fi.FullName, LDT_Table:=dat)
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
                If fn_PerformExecuteOperation("SGPlaceCode", dat) = False Then e.Result = False
                If UpdateWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread after UpdateWorker_DoWork finishes, whether it ends normally, by
    ''' cancel or by exception.
    ''' </summary>
    Private Sub UpdateWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles UpdateWorker.RunWorkerCompleted
        ShrinkDatabase()
        ' An update that threw shows its error, one with a table whose rows stopped on an error says
        ' so, and one that was cancelled keeps the message of what cancelled it (a sheet that could not
        ' be read); only one that ran through reports success.
        If e.Error IsNot Nothing Then
            lblStatusinfo.Text = "Code Updates Error - Updates Failed." & ControlChars.NewLine & e.Error.Message
        ElseIf e.Cancelled = False AndAlso e.Result IsNot Nothing Then
            lblStatusinfo.Text = "Code Updates Error - Updates Failed.  Error has been logged."
        ElseIf e.Cancelled = False Then
            lblStatusinfo.Text = "Download Status :" & ControlChars.CrLf _
                & "Code Maintenance update completed successfully."
        End If
        ' Whatever the outcome, the form returns to idle: the progress bar is hidden, both buttons
        ' are enabled, Cancel becomes Close, and every marker is cleared so the next run starts
        ' with no table selected.
        lblStatusinfo.ForeColor = Color.Black
        lblStatusinfo.Update()
        TradeEProgressBar.Visible = False
        btnCancel.Enabled = True
        btnUpdate.Enabled = True
        btnCancel.Text = "&Close"
        btnCancel.Update()
        mstrImportFilePath = ""
        mstrImportCASCCode = ""
        mstrImportCountryCode = ""
        mstrImportCPCCode = ""
        mstrImportHSCode = ""
        mstrImportPortCode = ""
        mstrImportSGPlaceCode = ""
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Checks a workbook against an older set of header names with spaces in them, reading only
    ''' "Sheet 1". A match sets one table marker and returns True. An empty sheet, no match or a
    ''' zero-length file returns False, and an exception clears every marker and also returns False.
    ''' </summary>
    Private Function fn_VerifyExcelDataFile0(ByVal vstrFileName As String) As Boolean
        'Purpose : To verify the Excel Data file
        '          Data file as tag to import data, these are Data heading in first row
        'Accept : File Name
        'Return : Boolean value, true or false
        Dim lfi As System.IO.FileInfo
        Dim ConectionString As String
        Dim MasterConnect As OleDbConnection = Nothing
        Dim MasterAdapter As OleDbDataAdapter
        Dim LocalTable As New DataTable 'To hold update changes for Master Code
        Dim strCheck As New Exception

        lblStatusinfo.Text = "Verifying Excel Data file..."

        Try
            CalnoRixExcelUtilities.fn_DirectFetchExcelFile(vstrFileName, "Sheet 1", LocalTable) ' ExcelDataReader in place of Jet OLE DB

            ' A sheet with no data rows is rejected before any header test.
            If LocalTable.Rows.Count = 0 Then
                Return False
            End If

            '- Verify if it is the CASCProductCode file
            If LocalTable.Columns.Contains("Product Code") = True And LocalTable.Columns.Contains("Product Description") = True And LocalTable.Columns.Contains("ReferenceId") = True Then
                lfi = My.Computer.FileSystem.GetFileInfo(vstrFileName)
                ' A zero-length match does not stop the search: after the optional log entry,
                ' control falls through to the HS test and then to Return False.
                If lfi.Length = 0 Then
                    strCheck.Source = "Error at fn_VerifyExcelDataFile, Details: CASCProductCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(strCheck)
                    End If

                Else
                    mstrImportCASCCode = "CASCProductCode"
                    Return True
                End If
                '- Verify if it is the CountryCode file
            ElseIf LocalTable.Columns.Contains("Country Code") = True And LocalTable.Columns.Contains("Country Description") = True Then
                lfi = My.Computer.FileSystem.GetFileInfo(vstrFileName)
                If lfi.Length = 0 Then
                    strCheck.Source = "Error at fn_VerifyExcelDataFile, Details: CountryCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(strCheck)
                    End If
                Else
                    mstrImportCountryCode = "CountryCode"
                    Return True
                End If
            ElseIf LocalTable.Columns.Contains("Port Code") = True And LocalTable.Columns.Contains("Port Description") = True Then
                lfi = My.Computer.FileSystem.GetFileInfo(vstrFileName)
                If lfi.Length = 0 Then
                    strCheck.Source = "Error at fn_VerifyExcelDataFile, Details: PortCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(strCheck)
                    End If
                Else
                    mstrImportPortCode = "PortCode"
                    Return True
                End If
            End If

            ' This test stands outside the ElseIf chain, so it runs whenever none of the three
            ' branches above returned True.
            If LocalTable.Columns.Contains("HS Code") = True And LocalTable.Columns.Contains("ReferenceId") = True Then
                lfi = My.Computer.FileSystem.GetFileInfo(vstrFileName)
                If lfi.Length = 0 Then
                    strCheck.Source = "Error at fn_VerifyExcelDataFile, Details: HSCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(strCheck)
                    End If
                Else
                    mstrImportHSCode = "HSCode"
                    Return True
                End If
            End If
            Return False
        Catch ex As Exception
            lblStatusinfo.Text = ""
            mstrImportCASCCode = ""
            mstrImportCountryCode = ""
            mstrImportCPCCode = ""
            mstrImportHSCode = ""
            mstrImportPortCode = ""
            mstrImportSGPlaceCode = ""
        Finally
            Me.Cursor = Cursors.Default
            If MasterConnect IsNot Nothing AndAlso MasterConnect.State = ConnectionState.Open Then
                MasterConnect.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Identifies which of the six code tables a workbook holds from its "Sheet 1" headers, and
    ''' sets the matching mstrImport* marker that btnUpdate_Click and UpdateWorker_DoWork rely on.
    ''' The first branch that matches wins, so a sheet with both CASC_Product_Code and HS_Code plus
    ''' ReferenceID is taken as CASC. No match, an empty sheet or an exception ends the function
    ''' without a Return, which yields False.
    ''' </summary>
    Private Function fn_VerifyExcelDataFile(ByVal vstrFileName As String) As Boolean
        'Purpose : To verify the Excel Data file
        '          Data file as tag to import data, these are Data heading in first row
        'Accept : File Name
        'Return : Boolean value, true or false
        Dim lfi As System.IO.FileInfo
        Dim ConectionString As String
        Dim MasterConnect As OleDbConnection = Nothing
        Dim MasterAdapter As OleDbDataAdapter
        Dim LocalTable As New DataTable 'To hold update changes for Master Code
        Dim strCheck As New Exception

        lblStatusinfo.Text = "Verifying data file..."

        Try
            CalnoRixExcelUtilities.fn_DirectFetchExcelFile(vstrFileName, "Sheet 1", LocalTable) ' ExcelDataReader in place of Jet OLE DB

            If LocalTable.Rows.Count = 0 Then
                Return False
            End If

            '- Verify if it is the CASCProductCode file
            If LocalTable.Columns.Contains("Inhouse_Short_Code") = True And LocalTable.Columns.Contains("CASC_Product_Code") = True And LocalTable.Columns.Contains("ReferenceID") = True Then
                lfi = My.Computer.FileSystem.GetFileInfo(vstrFileName)
                ' A matching header set on a zero-length file is not accepted. A log entry is
                ' written only when the user is in the Administrator role, and the function then
                ' returns False.
                If lfi.Length = 0 Then
                    strCheck.Source = "Error at Verifying Excel Data, CASCProductCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(strCheck)
                    End If

                Else
                    mstrImportCASCCode = "CASCProductCode"
                    Return True
                End If
                '- Verify if it is the CountryCode file
            ElseIf LocalTable.Columns.Contains("Country_Code") = True And LocalTable.Columns.Contains("Country_Name") = True Then
                lfi = My.Computer.FileSystem.GetFileInfo(vstrFileName)
                If lfi.Length = 0 Then
                    strCheck.Source = "Error at Verifying Excel Data, Details: CountryCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(strCheck)
                    End If
                Else
                    mstrImportCountryCode = "CountryCode"
                    Return True
                End If
            ElseIf LocalTable.Columns.Contains("Port_Code") = True And LocalTable.Columns.Contains("Port_Name") = True Then
                lfi = My.Computer.FileSystem.GetFileInfo(vstrFileName)
                If lfi.Length = 0 Then
                    strCheck.Source = "Error at Verifying Excel Data, Details: PortCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(strCheck)
                    End If
                Else
                    mstrImportPortCode = "PortCode"
                    Return True
                End If
            ElseIf LocalTable.Columns.Contains("Inhouse_Short_Code") = True And LocalTable.Columns.Contains("AdditionalProcedureCode") = True Then
                lfi = My.Computer.FileSystem.GetFileInfo(vstrFileName)
                If lfi.Length = 0 Then
                    strCheck.Source = "Error at Verifying Excel Data, Details: AdditionalProcedureCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(strCheck)
                    End If
                Else
                    mstrImportCPCCode = "CustomsProcedureCode"
                    Return True
                End If
            ElseIf LocalTable.Columns.Contains("Inhouse_Short_Code") = True And LocalTable.Columns.Contains("Place_Code") = True Then
                lfi = My.Computer.FileSystem.GetFileInfo(vstrFileName)
                If lfi.Length = 0 Then
                    strCheck.Source = "Error at Verifying Excel Data, Details: PlaceCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(strCheck)
                    End If
                Else
                    mstrImportSGPlaceCode = "SGPlaceCode"
                    Return True
                End If
            ElseIf LocalTable.Columns.Contains("Inhouse_Short_Code") = True And LocalTable.Columns.Contains("HS_Code") = True And LocalTable.Columns.Contains("ReferenceID") = True Then
                lfi = My.Computer.FileSystem.GetFileInfo(vstrFileName)
                If lfi.Length = 0 Then
                    strCheck.Source = "Error at Verifying Excel Data, Details: HSCode file not valid."
                    If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                        CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(strCheck)
                    End If
                Else
                    mstrImportHSCode = "HSCode"
                    Return True
                End If
            End If

        Catch ex As Exception
            ' On a read failure, the status text and every marker are cleared so no partial
            ' selection survives, and the function returns False.
            lblStatusinfo.Text = ""
            mstrImportCASCCode = ""
            mstrImportCountryCode = ""
            mstrImportCPCCode = ""
            mstrImportHSCode = ""
            mstrImportPortCode = ""
            mstrImportSGPlaceCode = ""
        Finally
            Me.Cursor = Cursors.Default
            If MasterConnect IsNot Nothing AndAlso MasterConnect.State = ConnectionState.Open Then
                MasterConnect.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads "Sheet 1" of the workbook into the caller's table through the shared utility. Failures
    ''' are handled here rather than thrown: the progress display is hidden, UpdateWorker is asked
    ''' to cancel and the error goes to lblStatusinfo. The function returns False in every case, so
    ''' callers detect failure through CancellationPending instead.
    ''' </summary>
    Private Function fn_DirectFetchExcelFile(ByVal vstrFileName As String, Optional ByRef LDT_Table As DataTable = Nothing) As Boolean
        Dim connCheck As OleDb.OleDbConnection = Nothing
        Try
            CalnoRixExcelUtilities.fn_DirectFetchExcelFile(vstrFileName, "Sheet 1", LDT_Table) ' ExcelDataReader in place of Jet OLE DB
        Catch ex As Exception
            TradeEProgressBar.Visible = False
            lblDownload.Text = ""
            lblDownload.Update()
            UpdateWorker.CancelAsync()
            lblStatusinfo.Text = "Code Updates Error at [fn_DirectFetchExcelFile] : " & vstrFileName & " :" _
             & ControlChars.NewLine & ex.Message
            lblStatusinfo.Update()
        End Try
    End Function

End Class
