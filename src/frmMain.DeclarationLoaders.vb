Imports CalnoRix.ArchiveRestore
Imports CalnoRix.Utilities
Imports CalnoRix.Reports
Imports TradEConnect.AppPublicVariables
Imports TradEConnect.ConfigPartyTrader
Imports Configuration.frmSystemConfiguration
Imports TradEPermit.InPayment
Imports TradEPermit.InPaymentUpdate
Imports TradEPermit.InNonPayment
Imports TradEPermit.InNonPaymentUpdate
Imports TradEPermit.TranshipmentMovement
Imports TradEPermit.TranshipmentMovementUpdate
Imports TradEPermit.Outward
Imports TradEPermit.OutwardUpdate

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declaration"

#End Region

#Region "Load / Fill"

    ''' <summary>
    ''' Each Load/Fill helper below only forwards to the account or CASC product panel, so what gets
    ''' loaded is decided inside that panel.
    ''' </summary>
    Private Sub LoadTitleAccount()
        PnlAccount1.LoadTitle()
    End Sub

    Private Sub LoadListAccount()
        PnlAccount1.LoadList()
    End Sub

    ''' <summary>
    ''' The status-bar CR number is trimmed before it reaches the panel, so padding shown in the
    ''' status bar is not passed on as part of the number.
    ''' </summary>
    Private Sub LoadAccountCRNumber()
        PnlAccount1.AccountCRNumber = sbarPanCRNumber.Text.Trim()
    End Sub

    Private Sub FillComboColumnAccount()
        PnlAccount1.FillComboColumns()
    End Sub

    ''' <summary>
    ''' CASCProductState is set to True only after LoadTitle has returned, so the flag is set once
    ''' the title load has completed without throwing.
    ''' </summary>
    Private Sub LoadTitleCASCProduct()
        PnlCASCProduct1.LoadTitle()
        PnlCASCProduct1.CASCProductState = True
    End Sub

    ''' <summary>
    ''' The form's progress bar is handed to the panel before LoadList runs, so the panel already
    ''' holds that bar when the list is loaded.
    ''' </summary>
    Private Sub LoadListCASCProduct()
        PnlCASCProduct1.MainProgressBar = TradEConnectProgressBar
        PnlCASCProduct1.LoadList()
    End Sub

    Private Sub FillComboColumnCASCProduct()
        PnlCASCProduct1.FillComboColumns()
    End Sub
#End Region

