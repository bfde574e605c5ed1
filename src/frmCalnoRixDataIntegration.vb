' Provides a form that loads XML message files, hands each one to a CalnorixDataAdapter for
' import, then zips the imported files into an archive directory and deletes the originals. Files
' come either from the browse dialog, where each is first checked to parse as XML, or from
' GetPermits, which collects every .xml file in the configured data directory and runs the same
' import handler. mstrInputFiles carries the file list from either source to btnImport_Click, and
' arrImportedDataFiles carries the successful ones on to PerformArchive and ClearZipTemp. Failures
' are shown in message boxes and logged to the error database, and also to the exception event log
' when the user is an administrator.
Imports CalnoRix.Utilities
Imports System.IO
Imports TradEConnectDC
Imports System.Data.Common
Imports System.Windows.Forms
Imports System.Xml

Public Class frmCalnoRixDataIntegration

    Dim mstrBackupTempDir As String = Application.StartupPath + "\TransactionAdapterService\Archive\"
    Private Const InputFileExtention As String = ".xml"
    Private mobjImportDec As CalnorixDataAdapter
    Private mobjProgressBar As New ProgressBar

    Dim xmlReqDoc As XmlDocument
    Dim xdeReqData As XmlNode
    Dim mstrCRNumber As String
    Dim mstrUserID As String
    Dim mstrMailboxID As String
    ''' <summary>
    ''' Set True once any file imports and never set back to False by this form, so
    ''' DataImportCompleted reports whether at least one import succeeded while the form was open.
    ''' </summary>
    Dim mbolDataImportCompleted As Boolean
    ''' <summary>
    ''' Rebuilt at the start of each import run; it holds only files the adapter accepted, and it is
    ''' the list PerformArchive zips and ClearZipTemp deletes.
    ''' </summary>
    Dim arrImportedDataFiles As ArrayList
    ''' <summary>
    ''' Starts as an empty array, so the import loop does nothing if Import runs before any files
    ''' are chosen.
    ''' </summary>
    Dim mstrInputFiles() As String = New String() {}


    ''' <summary>
    ''' Setter to receive CR Number value from Main.
    ''' </summary>
    ''' <value>CR Number</value>
    ''' <remarks></remarks>
    Public WriteOnly Property DisplayCRNumber() As String
        Set(ByVal Value As String)
            mstrCRNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Setter to receive User ID value from Main.
    ''' </summary>
    ''' <value>User ID</value>
    ''' <remarks></remarks>
    Public WriteOnly Property DisplayUserID() As String
        Set(ByVal Value As String)
            mstrUserID = Value
        End Set
    End Property

    ''' <summary>
    ''' Setter to receive Mailbox ID value from Main.
    ''' </summary>
    ''' <value>Mailbox ID</value>
    ''' <remarks></remarks>
    Public WriteOnly Property DisplayMailboxID() As String
        Set(ByVal Value As String)
            mstrMailboxID = Value
        End Set
    End Property

    ''' <summary>
    ''' Progress bar displayed on bottom of MDI form
    ''' </summary>
    ''' <value type="Object">Progress bar</value>
    Public WriteOnly Property MainProgressBar() As ProgressBar
        Set(ByVal Value As ProgressBar)
            mobjProgressBar = Value
        End Set
    End Property

    ''' <summary>
    ''' Use to track if import table to TradeLinc is completed successfully
    ''' </summary>
    ''' <value>True if import declaration to TradeLinc is completed successfully</value>
    Public ReadOnly Property DataImportCompleted() As Boolean
        Get
            Return mbolDataImportCompleted
        End Get
    End Property


    ''' <summary>
    ''' Shows the session values passed in through the Display properties, so those setters must be
    ''' called before the form loads. Import stays disabled until the browse handler validates a
    ''' file.
    ''' </summary>
    Private Sub frmInvoiceImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tsCRNumber.Text = mstrCRNumber
        tsUserID.Text = mstrUserID
        tsDateTime.Text = Now()
        btnImport.Enabled = False

        ' The configured directories are relative to the program folder.
        txtDataDir.Text = Path.Combine(CalnoRixRegReader.ProgramDirectory(), CalnoRixRegReader.getUsefulLink("TradEConnect_DataIntegration_DataDirectory"))
        txtArchiveDir.Text = Path.Combine(CalnoRixRegReader.ProgramDirectory(), CalnoRixRegReader.getUsefulLink("TradEConnect_DataIntegration_ArchiveDirectory"))
    End Sub

    Private Sub btnDataBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataBrowse.Click
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Len(OpenFileDialog1.FileName.Trim) = 0 Then
                MessageBox.Show("Please select file do you wish to import.", "TradeConnect - Import Message", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtDataDir.Text = ""
                btnImport.Enabled = False
                Exit Sub
            End If

            Dim strFileName As String
            ' The whole selection is stored before validation, so the import list holds every
            ' chosen file even when validation below stops early.
            mstrInputFiles = OpenFileDialog1.FileNames
            ' Validation stops at the first file that fails to parse, and ValidateXML then clears
            ' the path and disables Import. With A valid, B invalid and then C, A enables Import,
            ' B disables it again, and C is never checked.
            For Each strFileName In OpenFileDialog1.FileNames
                If Not ValidateXML(strFileName) Then
                    Exit For
                Else
                    txtDataDir.Text = strFileName
                    btnImport.Enabled = True
                End If
            Next
        End If
    End Sub

    Private Sub btnArchiveBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnArchiveBrowse.Click
        ' Only changes the archive target for the next PerformArchive, which creates the folder if
        ' it is missing.
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then txtArchiveDir.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    ''' <summary>
    ''' Reached both from the Import button and from GetPermits.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            Dim intImportCount As Integer = 0

            arrImportedDataFiles = New ArrayList

            lblStatusinfo.Visible = True
            Dim arrList As New ArrayList

            ' Import walks every file picked in the dialog (or, for Get Permits, waiting in the data
            ' directory), not the single path shown in the text box.
            For Each strInput As String In mstrInputFiles
                ' A missing file is reported and skipped, and the remaining files are still
                ' processed.
                If File.Exists(strInput) Then
                    lblStatusinfo.Text = "Data Import Processing..."
                    lblStatusinfo.Update()
                    Me.Invalidate()
                    Dim strFileName As String = strInput

                    Dim doc As XmlDocument = New XmlDocument
                    ' With no resolver, the parser does not fetch external DTDs or entities that
                    ' the file refers to.
                    doc.XmlResolver = Nothing
                    doc.Load(strFileName)

                    Dim txtDoc As String
                    ' The adapter receives the whole document serialized back to a string, not the
                    ' file path.
                    txtDoc = doc.OuterXml.ToString

                    Dim strResponse As String = String.Empty

                    mobjImportDec = New CalnorixDataAdapter()
                    ' On success the file is queued for archiving. On failure strResponse supplies
                    ' the text shown to the user, and the file stays where it is.
                    If mobjImportDec.ProcessImportMessage("", txtDoc, strResponse) Then
                        mbolDataImportCompleted = True
                        intImportCount += 1
                        arrImportedDataFiles.Add(strFileName)
                    Else
                        MessageBox.Show("TradEConnect Error - " & strResponse, "TradEConnect - Import Message", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                    If Not IsNothing(mobjImportDec) Then mobjImportDec = Nothing
                Else
                    MessageBox.Show("TradEConnect Error - File not exists!. Please select file do you wish to import.", "TradeConnect - Import Message", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Next

            ' With nothing to archive, both the archive step and the success message are skipped.
            ' The Finally block still hides the status label.
            If arrImportedDataFiles.Count = 0 Then Exit Sub

            ' Any exception from a load or from the adapter jumps to the Catch below and ends the
            ' loop, so files imported before it are neither archived nor deleted on that run.
            PerformArchive()


            MessageBox.Show("Message(s) successfully imported. Total Message: " & intImportCount, "TradeConnect - Import Message", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch exception As Exception
            MessageBox.Show("TradEConnect Error - " & exception.Message & ". Please check your input file.", "TradEConnect - Import Message", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' The event log entry is written only for administrators, while the database log below
            ' is written for every user.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(exception)
            End If

            ErrorDatabase.LogException(exception)

        Finally
            lblStatusinfo.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Get Permits: imports every message file waiting in the configured data directory as Import does, and archives
    ''' them to the configured archive directory.
    ''' </summary>
    Public Sub GetPermits()
        Dim strDataDir As String = Path.Combine(CalnoRixRegReader.ProgramDirectory(), CalnoRixRegReader.getUsefulLink("TradEConnect_DataIntegration_DataDirectory"))
        txtArchiveDir.Text = Path.Combine(CalnoRixRegReader.ProgramDirectory(), CalnoRixRegReader.getUsefulLink("TradEConnect_DataIntegration_ArchiveDirectory"))
        ' If the data directory is missing, the earlier list stays in place, and that list is
        ' empty unless files were picked in the dialog.
        If Directory.Exists(strDataDir) Then mstrInputFiles = Directory.GetFiles(strDataDir, "*.xml")
        ' Calls the handler directly, so it runs even while the Import button is disabled.
        btnImport_Click(btnImport, EventArgs.Empty)
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only if the file loads as XML. On any exception the Catch has no Return, so the
    ''' function yields the Boolean default False.
    ''' </summary>
    Private Function ValidateXML(ByVal strFile As String) As Boolean
        Try
            Dim doc As XmlDocument = New XmlDocument
            doc.XmlResolver = Nothing
            doc.Load(strFile)
            Return True
        Catch ex As Exception
            txtDataDir.Text = ""
            btnImport.Enabled = False

            MessageBox.Show("TradEConnect Error - Invalid Data File [" & strFile & "]!. Please check and try again.", "TradEConnect - Import Message", MessageBoxButtons.OK, MessageBoxIcon.Error)

            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If

            ErrorDatabase.LogException(ex)
        End Try
    End Function

    Private Function PerformArchive() As Boolean
        Try
            ' Archiving needs a target folder. With an empty archive box, files that were imported
            ' are left where they are.
            If Len(txtArchiveDir.Text) = 0 Then
                MessageBox.Show("Please select path do you wish to Archive.", "TradEConnect - Archive Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            Dim mstrArchiveDir As String = txtArchiveDir.Text

            'Creation Archive Dir
            If Not My.Computer.FileSystem.DirectoryExists(mstrArchiveDir) Then My.Computer.FileSystem.CreateDirectory(mstrArchiveDir)


            Dim frmSplash As New frmBackupSplash

            ' One name per run in yyyyMMdd.HHmmss form, so a later run on the same day does not
            ' overwrite an earlier archive whose files are already deleted.
            Dim strZipFileName As String = "ArchiveData." & Date.Now.ToString("yyyyMMdd.HHmmss") & ".zip"


            ' The upper bound is Count - 1, and the earlier exit on Count = 0 ensures at least one
            ' entry, so three imported files give indexes 0 to 2.
            Dim strArchiveFiles(arrImportedDataFiles.Count - 1) As String

            For i = 0 To arrImportedDataFiles.Count - 1
                strArchiveFiles(i) = arrImportedDataFiles(i).ToString
            Next

            Dim blnZipCreated As Boolean = ZipUtility.CreateZip(strArchiveFiles, mstrArchiveDir & "\" & strZipFileName)

            If blnZipCreated Then
                ' Originals are deleted only after the zip reports success; otherwise they stay in
                ' their source location.
                ClearZipTemp(strArchiveFiles)

                frmSplash.lblStatusinfo.Text = "Data archive completed."
                frmSplash.Update()
                System.Threading.Thread.Sleep(1000)
                frmSplash.Dispose()
            End If

        Catch exception As Exception
            MessageBox.Show("TradEConnect Error - " & exception.Message, "TradEConnect - Archive Message", MessageBoxButtons.OK, MessageBoxIcon.Error)

            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(exception)
            End If

            ErrorDatabase.LogException(exception)
        End Try
    End Function

    ''' <summary>
    ''' Deletes each file that still exists. An error on one file is swallowed, so the rest are
    ''' still attempted.
    ''' </summary>
    Private Sub ClearZipTemp(ByVal objFiles() As String)
        For i = 0 To objFiles.Length
            Try
                If System.IO.File.Exists(objFiles(i)) Then System.IO.File.Delete(objFiles(i))
            Catch ex As Exception
            End Try
        Next

    End Sub
End Class