#Region "Common Controls Memu items"
    ''' <summary>
    ''' Each menu handler below passes a fixed title string to Navigate; the string is the only
    ''' thing that tells Navigate which screen is wanted, so a renamed string changes the target.
    ''' </summary>
    Private Sub tsmPartyTraderProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmPartyTraderProfile.Click
        Navigate("Party/Trader Profile")
    End Sub

    Private Sub tsmCurrencyExchangeRateCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCurrencyExchangeRateCurrent.Click
        Navigate("Current Exchange Rate")
        ' Only this handler sets mbolPrintIndicator, and it does so after Navigate has returned;
        ' the old exchange rate handler leaves the flag as it was.
        mbolPrintIndicator = True
    End Sub

    Private Sub tsmCurrencyExchangeRateOld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCurrencyExchangeRateOld.Click
        Navigate("Old Exchange Rate")
    End Sub

    Private Sub tsmCountryCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCountryCode.Click
        Navigate("Country Code")
    End Sub

    Private Sub tsmPortCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmPortCode.Click
        Navigate("Port Code")
    End Sub

    Private Sub tsmHarmonizeSystemCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmHarmonizeSystemCode.Click
        Navigate("Harmonise System Code")
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only when attached with AddHandler; it sends
    ''' the same title as tsmCASCProductCode_Click.
    ''' </summary>
    Private Sub ProductCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Navigate("CASC Product Code")
    End Sub

    Private Sub tsmSingaporePlaceRelRecVessel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSingaporePlaceRelRecVessel.Click
        Navigate("Singapore Place Code")
    End Sub

    Private Sub tsmTextileCategoryCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmTextileCategoryCode.Click
        Navigate("Textile Category Code")
    End Sub

    Private Sub tsmUnitofMeasurement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmUnitofMeasurement.Click
        Navigate("Unit of Measurement Code")
    End Sub

    ''' <summary>
    ''' Like ProductCode_Click, this handler has no Handles clause and runs only if attached at run
    ''' time.
    ''' </summary>
    Private Sub POCountry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Navigate("PO Type Code")
    End Sub

    Private Sub tsmUserProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmUserProfile.Click
        Navigate("User Profile")
    End Sub

    ''' <summary>
    ''' System Configuration does not go through Navigate; it opens a modal dialog and then writes
    ''' the chosen CR number back to the user's account.
    ''' </summary>
    Private Sub tsmSystemConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmSystemConfiguration.Click
        Me.LoadSystemConfiguration()
    End Sub

    Private Sub tsmCASCProductCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCASCProductCode.Click
        Navigate("CASC Product Code")
    End Sub

    Private Sub tsmPermitConditionCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmPermitConditionCode.Click
        Navigate("Permit Condition Code")
    End Sub

    ''' <summary>
    ''' Creates the ttec_permit_approval_code table once per installation. The marker file
    ''' CreatedPermitCode.txt in the system directory records that creation succeeded, and its
    ''' presence makes every later call do nothing.
    ''' </summary>
    Private Sub Create_Permit_Code_Table()
        Dim lng_Connstr As String = CalnoRix.Utilities.CalnoRixRegReader.getSystemDirectory
        Dim str_db_Type As String = CalnoRix.Utilities.CalnoRixRegReader.getDatabaseType
        Dim str_dbConnString As String
        Dim sqlConn As SqlClient.SqlConnection
        Dim sqlComd As SqlClient.SqlCommand
        Dim sqlDA As SqlClient.SqlDataAdapter
        Dim sqlDS As DataSet
        Dim strErrorReturn_Msg As String = ""
        Dim sqlExcept As SqlClient.SqlException

        ' The marker is checked before the database type is read. Deleting the file makes the next
        ' call try CREATE TABLE again.
        If Not System.IO.File.Exists(CalnoRix.Utilities.CalnoRixRegReader.getSystemDirectory + "CreatedPermitCode.txt") Then
            Select Case str_db_Type
                Case "MySQL"
                    ' For MySQL the method returns without creating anything and without writing
                    ' the marker, so the same check runs again on every call.
                    Exit Sub
                Case "SQLEXPRESS"
                    str_dbConnString = CalnoRix.Utilities.CalnoRixRegReader.getConnString(str_db_Type, "")
                    sqlConn = New SqlClient.SqlConnection(str_dbConnString)
                    sqlComd = New SqlClient.SqlCommand
                    sqlDA = New SqlClient.SqlDataAdapter(sqlComd)
                    sqlDS = New DataSet()
                    Try
                        sqlConn.Open()
                        With sqlComd
                            .Connection = sqlConn
                            ' Allows the statement up to 120 seconds before the command times out.
                            .CommandTimeout = 120
                            ' CASC_Permit_Code is required and holds at most 3 characters,
                            ' CASC_Permit_Condition at most 60. The insert lines read by
                            ' Permit_Code_UpdateData must fit these sizes.
                            .CommandText = "CREATE TABLE ttec_permit_approval_code " & _
                                "([CASC_Permit_Code] varchar(3) NOT NULL, [CASC_Permit_Condition] varchar(60) NULL, " & _
                                "[Time_Stamp] datetime NULL)"
                            .ExecuteNonQuery()
                        End With
                        sqlComd = Nothing
                        sqlConn.Close()
                        ' The marker is written only after ExecuteNonQuery has returned.
                        ' File.Create returns an open stream, which is closed at once so the empty
                        ' file is not left locked.
                        System.IO.File.Create(lng_Connstr + "CreatedPermitCode.txt").Close()
                    Catch sqlExcept
                        strErrorReturn_Msg = ""
                        ' The SQL Server error number is used as a key into the XML message
                        ' catalogue. An empty result falls back to the generic text below.
                        strErrorReturn_Msg = CalnoRix.Utilities.CalnoRixError.GetXMLMessage("SQLEXPRESS", sqlExcept.Number.ToString)
                        If Len(strErrorReturn_Msg.Trim) = 0 Then
                            Call MessageBox.Show("Create Permit Condition Code Table - " + _
                                 "Database SQL General Error.  " + _
                                 "Error has been logged.", "Permit Condition Code")
                        Else
                            Call MessageBox.Show("Create Permit Condition Code Table - " + _
                            strErrorReturn_Msg, "Create Table")
                        End If
                        ' Only administrators get the local log entry. Every user's error is
                        ' written to ErrorDatabase on the next line.
                        If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                            CalnoRix.Utilities.CalnoRixExceptionEvent.LogNoPrompt(sqlExcept)
                        End If
                        TradEConnectDC.ErrorDatabase.LogException(sqlExcept)
                    Catch excError As Exception
                        ' Errors that are not SqlException are passed up to the caller, after
                        ' Finally has closed the connection.
                        Throw excError
                    Finally
                        ' The connection may already be closed on the success path; calling Close
                        ' on a closed SqlConnection is allowed.
                        sqlConn.Close()
                    End Try
                ' Any database type other than MySQL or SQLEXPRESS gets an error box, and no
                ' marker is written.
                Case Else
                    MessageBox.Show("Please check configuration.", "Create Table", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Replaces the whole contents of ttec_permit_approval_code with the statements in
    ''' New_Permit_Codes.txt from the database directory. Each line of that file is run as one SQL
    ''' command. The marker file UpdatePermitCode.txt in the system directory stops the reload from
    ''' running again once it has succeeded.
    ''' </summary>
    Private Sub Permit_Code_UpdateData()
        Dim lng_Connstr As String = CalnoRix.Utilities.CalnoRixRegReader.getSystemDirectory
        Dim str_Data_File As String = ""
        Dim str_line As String = ""
        Dim str_db_Type As String = CalnoRix.Utilities.CalnoRixRegReader.getDatabaseType
        Dim str_dbConnString As String
        Dim sqlConn As SqlClient.SqlConnection = Nothing
        Dim sqlComd As SqlClient.SqlCommand
        Dim sqlDA As SqlClient.SqlDataAdapter
        Dim sqlDS As DataSet
        Dim sreadFile As IO.StreamReader = Nothing

        If Not System.IO.File.Exists(lng_Connstr + "UpdatePermitCode.txt") Then
            ' A missing data file is reported and the method exits before the wait cursor is set,
            ' so the cursor does not need restoring on this path.
            If Not System.IO.File.Exists(CalnoRix.Utilities.CalnoRixRegReader.getDatabaseDirectory + "New_Permit_Codes.txt") Then
                MessageBox.Show("File " + _
                                CalnoRix.Utilities.CalnoRixRegReader.getDatabaseDirectory + "New_Permit_Codes.txt does not exists.", _
                                "Update PermitCondition Code", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            str_Data_File = CalnoRix.Utilities.CalnoRixRegReader.getDatabaseDirectory + "New_Permit_Codes.txt"
            Try
                sreadFile = New IO.StreamReader(str_Data_File)
                ' An empty file yields Peek = -1, so nothing is deleted, no message is shown and
                ' no marker is written.
                If sreadFile.Peek <> -1 Then
                    str_line = sreadFile.ReadLine
                    ' The length test keeps Substring(0, 39) from throwing on short lines. Because
                    ' it needs strictly more than 39 characters, a line that is exactly the
                    ' 39-character prefix is also rejected.
                    If str_line.Length > 39 Then
                        ' Only the first line is checked for the exact, case-sensitive INSERT
                        ' prefix. A file whose first line fails the check is skipped silently,
                        ' with the table untouched.
                        If str_line.Substring(0, 39).Equals("INSERT INTO ttec_permit_approval_code (") Then
                            Select Case str_db_Type
                                Case "SQLEXPRESS"
                                    str_dbConnString = CalnoRix.Utilities.CalnoRixRegReader.getConnString(str_db_Type, "")
                                    sqlConn = New SqlClient.SqlConnection(str_dbConnString)
                                    sqlComd = New SqlClient.SqlCommand
                                    sqlDA = New SqlClient.SqlDataAdapter(sqlComd)
                                    sqlDS = New DataSet()
                                    sqlConn.Open()
                                    With sqlComd
                                        .Connection = sqlConn
                                        .CommandTimeout = 120
                                        ' Every existing row is removed before any insert, so the
                                        ' file becomes the complete code list rather than an
                                        ' addition to it.
                                        .CommandText = "DELETE FROM ttec_permit_approval_code"
                                        .ExecuteNonQuery()
                                    End With
                                    With sqlComd
                                        .Connection = sqlConn
                                        .CommandTimeout = 120
                                        ' The reader is reopened because validation already
                                        ' consumed the first line. Reading from the start again
                                        ' means that first INSERT is executed too.
                                        sreadFile.Close()
                                        sreadFile = New IO.StreamReader(str_Data_File)
                                        ' Lines run in file order with no Catch around them. If
                                        ' one fails, the rows inserted so far stay in the table,
                                        ' the exception leaves the method after Finally, and the
                                        ' missing marker lets the reload run again next time.
                                        While sreadFile.Peek <> -1
                                            .CommandText = sreadFile.ReadLine
                                            .ExecuteNonQuery()
                                        End While
                                    End With
                                    sreadFile.Close()
                                    sqlDS = Nothing
                                    sqlDA = Nothing
                                ' MySQL also lands here, unlike in Create_Permit_Code_Table. Exit
                                ' Sub still passes through Finally, which restores the cursor.
                                Case Else
                                    MessageBox.Show("Please check configuration.")
                                    Exit Sub
                            End Select
                            ' The success message and the marker come only after every line has
                            ' executed.
                            MessageBox.Show("Permit Condition Code updated successfully!", "Permit Condition Code", MessageBoxButtons.OK)
                            System.IO.File.Create(CalnoRix.Utilities.CalnoRixRegReader.getSystemDirectory + "UpdatePermitCode.txt").Close()
                        End If
                    End If
                End If
            Finally
                ' Runs on success, early exit and exception alike, so the reader and connection
                ' are closed and the cursor is reset.
                If sreadFile IsNot Nothing Then sreadFile.Close()
                If sqlConn IsNot Nothing Then sqlConn.Close()
                Me.Cursor = Cursors.Arrow
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows the system configuration dialog, pre-loaded for the current CR number, then stores the
    ''' CR number chosen in the dialog on the logged-in user's account record. Errors are logged and
    ''' not passed to the caller.
    ''' </summary>
    Private Sub LoadSystemConfiguration()
        Dim mfrmSystemConfiguration As Configuration.frmSystemConfiguration
        ' This local account object is separate from the mobjAccount used by the declaration
        ' loaders further down.
        Dim mobjAccount As New TradEConnectUC.Account
        Dim mSystemConfiguration As New TradEConnectUC.Configuration

        Try
            Me.Cursor = Cursors.WaitCursor
            ' With an empty status-bar CR number, no record is loaded and the dialog receives a
            ' configuration object that has not been loaded.
            If Len(sbarPanCRNumber.Text.Trim) <> 0 Then
                mSystemConfiguration.CompanyCRNumber = sbarPanCRNumber.Text.Trim
                mSystemConfiguration.LoadRecord()
            End If

            ' The configuration object is passed into the dialog's constructor, so the dialog
            ' works on the instance loaded just above.
            mfrmSystemConfiguration = New Configuration.frmSystemConfiguration(mSystemConfiguration)
            mfrmSystemConfiguration.ShowDialog()

            Dim mobjReports As New CalnoRix.Reports.Reports
            ' The audit entry is written after the dialog closes, whatever button closed it.
            mobjReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                          sbarPanUserID.Text, _
                                          "System Configuration", _
                                          "Selected Load System Configuration")
            mobjReports = Nothing
            If Not mobjAccount Is Nothing Then
                ' The account is loaded by the trimmed user ID first, so Update writes that user's
                ' record with only CRNumber replaced.
                mobjAccount.UserID = sbarPanUserID.Text.Trim
                mobjAccount.LoadRecord()
                ' The value is taken from the dialog after it has closed. This step therefore has
                ' to come after ShowDialog and before Dispose on the next lines.
                mobjAccount.CRNumber = mfrmSystemConfiguration.CompanyRegistrationNumber
                mobjAccount.Update()
            End If
            Me.Cursor = Cursors.Default
            mfrmSystemConfiguration.Dispose()
            mfrmSystemConfiguration = Nothing
            mSystemConfiguration = Nothing
            mobjAccount = Nothing
        Catch excError As System.Exception
            Me.Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(excError)
            End If
            TradEConnectDC.ErrorDatabase.LogException(excError)
        Finally
            ' FlushMemory runs on every exit path, as it does in the loaders below.
            FlushMemory()
        End Try
    End Sub

#End Region

#Region "IPT"

#Region "Explorers n Update"
    ''' <summary>
    ''' Each explorer loader follows the same order: copy the CR number, user ID and mailbox ID from
    ''' the status bar, set TaskName to "Edit", call Bind_Controls, write the audit entry, then show
    ''' the form modally. Exceptions go to the caller, and the form is disposed in Finally.
    ''' </summary>
    Private Sub LoadIPTDecExplorer()
        Dim frmIPTDecExplorer As New TradEPermit.InPayment.frmInPaymentExplorer

        Try
            frmIPTDecExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmIPTDecExplorer.DisplayUserID = sbarPanUserID.Text
            frmIPTDecExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmIPTDecExplorer.TaskName = "Edit"
            ' Bind_Controls is called after the display properties are set, so the binding runs
            ' with the current CR number, user and mailbox already set.
            frmIPTDecExplorer.Bind_Controls()
            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "IPTDEC", _
                                         "Selected Load IPTDEC Explorer")
            objReports = Nothing
            ' The audit entry is written before the dialog opens, so it is recorded even if the
            ' dialog itself fails.
            frmIPTDecExplorer.ShowDialog()
        Catch excError As System.Exception
            ' Unlike the declaration loaders, the explorer loaders pass errors on to the caller
            ' instead of showing them.
            Throw excError
        Finally
            frmIPTDecExplorer.Dispose()
            frmIPTDecExplorer = Nothing
            FlushMemory()
        End Try
    End Sub

    Private Sub LoadIPTPmtExplorer()
        Dim frmIPTPmtExplorer As New TradEPermit.InPayment.frmInPaymentPermitExplorer

        Try
            frmIPTPmtExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmIPTPmtExplorer.DisplayUserID = sbarPanUserID.Text
            frmIPTPmtExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmIPTPmtExplorer.TaskName = "Edit"
            ' The permit explorers also receive pstrAccountType; the declaration and update
            ' explorers are not given it.
            frmIPTPmtExplorer.DisplayAccountType = pstrAccountType
            frmIPTPmtExplorer.Bind_Controls()

            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "IPTPMT", _
                                         "Selected Load IPTPMT Explorer")
            objReports = Nothing

            frmIPTPmtExplorer.ShowDialog()
        Catch excError As System.Exception
            Throw excError
        Finally
            frmIPTPmtExplorer.Dispose()
            frmIPTPmtExplorer = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the IPT update explorer. The CR number, user ID and mailbox ID are set before
    ''' Bind_Controls, as in the other explorers.
    ''' </summary>
    Private Sub LoadIPTUptExplorer()
        Dim frmIPTUptExplorer As New TradEPermit.InPaymentUpdate.frmInPaymentUpdatePermitExplorer

        Try
            frmIPTUptExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmIPTUptExplorer.DisplayUserID = sbarPanUserID.Text
            frmIPTUptExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmIPTUptExplorer.TaskName = "Edit"
            frmIPTUptExplorer.Bind_Controls()
            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "IPTUPT", _
                                         "Selected Load IPTUPT Explorer")
            objReports = Nothing
            frmIPTUptExplorer.ShowDialog()
        Catch excError As System.Exception
            Throw excError
        Finally
            ' The form is disposed here but, unlike the two IPT explorers above, the variable is
            ' not set to Nothing.
            frmIPTUptExplorer.Dispose()
            FlushMemory()
        End Try
    End Sub

#End Region

#Region "Declaration"
    ''' <summary>
    ''' Starts a new IPTDEC declaration. It checks the account's sequence setting, creates a job
    ''' number, builds an InPayment object tagged IPTDEC, and opens the declaration form on that
    ''' object as a "New" record. Errors are reported here, not passed to the caller.
    ''' </summary>
    Private Sub LoadIPTDEC()
        Dim excError As CalnoRix.Utilities.CalnoRixException
        Dim objIPTDec As TradEPermit.UC.InPayment
        Dim frmIPTDECDeclaration As TradEPermit.InPayment.frmInPaymentDeclaration = Nothing
        Dim objReports As Reports
        Dim strJobNumber As String = ""
        Dim intSequenceNumber As Integer = 0

        Try
            Me.Cursor = Cursors.WaitCursor
            ' The sequence check runs only when an account object already exists. For example, an
            ' account whose MailboxTypeForSequence is blank or only spaces throws before any job
            ' number is created.
            If Not mobjAccount Is Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    excError = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw excError
                End If
            End If

            strJobNumber = CreateNewJobNumber()
            ' When no account object exists yet, the check above is skipped and the account is
            ' built from the user ID after the job number has been created.
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(sbarPanUserID.Text)
            End If

            objIPTDec = New TradEPermit.UC.InPayment(strJobNumber, sbarPanCRNumber.Text, sbarPanUserID.Text)
            ' The message type is set on both TradeNetMessage and Header, so both carry "IPTDEC".
            objIPTDec.TradeNetMessage.MessageType = "IPTDEC"
            objIPTDec.Header.MessageType = "IPTDEC"

            frmIPTDECDeclaration = New TradEPermit.InPayment.frmInPaymentDeclaration(objIPTDec)
            ' RecordType "New" together with the job-numbered object tells the form it is editing
            ' a fresh declaration, not one from the explorer.
            frmIPTDECDeclaration.RecordType = "New"
            frmIPTDECDeclaration.CRNumber = sbarPanCRNumber.Text
            frmIPTDECDeclaration.UserID = sbarPanUserID.Text
            frmIPTDECDeclaration.MailboxID = sbarPanMailboxID.Text
            frmIPTDECDeclaration.Bind_Controls()

            objReports = New Reports
            ' The audit text ends with the new job number, so each created declaration can be
            ' traced to its number.
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "IPTDEC", _
                                         "Created New IPTDEC Declaration : " + strJobNumber)
            objReports = Nothing

            frmIPTDECDeclaration.ShowDialog()
            Me.Cursor = Cursors.Default

            objIPTDec = Nothing
            strJobNumber = Nothing
            excError = Nothing
        Catch ex As System.Exception
            Me.Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "IPTDEC", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            ' The form is Nothing if the failure came before it was constructed, for example from
            ' the sequence check, hence the test before Dispose.
            If frmIPTDECDeclaration IsNot Nothing Then frmIPTDECDeclaration.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#End Region

#Region "INP"
#Region "Explorers n Update"
    ''' <summary>
    ''' The INP explorers repeat the IPT pattern with InNonPayment forms and INPDEC, INPPMT and
    ''' INPUPT audit tags.
    ''' </summary>
    Private Sub LoadINPDecExplorer()
        Dim frmINPDecExplorer As New TradEPermit.InNonPayment.frmInNonPaymentExplorer

        Try
            frmINPDecExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmINPDecExplorer.DisplayUserID = sbarPanUserID.Text
            frmINPDecExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmINPDecExplorer.TaskName = "Edit"
            frmINPDecExplorer.Bind_Controls()
            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "INPDEC", _
                                         "Selected INPDEC Explorer")
            objReports = Nothing
            frmINPDecExplorer.ShowDialog()
        Catch excError As System.Exception
            Throw excError
        Finally
            frmINPDecExplorer.Dispose()
            FlushMemory()
        End Try
    End Sub

    Private Sub LoadINPPmtExplorer()
        Dim frmINPPmtExplorer As New TradEPermit.InNonPayment.frmInNonPaymentPermitExplorer

        Try
            frmINPPmtExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmINPPmtExplorer.DisplayUserID = sbarPanUserID.Text
            frmINPPmtExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmINPPmtExplorer.TaskName = "Edit"
            ' As with the IPT permit explorer, only the permit explorer is given the account type.
            frmINPPmtExplorer.DisplayAccountType = pstrAccountType
            frmINPPmtExplorer.Bind_Controls()
            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "INPPMT", _
                                         "Selected INPPMT Explorer")
            objReports = Nothing
            frmINPPmtExplorer.ShowDialog()
        Catch excError As System.Exception
            Throw excError
        Finally
            frmINPPmtExplorer.Dispose()
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the INP update explorer. Errors are rethrown to the caller after Finally disposes the
    ''' form.
    ''' </summary>
    Private Sub LoadINPUptExplorer()
        Dim frmINPUptExplorer As New TradEPermit.InNonPaymentUpdate.frmInNonPaymentUpdatePermitExplorer
        Try
            frmINPUptExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmINPUptExplorer.DisplayUserID = sbarPanUserID.Text
            frmINPUptExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmINPUptExplorer.TaskName = "Edit"
            frmINPUptExplorer.Bind_Controls()
            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "INPUPT", _
                                         "Selected INPUPT Explorer")
            objReports = Nothing
            frmINPUptExplorer.ShowDialog()
        Catch excError As System.Exception
            Throw excError
        Finally
            frmINPUptExplorer.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#Region "Declaration"
    ''' <summary>
    ''' Same flow as LoadIPTDEC, but the object is an InNonPayment tagged INPDEC. The sequence
    ''' check, job number order and error handling are the same.
    ''' </summary>
    Private Sub LoadINPDEC()
        Dim excError As CalnoRix.Utilities.CalnoRixException
        Dim objINPDec As TradEPermit.UC.InNonPayment
        Dim frmINPDECDeclaration As TradEPermit.InNonPayment.frmInNonPaymentDeclaration = Nothing
        Dim objReports As Reports
        Dim strJobNumber As String = ""
        Dim intSequenceNumber As Integer = 0

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Blank MailboxTypeForSequence stops the declaration before a job number is taken, and
            ' non-administrators see the message.
            If Not mobjAccount Is Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    excError = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw excError
                End If
            End If
            strJobNumber = CreateNewJobNumber()
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(sbarPanUserID.Text)
            End If

            objINPDec = New TradEPermit.UC.InNonPayment(strJobNumber, sbarPanCRNumber.Text, sbarPanUserID.Text)
            ' Both message type fields must carry "INPDEC" for the non-payment declaration.
            objINPDec.TradeNetMessage.MessageType = "INPDEC"
            objINPDec.Header.MessageType = "INPDEC"

            frmINPDECDeclaration = New TradEPermit.InNonPayment.frmInNonPaymentDeclaration(objINPDec)
            frmINPDECDeclaration.RecordType = "New"
            frmINPDECDeclaration.CRNumber = sbarPanCRNumber.Text
            frmINPDECDeclaration.UserID = sbarPanUserID.Text
            frmINPDECDeclaration.MailboxID = sbarPanMailboxID.Text
            frmINPDECDeclaration.Bind_Controls()

            objReports = New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "INPDEC", _
                                         "Created New INPDEC Declaration : " + strJobNumber)
            objReports = Nothing


            ' The form is shown modally, so the cursor reset and cleanup below run only after the
            ' user closes it.
            frmINPDECDeclaration.ShowDialog()
            Me.Cursor = Cursors.Default

            objINPDec = Nothing
            strJobNumber = Nothing
            excError = Nothing
        Catch ex As System.Exception
            Me.Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "INPDEC", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            ' Dispose is guarded because the form may not exist when an exception occurred early.
            If frmINPDECDeclaration IsNot Nothing Then frmINPDECDeclaration.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#End Region

#Region "TNM"
#Region "Explorers n Update"
    ''' <summary>
    ''' The transhipment movement explorers follow the same context, bind, audit and show order,
    ''' with TNPDEC, TNPPMT and TNPUPT audit tags.
    ''' </summary>
    Private Sub LoadTNPDecExplorer()
        Dim frmTNPDecExplorer As New TradEPermit.TranshipmentMovement.frmTranshipmentMovementExplorer

        Try
            frmTNPDecExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmTNPDecExplorer.DisplayUserID = sbarPanUserID.Text
            frmTNPDecExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmTNPDecExplorer.TaskName = "Edit"
            frmTNPDecExplorer.Bind_Controls()
            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "TNPDEC", _
                                         "Selected TNPDEC Explorer")
            objReports = Nothing
            frmTNPDecExplorer.ShowDialog()
        Catch excError As System.Exception
            Throw excError
        Finally
            frmTNPDecExplorer.Dispose()
            FlushMemory()
        End Try
    End Sub

    Private Sub LoadTNPPmtExplorer()
        Dim frmTNPPmtExplorer As New TradEPermit.TranshipmentMovement.frmTranshipmentMovementPermitExplorer

        Try
            frmTNPPmtExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmTNPPmtExplorer.DisplayUserID = sbarPanUserID.Text
            frmTNPPmtExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmTNPPmtExplorer.TaskName = "Edit"
            ' Again only the permit explorer is given pstrAccountType.
            frmTNPPmtExplorer.DisplayAccountType = pstrAccountType
            frmTNPPmtExplorer.Bind_Controls()
            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "TNPPMT", _
                                         "Selected TNPPMT Explorer")
            objReports = Nothing
            frmTNPPmtExplorer.ShowDialog()
        Catch excError As System.Exception
            Throw excError
        Finally
            frmTNPPmtExplorer.Dispose()
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the transhipment movement update explorer. It is disposed in Finally and exceptions
    ''' are rethrown.
    ''' </summary>
    Private Sub LoadTNPUptExplorer()
        Dim frmTNPUptExplorer As New TradEPermit.TranshipmentMovementUpdate.frmTranshipmentMovementUpdatePermitExplorer

        Try
            frmTNPUptExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmTNPUptExplorer.DisplayUserID = sbarPanUserID.Text
            frmTNPUptExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmTNPUptExplorer.TaskName = "Edit"
            frmTNPUptExplorer.Bind_Controls()
            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "TNPUPT", _
                                         "Selected TNPUPT Explorer")
            objReports = Nothing
            frmTNPUptExplorer.ShowDialog()
        Catch excError As System.Exception
            Throw excError
        Finally
            frmTNPUptExplorer.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#Region "Declaration"
    ''' <summary>
    ''' Same flow as LoadIPTDEC for a TranshipmentMovement object tagged TNPDEC. The created job
    ''' number appears in the audit entry.
    ''' </summary>
    Private Sub LoadTNPDEC()
        Dim excError As CalnoRix.Utilities.CalnoRixException
        Dim objTNPDec As TradEPermit.UC.TranshipmentMovement
        Dim frmTNPDECDeclaration As TradEPermit.TranshipmentMovement.frmTranshipmentMovementDeclaration = Nothing
        Dim objReports As Reports
        Dim strJobNumber As String = ""
        Dim intSequenceNumber As Integer = 0

        Try
            Me.Cursor = Cursors.WaitCursor
            ' As in the other declaration loaders, the sequence check runs only for an already
            ' existing account object.
            If Not mobjAccount Is Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    excError = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw excError
                End If
            End If
            strJobNumber = CreateNewJobNumber()
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(sbarPanUserID.Text)
            End If

            objTNPDec = New TradEPermit.UC.TranshipmentMovement(strJobNumber, sbarPanCRNumber.Text, sbarPanUserID.Text)
            ' TradeNetMessage and Header both receive "TNPDEC".
            objTNPDec.TradeNetMessage.MessageType = "TNPDEC"
            objTNPDec.Header.MessageType = "TNPDEC"

            frmTNPDECDeclaration = New TradEPermit.TranshipmentMovement.frmTranshipmentMovementDeclaration(objTNPDec)
            frmTNPDECDeclaration.RecordType = "New"
            frmTNPDECDeclaration.CRNumber = sbarPanCRNumber.Text
            frmTNPDECDeclaration.UserID = sbarPanUserID.Text
            frmTNPDECDeclaration.MailboxID = sbarPanMailboxID.Text
            frmTNPDECDeclaration.Bind_Controls()

            objReports = New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "TNPDEC", _
                                         "Created New TNPDEC Declaration : " + strJobNumber)
            objReports = Nothing

            frmTNPDECDeclaration.ShowDialog()
            Me.Cursor = Cursors.Default

            objTNPDec = Nothing
            excError = Nothing
        Catch ex As System.Exception
            ' Errors from any step, including the sequence check, end here with the cursor reset
            ' and the error logged in ErrorDatabase.
            Me.Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "TNPDEC", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            If frmTNPDECDeclaration IsNot Nothing Then frmTNPDECDeclaration.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#End Region

#Region "OUT"

#Region "Explorers n Update"
    ''' <summary>
    ''' The outward explorers follow the same order as the others, with OUTDEC, OUTPMT and OUTUPT
    ''' audit tags.
    ''' </summary>
    Private Sub LoadOUTDecExplorer()
        Dim frmOUTDecExplorer As New TradEPermit.Outward.frmOutwardExplorer

        Try
            frmOUTDecExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmOUTDecExplorer.DisplayUserID = sbarPanUserID.Text
            frmOUTDecExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmOUTDecExplorer.TaskName = "Edit"
            frmOUTDecExplorer.Bind_Controls()

            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "OUTDEC", _
                                         "Selected OUTDEC Explorer")
            objReports = Nothing

            frmOUTDecExplorer.ShowDialog()
        Catch excError As System.Exception
            Throw excError
        Finally
            frmOUTDecExplorer.Dispose()
            ' Both outward declaration and permit explorers clear their variable after Dispose.
            frmOUTDecExplorer = Nothing
            FlushMemory()
        End Try
    End Sub

    Private Sub LoadOUTPmtExplorer()
        Dim frmOUTPmtExplorer As New TradEPermit.Outward.frmOutwardPermitExplorer

        Try
            frmOUTPmtExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmOUTPmtExplorer.DisplayUserID = sbarPanUserID.Text
            frmOUTPmtExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmOUTPmtExplorer.TaskName = "Edit"
            ' The outward permit explorer is also given the account type before Bind_Controls.
            frmOUTPmtExplorer.DisplayAccountType = pstrAccountType
            frmOUTPmtExplorer.Bind_Controls()

            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "OUTPMT", _
                                         "Selected OUTPMT Explorer")
            objReports = Nothing

            frmOUTPmtExplorer.ShowDialog()
        Catch excError As System.Exception
            Throw excError
        Finally
            frmOUTPmtExplorer.Dispose()
            frmOUTPmtExplorer = Nothing
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the outward update explorer. It receives the status-bar context without an account
    ''' type and passes exceptions to the caller.
    ''' </summary>
    Private Sub LoadOUTUptExplorer()
        Dim frmOUTUptExplorer As New TradEPermit.OutwardUpdate.frmOutwardUpdatePermitExplorer

        Try
            frmOUTUptExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmOUTUptExplorer.DisplayUserID = sbarPanUserID.Text
            frmOUTUptExplorer.DisplayMailboxID = sbarPanMailboxID.Text
            frmOUTUptExplorer.TaskName = "Edit"
            frmOUTUptExplorer.Bind_Controls()
            Dim objReports As New Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, _
                                         sbarPanUserID.Text, _
                                         "OUTUPT", _
                                         "Selected OUTUPT Explorer")
            objReports = Nothing
            frmOUTUptExplorer.ShowDialog()
        Catch excError As System.Exception
            Throw excError
        Finally
            frmOUTUptExplorer.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#End Region

End Class
