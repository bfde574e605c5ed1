' Menu shortcuts on frmMain that open the permit dialogs: new OUTDEC and COODEC declarations,
' cancellation forms for IPTUPD, INPUPD, TNPUPD and OUTUPD, explorer and reference forms for
' existing records, refund references, a reset-send dialog, the CCN exporter and activation-key
' entry. Most dialogs take the CR number, user ID and mailbox ID from the status bar panels, have
' Bind_Controls called, get an audit-trail entry written, and are then shown modally. Loaders that
' create a record check the shared mobjAccount for a sequence range, call CreateNewJobNumber, wrap
' that job number in a TradEPermit.UC object and pass it to the form's constructor, handling their
' own errors. Explorer and reference loaders rethrow errors to their caller, and every Finally
' calls FlushMemory.
Option Explicit On

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Easy Shortcut to the menu"

    ''' <summary>
    ''' Opens a blank outward declaration under a newly generated job number. Errors are caught and
    ''' reported inside this method, so the caller never receives an exception from it.
    ''' </summary>
    Private Sub LoadOUTDEC()

        '---------------------------------------
        'Purpose : To Load OUTDEC form
        '----------------------------------------

        Dim strJobNumber As String = ""
        ' Declared as Nothing outside the Try so the Finally block can test it and dispose it,
        ' even when the failure happens before the form is constructed.
        Dim frmOutwardDeclaration As TradEPermit.Outward.frmOutwardDeclaration = Nothing
        Dim intCounter As Integer = 0

        Try

            ' The wait cursor is put back on two paths: after the dialog closes on success, and at
            ' the top of the Catch block on failure.
            Me.Cursor = Cursors.WaitCursor

            ' Check whether sequence number ranges had been assigned to this account
            If mobjAccount IsNot Nothing Then
                ' This check runs only when an account object already exists. An empty or
                ' whitespace-only MailboxTypeForSequence stops the method before a job number is
                ' generated. The exception thrown here goes to the Catch below, like any other
                ' error. When mobjAccount is Nothing, the check is skipped, and the account is
                ' created only after the job number.
                If Len(mobjAccount.MailboxTypeForSequence.Trim()) = 0 Then
                    Dim ex As New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw ex
                End If
            End If

            ' The job number has to exist before the UC object is built because it is a
            ' constructor argument. The same value appears in the audit text, so the audit entry
            ' names the record being created.
            strJobNumber = CreateNewJobNumber()

            ' mobjAccount is shared across frmMain and is built lazily from the user ID shown in
            ' the status bar. Later loaders reuse the same instance.
            If mobjAccount Is Nothing Then mobjAccount = New TradEConnectUC.Account(sbarPanUserID.Text)

            ' When user clicks on the New Declaration button
            Dim objOutwardUC As New TradEPermit.UC.Outward(strJobNumber, sbarPanCRNumber.Text, sbarPanUserID.Text)

            ' Both the TradeNetMessage and the Header carry a message type. Setting both to OUTDEC
            ' keeps them in agreement before the form receives the object.
            objOutwardUC.TradeNetMessage.MessageType = "OUTDEC"
            objOutwardUC.Header.MessageType = "OUTDEC"

            ' The form works on the UC object passed in here. RecordType "New" and the session
            ' values below are set before Bind_Controls so binding runs with them in place.
            frmOutwardDeclaration = New TradEPermit.Outward.frmOutwardDeclaration(objOutwardUC)
            frmOutwardDeclaration.RecordType = "New"
            frmOutwardDeclaration.CRNumber = sbarPanCRNumber.Text
            frmOutwardDeclaration.UserID = sbarPanUserID.Text
            frmOutwardDeclaration.MailboxID = sbarPanMailboxID.Text

            frmOutwardDeclaration.Bind_Controls()

            ' A new audit writer is created for each entry and released straight after use. No
            ' audit object is kept between calls.
            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            ' The entry is written before the dialog opens, so it is recorded even if the user
            ' closes the form without saving. With a job number of J1, the text reads "Created New
            ' OUTDEC Declaration : J1".
            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "OUTDEC", "Created New OUTDEC Declaration : " & strJobNumber)

            AuditTrailobject = Nothing

            ' ShowDialog blocks until the user closes the form, so the lines after it run only
            ' then. Closing a form shown this way does not dispose it, which is why the Finally
            ' block disposes it.
            frmOutwardDeclaration.ShowDialog()

            Me.Cursor = Cursors.Default

            objOutwardUC = Nothing

        Catch ex As Exception

            Me.Cursor = Cursors.Default

            ' Administrators get the exception written through CalnoRixExceptionEvent.Log and see
            ' no message box. Every other user sees the message in a box titled OUTDEC.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then

                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)

            Else
                MessageBox.Show(ex.Message, "OUTDEC", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            ' Runs after either branch, so the error database receives every exception regardless
            ' of the user's role.
            TradEConnectDC.ErrorDatabase.LogException(ex)

        Finally

            ' The Nothing test covers failures before the form was constructed, such as a missing
            ' sequence range. FlushMemory runs on both success and failure.
            If frmOutwardDeclaration IsNot Nothing Then frmOutwardDeclaration.Dispose()
            FlushMemory()


        End Try

    End Sub

    ''' <summary>
    ''' Opens the certificate-of-origin declaration explorer in Edit mode. Any error is rethrown
    ''' after Finally runs, so the menu code that called this decides what the user sees.
    ''' </summary>
    Private Sub LoadCOODecExplorer()

        '----------------------------------------------------
        'Purpose    : To Load COO Declaration Explorer Form
        '-----------------------------------------------------

        Dim frmCertificateOfOriginExplorer As New TradEPermit.CertificateOfOrigin.frmCertificateOfOriginExplorer

        ' The form is created before the Try, so if its constructor fails, the Finally block does
        ' not run. Once inside the Try, Finally always disposes the form.
        Try

            frmCertificateOfOriginExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmCertificateOfOriginExplorer.DisplayUserID = sbarPanUserID.Text
            frmCertificateOfOriginExplorer.DisplayMailboxID = sbarPanMailboxID.Text

            ' TaskName is set before Bind_Controls, together with the three display values, so
            ' binding runs with all of them in place.
            frmCertificateOfOriginExplorer.TaskName = "Edit"

            frmCertificateOfOriginExplorer.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            ' The audit entry is recorded before the explorer is shown, and it is written even if
            ' the user does nothing in the explorer.
            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "COODEC", "Selected COODEC Explorer")

            AuditTrailobject = Nothing

            frmCertificateOfOriginExplorer.ShowDialog()

        Catch ex As Exception

            ' The exception passes to the caller only after the Finally block below has disposed
            ' the form and called FlushMemory.
            Throw ex

        Finally

            frmCertificateOfOriginExplorer.Dispose()


            FlushMemory()

        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as the COO declaration explorer, but opens the approval explorer. It also
    ''' passes the account type, which the other explorers here do not receive.
    ''' </summary>
    Private Sub LoadCOODciExplorer()

        '----------------------------------------------------
        'Purpose    : To Load COO Import Certificate Explorer Form
        '-----------------------------------------------------

        Dim frmCertificateOfOriginApprovalExplorer As New TradEPermit.CertificateOfOrigin.frmCertificateOfOriginApprovalExplorer

        Try

            frmCertificateOfOriginApprovalExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            frmCertificateOfOriginApprovalExplorer.DisplayUserID = sbarPanUserID.Text
            frmCertificateOfOriginApprovalExplorer.DisplayMailboxID = sbarPanMailboxID.Text

            ' The account type comes from the application-wide AppPublicVariables.pstrAccountType
            ' rather than from a status bar panel like the other three values.
            frmCertificateOfOriginApprovalExplorer.DisplayAccountType = AppPublicVariables.pstrAccountType

            frmCertificateOfOriginApprovalExplorer.TaskName = "Edit"

            frmCertificateOfOriginApprovalExplorer.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "COODCI", "Selected COODCI Explorer")

            AuditTrailobject = Nothing

            frmCertificateOfOriginApprovalExplorer.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            frmCertificateOfOriginApprovalExplorer.Dispose()


            FlushMemory()

        End Try

    End Sub

    ''' <summary>
    ''' Mirrors LoadOUTDEC step for step, using a CertificateOfOrigin UC object and the COODEC
    ''' message type. Errors are handled here rather than rethrown.
    ''' </summary>
    Private Sub LoadCOODEC()


        '----------------------------------------
        'Purpose : To Load COODEC form
        '----------------------------------------

        Dim strJobNumber As String = ""
        Dim frmCOODeclaration As TradEPermit.CertificateOfOrigin.frmCertificateOfOriginDeclaration = Nothing
        Dim intCounter As Integer = 0

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Check whether sequence number ranges had been assigned to this account
            If mobjAccount IsNot Nothing Then
                ' This check is skipped when mobjAccount is Nothing. Otherwise, a blank sequence
                ' mailbox type raises an exception before CreateNewJobNumber is called.
                If Len(mobjAccount.MailboxTypeForSequence.Trim()) = 0 Then
                    Dim ex As New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw ex
                End If
            End If

            strJobNumber = CreateNewJobNumber()

            If mobjAccount Is Nothing Then mobjAccount = New TradEConnectUC.Account(sbarPanUserID.Text)

            ' When user clicks on the New declaration button
            Dim objCOOUC As New TradEPermit.UC.CertificateOfOrigin(strJobNumber, sbarPanCRNumber.Text, sbarPanUserID.Text)
            ' The TradeNetMessage and Header message types are both set to COODEC so they match
            ' before the declaration form is built around the object.
            objCOOUC.TradeNetMessage.MessageType = "COODEC"
            objCOOUC.Header.MessageType = "COODEC"

            frmCOODeclaration = New TradEPermit.CertificateOfOrigin.frmCertificateOfOriginDeclaration(objCOOUC)

            frmCOODeclaration.RecordType = "New"
            frmCOODeclaration.CRNumber = sbarPanCRNumber.Text
            frmCOODeclaration.UserID = sbarPanUserID.Text
            frmCOODeclaration.MailboxID = sbarPanMailboxID.Text

            frmCOODeclaration.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            ' Written before ShowDialog, so a creation entry exists even when the user abandons
            ' the new declaration.
            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "COODEC", "Created New COODEC Declaration : " & strJobNumber)

            AuditTrailobject = Nothing

            frmCOODeclaration.ShowDialog()

            Me.Cursor = Cursors.Default

            objCOOUC = Nothing

        Catch ex As Exception

            Me.Cursor = Cursors.Default

            ' Administrators get the exception logged as an event with no dialog. Other users see
            ' the message under the COODEC caption. Both paths then log to the error database.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then

                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)

            Else
                MessageBox.Show(ex.Message, "COODEC", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            TradEConnectDC.ErrorDatabase.LogException(ex)

        Finally

            ' The form variable stays Nothing if the failure happened before construction, so it
            ' is disposed only when it exists.
            If frmCOODeclaration IsNot Nothing Then frmCOODeclaration.Dispose()
            FlushMemory()


        End Try
    End Sub

    ''' <summary>
    ''' Opens the IPTUPD explorer in Edit mode with the session's CR number, user ID and mailbox ID.
    ''' Errors are rethrown after cleanup.
    ''' </summary>
    Private Sub LoadIPTUpdExplorer()
        '-----------------------------------------------
        'Purpose    : To Load the IPTUPD explorer
        '-----------------------------------------------

        Dim objIPTUpdExplorer As New TradEPermit.InPaymentUpdate.frmInPaymentUpdateExplorer
        Try

            ' Supply the items to the receiving form

            objIPTUpdExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            objIPTUpdExplorer.DisplayUserID = sbarPanUserID.Text
            objIPTUpdExplorer.DisplayMailboxID = sbarPanMailboxID.Text

            ' Edit is the task mode passed to every explorer in this file. It is set before
            ' Bind_Controls.
            objIPTUpdExplorer.TaskName = "Edit"

            objIPTUpdExplorer.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "IPTUPD", "Selected Load IPTUPD Explorer")

            AuditTrailobject = Nothing

            objIPTUpdExplorer.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            ' Disposal is explicit because a form shown with ShowDialog is not disposed when it
            ' closes.
            objIPTUpdExplorer.Dispose()

            ' Allow the system resources to collect memory
            FlushMemory()

        End Try
    End Sub

    ''' <summary>
    ''' Opens the IPTUPD reference form. Unlike the explorers, it receives no TaskName, only the
    ''' three session values, before binding.
    ''' </summary>
    Private Sub LoadAmendmentIPTUPD()
        '----------------------------------------------------
        'Purpose    : To load the IPTUPD references
        '-----------------------------------------------------

        Dim frmIptUpdExplorerRef As New TradEPermit.InPaymentUpdate.frmInPaymentUpdateReference
        Dim strTradeNetJobNumber As String = ""
        Try
            frmIptUpdExplorerRef.DisplayCRNumber = sbarPanCRNumber.Text
            frmIptUpdExplorerRef.DisplayUserID = sbarPanUserID.Text
            frmIptUpdExplorerRef.DisplayMailboxID = sbarPanMailboxID.Text

            frmIptUpdExplorerRef.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "IPTUPD", "Selected IPTUPD References")

            AuditTrailobject = Nothing

            ' The form is modal. Disposal and FlushMemory in Finally run only after the user
            ' closes it or an error occurs.
            frmIptUpdExplorerRef.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            frmIptUpdExplorerRef.Dispose()

            ' Allow the system resources to collect memory
            FlushMemory()

        End Try

    End Sub

    ''' <summary>
    ''' Opens the INPUPD explorer in Edit mode. Errors are rethrown to the caller once Finally has
    ''' disposed the form.
    ''' </summary>
    Private Sub LoadINPUpdExplorer()
        '-----------------------------------------------
        'Purpose    : To Load the INPUPD explorer
        '-----------------------------------------------

        Dim objINPUpdExplorer As New TradEPermit.InNonPaymentUpdate.frmInNonPaymentUpdateExplorer
        Try

            objINPUpdExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            objINPUpdExplorer.DisplayUserID = sbarPanUserID.Text
            objINPUpdExplorer.DisplayMailboxID = sbarPanMailboxID.Text

            objINPUpdExplorer.TaskName = "Edit"

            objINPUpdExplorer.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "INPUPD", "Selected Load INPUPD Explorer")

            AuditTrailobject = Nothing

            ' Shown after the audit entry, so the audit entry records the selection even if the
            ' explorer is closed at once.
            objINPUpdExplorer.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            objINPUpdExplorer.Dispose()

            ' Allow the system resources to collect memory
            FlushMemory()

        End Try

    End Sub

    ''' <summary>
    ''' Opens the INPUPD reference form with the session values. No TaskName is set, and errors are
    ''' rethrown after cleanup.
    ''' </summary>
    Private Sub LoadAmendmentINPUPD()
        '-----------------------------------------------------
        'Purpose    : To Load the INPUPD explorer reference
        '-----------------------------------------------------

        Dim objINPUpdExplorerRef As New TradEPermit.InNonPaymentUpdate.frmInNonPaymentUpdateReference
        Try

            objINPUpdExplorerRef.DisplayCRNumber = sbarPanCRNumber.Text
            objINPUpdExplorerRef.DisplayUserID = sbarPanUserID.Text
            objINPUpdExplorerRef.DisplayMailboxID = sbarPanMailboxID.Text

            objINPUpdExplorerRef.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "INPUPD", "Selected INPUPD References")

            AuditTrailobject = Nothing

            objINPUpdExplorerRef.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            objINPUpdExplorerRef.Dispose()

            ' Allow the system resources to collect memory
            FlushMemory()

        End Try
    End Sub

    ''' <summary>
    ''' Opens the TNPUPD (transhipment movement update) explorer in Edit mode. Errors are rethrown
    ''' after disposal.
    ''' </summary>
    Private Sub LoadTNPUpdExplorer()
        '-----------------------------------------------------
        'Purpose    : To Load the TNPUPD explorer
        '-----------------------------------------------------

        Dim objTNPUpdExplorer As New TradEPermit.TranshipmentMovementUpdate.frmTranshipmentMovementUpdateExplorer
        Try

            objTNPUpdExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            objTNPUpdExplorer.DisplayUserID = sbarPanUserID.Text
            objTNPUpdExplorer.DisplayMailboxID = sbarPanMailboxID.Text

            objTNPUpdExplorer.TaskName = "Edit"

            objTNPUpdExplorer.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "TNPUPD", "Selected Load TNPUPD Explorer")

            AuditTrailobject = Nothing

            objTNPUpdExplorer.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            objTNPUpdExplorer.Dispose()

            ' Allow the system resources to collect memory
            FlushMemory()

        End Try
    End Sub

    ''' <summary>
    ''' Opens the TNPUPD reference form with the session values. The audit entry is labelled TNPUPD
    ''' References.
    ''' </summary>
    Private Sub LoadAmendmentTNPUPD()
        '-----------------------------------------------------
        'Purpose    : To Load the TNPUPD reference
        '-----------------------------------------------------

        Dim objTNPUpdReference As New TradEPermit.TranshipmentMovementUpdate.frmTranshipmentMovementUpdateReference
        Try
            objTNPUpdReference.DisplayCRNumber = sbarPanCRNumber.Text
            objTNPUpdReference.DisplayUserID = sbarPanUserID.Text
            objTNPUpdReference.DisplayMailboxID = sbarPanMailboxID.Text

            objTNPUpdReference.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "TNPUPD", "Selected TNPUPD References")

            AuditTrailobject = Nothing

            objTNPUpdReference.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            objTNPUpdReference.Dispose()

            ' Allow the system resources to collect memory
            FlushMemory()

        End Try
    End Sub

    ''' <summary>
    ''' Opens the OUTUPD explorer in Edit mode with the session values. Errors are rethrown to the
    ''' caller after Finally runs.
    ''' </summary>
    Private Sub LoadOUTUpdExplorer()
        '-----------------------------------------------------------------------
        'Purpose        : To Load the OUTUPD explorer
        '-----------------------------------------------------------------------

        Dim objOUTUpdExplorer As New TradEPermit.OutwardUpdate.frmOutwardUpdateExplorer

        Try

            objOUTUpdExplorer.DisplayCRNumber = sbarPanCRNumber.Text
            objOUTUpdExplorer.DisplayUserID = sbarPanUserID.Text
            objOUTUpdExplorer.DisplayMailboxID = sbarPanMailboxID.Text

            objOUTUpdExplorer.TaskName = "Edit"

            objOUTUpdExplorer.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "OUTUPD", "Selected Load OUTUPD Explorer")

            AuditTrailobject = Nothing

            objOUTUpdExplorer.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            objOUTUpdExplorer.Dispose()

            FlushMemory()

        End Try
    End Sub

    ''' <summary>
    ''' Opens the OUTUPD reference form. It follows the same bind, audit, modal show and dispose
    ''' sequence as the other reference loaders.
    ''' </summary>
    Private Sub LoadAmendmentOUTUPD()
        '----------------------------------------------------------------------------
        'Purpose    : To load amendment Outward Update
        '-----------------------------------------------------------------------------

        Dim objOUTUpdRef As New TradEPermit.OutwardUpdate.frmOutwardUpdateReference
        Try
            objOUTUpdRef.DisplayCRNumber = sbarPanCRNumber.Text
            objOUTUpdRef.DisplayUserID = sbarPanUserID.Text
            objOUTUpdRef.DisplayMailboxID = sbarPanMailboxID.Text

            objOUTUpdRef.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "OUTUPD", "Selected OUTUPD References")

            AuditTrailobject = Nothing

            objOUTUpdRef.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            objOUTUpdRef.Dispose()

            FlushMemory()

        End Try
    End Sub

    ''' <summary>
    ''' Starts a new IPTUPD cancellation under a fresh job number. updateType is passed unchanged to
    ''' the cancellation form, and this method never inspects it. Errors are handled here, not
    ''' rethrown.
    ''' </summary>
    Private Sub LoadCancellationIPTUPD(ByVal updateType As String)
        Dim strJobNumber As String = ""
        Dim frmCancellation As TradEPermit.Cancel.frmCancellation = Nothing
        Dim intCounter As Integer = 0

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Check whether sequence number ranges had been assigned to this account
            If mobjAccount IsNot Nothing Then
                ' This check applies only when an account already exists. A blank sequence mailbox
                ' type aborts the method before any job number is taken.
                If Len(mobjAccount.MailboxTypeForSequence.Trim()) = 0 Then
                    Dim ex As New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw ex
                End If
            End If

            strJobNumber = CreateNewJobNumber()

            If mobjAccount Is Nothing Then mobjAccount = New TradEConnectUC.Account(sbarPanUserID.Text)

            ' This UC constructor takes two more arguments than the other cancellation loaders
            ' use: the message type IPTUPD and an empty string.
            Dim objIPTUC As New TradEPermit.UC.InPaymentUpdate(strJobNumber, sbarPanCRNumber.Text, sbarPanUserID.Text, "IPTUPD", "")

            ' The message type lives on the nested InPayment object. The update indicator code CNL
            ' is set on the InPaymentUpdate part, before the form sees the object.
            objIPTUC.InPayment.TradeNetMessage.MessageType = "IPTUPD"
            objIPTUC.InPaymentUpdate.UpdateIndicatorCode = "CNL"
            objIPTUC.InPayment.Header.MessageType = "IPTUPD"

            ' The same frmCancellation type serves all four cancellation loaders. Only the UC
            ' object passed in and the MessageType property set below differ.
            frmCancellation = New TradEPermit.Cancel.frmCancellation(objIPTUC)


            frmCancellation.UpdateType = updateType
            frmCancellation.RecordType = "New"

            frmCancellation.CRNumber = sbarPanCRNumber.Text
            frmCancellation.UserID = sbarPanUserID.Text
            frmCancellation.MailboxID = sbarPanMailboxID.Text

            ' MessageType is assigned after construction, so the form's constructor cannot rely on
            ' it. It is in place before Bind_Controls.
            frmCancellation.MessageType = "IPTUPD"

            frmCancellation.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            ' The audit action here is LoadIPTUPD rather than IPTUPD, and the message ends with
            ' the new job number.
            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "LoadIPTUPD", "Declare a new Cancellation IPTUPD " & strJobNumber)

            AuditTrailobject = Nothing

            frmCancellation.ShowDialog()

            Me.Cursor = Cursors.Default

            objIPTUC = Nothing

        Catch ex As Exception

            Me.Cursor = Cursors.Default

            ' Administrators have the exception logged with no dialog. Other users see it under
            ' the IPTUPD caption. Both paths end with the error-database write.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then

                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)

            Else
                MessageBox.Show(ex.Message, "IPTUPD", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            TradEConnectDC.ErrorDatabase.LogException(ex)

        Finally

            ' The form is disposed only if construction was reached. FlushMemory runs on every
            ' exit from the Try.
            If frmCancellation IsNot Nothing Then frmCancellation.Dispose()
            FlushMemory()


        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the IPTUPD cancellation, but it builds an InNonPaymentUpdate UC object and sets
    ''' the message type to INPUPD.
    ''' </summary>
    Private Sub LoadCancellationINPUPD(ByVal updateType As String)

        '----------------------------------------------------------------------------
        'Purpose    : To load the Cancellation INPUPD
        '-----------------------------------------------------------------------------

        Dim strJobNumber As String = ""
        Dim frmCancellation As TradEPermit.Cancel.frmCancellation = Nothing
        Dim intCounter As Integer = 0

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Check whether sequence number ranges had been assigned to this account
            If mobjAccount IsNot Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim()) = 0 Then
                    Dim ex As New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw ex
                End If
            End If

            strJobNumber = CreateNewJobNumber()

            If mobjAccount Is Nothing Then mobjAccount = New TradEConnectUC.Account(sbarPanUserID.Text)

            ' Unlike the IPTUPD variant, this constructor takes only the job number, CR number and
            ' user ID.
            Dim objINPUC As New TradEPermit.UC.InNonPaymentUpdate(strJobNumber, sbarPanCRNumber.Text, sbarPanUserID.Text)

            objINPUC.InNonPayment.TradeNetMessage.MessageType = "INPUPD"
            ' The CNL indicator goes on the InNonPaymentUpdate part, while both message-type
            ' fields sit on the nested InNonPayment object.
            objINPUC.InNonPaymentUpdate.UpdateIndicatorCode = "CNL"
            objINPUC.InNonPayment.Header.MessageType = "INPUPD"

            frmCancellation = New TradEPermit.Cancel.frmCancellation(objINPUC)

            frmCancellation.UpdateType = updateType
            frmCancellation.RecordType = "New"

            frmCancellation.CRNumber = sbarPanCRNumber.Text
            frmCancellation.UserID = sbarPanUserID.Text
            frmCancellation.MailboxID = sbarPanMailboxID.Text

            ' This tells the shared cancellation form which of the four update kinds it holds.
            frmCancellation.MessageType = "INPUPD"

            frmCancellation.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "LoadINPUPD", "Declare a new Cancellation INPUPD " & strJobNumber)

            AuditTrailobject = Nothing

            frmCancellation.ShowDialog()

            Me.Cursor = Cursors.Default

            objINPUC = Nothing

        Catch ex As Exception

            Me.Cursor = Cursors.Default

            ' The error branch matches the other cancellation loaders, with the INPUPD caption on
            ' the message box.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then

                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)

            Else
                MessageBox.Show(ex.Message, "INPUPD", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            TradEConnectDC.ErrorDatabase.LogException(ex)

        Finally

            If frmCancellation IsNot Nothing Then frmCancellation.Dispose()
            FlushMemory()


        End Try
    End Sub

    ''' <summary>
    ''' Builds a TNPUPD cancellation around a TranshipmentMovementUpdate UC object. updateType is
    ''' forwarded to the form unchanged.
    ''' </summary>
    Private Sub LoadCancellationTNPUPD(ByVal updateType As String)

        '----------------------------------------------------------------------------
        'Purpose    : To load the Cancellation TNPUPD
        '-----------------------------------------------------------------------------

        Dim strJobNumber As String = ""
        Dim frmCancellation As TradEPermit.Cancel.frmCancellation = Nothing
        Dim intCounter As Integer = 0

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Check whether sequence number ranges had been assigned to this account
            If mobjAccount IsNot Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim()) = 0 Then
                    Dim ex As New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw ex
                End If
            End If

            strJobNumber = CreateNewJobNumber()

            If mobjAccount Is Nothing Then mobjAccount = New TradEConnectUC.Account(sbarPanUserID.Text)

            ' The job number from CreateNewJobNumber becomes the identity of the new cancellation
            ' record.
            Dim objTNPUC As New TradEPermit.UC.TranshipmentMovementUpdate(strJobNumber, sbarPanCRNumber.Text, sbarPanUserID.Text)

            objTNPUC.TranshipmentMovement.TradeNetMessage.MessageType = "TNPUPD"
            ' The indicator CNL is set on the TranshipmentMovementUpdate part, and the TNPUPD
            ' message type on the nested TranshipmentMovement.
            objTNPUC.TranshipmentMovementUpdate.UpdateIndicatorCode = "CNL"
            objTNPUC.TranshipmentMovement.Header.MessageType = "TNPUPD"

            frmCancellation = New TradEPermit.Cancel.frmCancellation(objTNPUC)

            frmCancellation.UpdateType = updateType
            frmCancellation.RecordType = "New"

            frmCancellation.CRNumber = sbarPanCRNumber.Text
            frmCancellation.UserID = sbarPanUserID.Text
            frmCancellation.MailboxID = sbarPanMailboxID.Text

            frmCancellation.MessageType = "TNPUPD"

            frmCancellation.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            ' The audit action is LoadTNPUPD, followed by the job number, and it is recorded
            ' before the dialog opens.
            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "LoadTNPUPD", "Declare a new Cancellation TNPUPD " & strJobNumber)

            AuditTrailobject = Nothing

            frmCancellation.ShowDialog()

            Me.Cursor = Cursors.Default

            objTNPUC = Nothing

        Catch ex As Exception

            Me.Cursor = Cursors.Default

            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then

                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)

            Else
                MessageBox.Show(ex.Message, "TNPUPD", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            TradEConnectDC.ErrorDatabase.LogException(ex)

        Finally

            ' The Nothing test covers failures before construction, such as a blank sequence
            ' range.
            If frmCancellation IsNot Nothing Then frmCancellation.Dispose()
            FlushMemory()

        End Try

    End Sub

    ''' <summary>
    ''' Builds an OUTUPD cancellation around an OutwardUpdate UC object, following the same check,
    ''' job-number, bind, audit and modal-show sequence.
    ''' </summary>
    Private Sub LoadCancellationOUTUPD(ByVal updateType As String)
        '--------------------------------------------------------------------
        'Purpose    : To Load the Cancellation OUTUPD
        '--------------------------------------------------------------------

        Dim strJobNumber As String = ""
        Dim frmCancellation As TradEPermit.Cancel.frmCancellation = Nothing
        Dim intCounter As Integer = 0

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Check whether sequence number ranges had been assigned to this account
            If mobjAccount IsNot Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim()) = 0 Then
                    Dim ex As New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw ex
                End If
            End If

            strJobNumber = CreateNewJobNumber()

            If mobjAccount Is Nothing Then mobjAccount = New TradEConnectUC.Account(sbarPanUserID.Text)

            ' The OutwardUpdate UC holds a nested Outward object, which carries the message type
            ' fields.
            Dim objOutwardUpdUC As New TradEPermit.UC.OutwardUpdate(strJobNumber, sbarPanCRNumber.Text, sbarPanUserID.Text)

            objOutwardUpdUC.Outward.TradeNetMessage.MessageType = "OUTUPD"
            ' CNL goes on the OutwardUpdate part. Both the TradeNetMessage and the Header of the
            ' nested Outward are set to OUTUPD.
            objOutwardUpdUC.OutwardUpdate.UpdateIndicatorCode = "CNL"
            objOutwardUpdUC.Outward.Header.MessageType = "OUTUPD"

            frmCancellation = New TradEPermit.Cancel.frmCancellation(objOutwardUpdUC)

            frmCancellation.UpdateType = updateType

            frmCancellation.RecordType = "New"
            frmCancellation.CRNumber = sbarPanCRNumber.Text
            frmCancellation.UserID = sbarPanUserID.Text
            frmCancellation.MailboxID = sbarPanMailboxID.Text

            frmCancellation.MessageType = "OUTUPD"

            frmCancellation.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "LoadOUTUPD", "Declare a new Cancellation OUTUPD " & strJobNumber)

            AuditTrailobject = Nothing

            ' The cursor is reset and the UC reference released only after the modal dialog
            ' closes.
            frmCancellation.ShowDialog()
            Me.Cursor = Cursors.Default
            objOutwardUpdUC = Nothing

        Catch ex As Exception

            Me.Cursor = Cursors.Default

            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then

                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)

            Else
                MessageBox.Show(ex.Message, "OUTUPD", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If

            TradEConnectDC.ErrorDatabase.LogException(ex)

        Finally

            If frmCancellation IsNot Nothing Then frmCancellation.Dispose()
            FlushMemory()


        End Try
    End Sub

    ''' <summary>
    ''' Opens the refund reference form with the session values. The audit entry is written under
    ''' the Refund action, and errors are rethrown after cleanup.
    ''' </summary>
    Private Sub LoadRefundIPTUPD()
        '----------------------------------------------------
        'Purpose    : To load the Refund IPTUPD
        '-----------------------------------------------------

        Dim frmRefundRef As New TradEPermit.Refund.frmRefundReference

        Try
            frmRefundRef.DisplayCRNumber = sbarPanCRNumber.Text
            frmRefundRef.DisplayUserID = sbarPanUserID.Text
            frmRefundRef.DisplayMailboxID = sbarPanMailboxID.Text

            frmRefundRef.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports

            ' The audit action is Refund, but the text describes it as an IPTUPD reference
            ' selection.
            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Refund", "Selected IPTUPD References - For Refund")

            AuditTrailobject = Nothing

            frmRefundRef.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            frmRefundRef.Dispose()

            ' Allow the system resources to collect memory
            FlushMemory()

        End Try
    End Sub

    ''' <summary>
    ''' Opens the reset-status dialog. It gets the CR number, user ID and the flag S through its
    ''' constructor rather than through properties. There is no Bind_Controls call.
    ''' </summary>
    Private Sub LoadResetSend()
        '-------------------------------------------------------------
        'Purpose : To load the Reset Send form
        '-------------------------------------------------------------

        Dim ResetSend As New CalnoRixCommunication.MHXResetStatus(sbarPanCRNumber.Text, sbarPanUserID.Text, "S")

        ' The dialog is built before the Try, so a constructor failure skips the Finally block.
        ' After that point, it is always disposed.
        Try

            ' Write to Audit Trail
            Dim clsAudit As New CalnoRix.Reports.Reports
            clsAudit.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "ResetSend", "Selected ResetSend")
            clsAudit = Nothing

            ' Modal, so disposal in Finally happens only after the user closes the dialog.
            ResetSend.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            ResetSend.Dispose()

            FlushMemory()

        End Try
    End Sub

    ''' <summary>
    ''' Opens the CCN exporter. Only the CR number and user ID are passed, with no mailbox ID, and
    ''' errors are rethrown after cleanup.
    ''' </summary>
    Private Sub LoadCCN()
        '----------------------------------------------------------------------------
        'Purpose    : To load CCN Exporter.
        '-----------------------------------------------------------------------------

        Dim frmExport As New CCN.frmExport

        Try
            frmExport.DisplayCRNumber = sbarPanCRNumber.Text
            frmExport.DisplayUserID = sbarPanUserID.Text
            frmExport.Bind_Controls()

            Dim AuditTrailobject As New CalnoRix.Reports.Reports
            ' The audit text appends the user ID after the colon, so the user appears both as a
            ' parameter and in the message.
            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "CCN", "Selected CCN Explorer :" & sbarPanUserID.Text)
            AuditTrailobject = Nothing

            frmExport.ShowDialog()

        Catch ex As Exception

            Throw ex

        Finally

            frmExport.Dispose()
            ' The variable is cleared after disposal, so nothing later in the method holds the
            ' disposed form.
            frmExport = Nothing
            ' Allow the system resources to collect memory
            FlushMemory()

        End Try
    End Sub

    'Release activation key
    Private Sub LoadActivationKey()
        ' Collects a serial key, checks that its decrypted text matches part of the account's
        ' mailbox ID, and if so stores the key and its registration date on mobjAccount.
        ' mobjAccount must already exist; if it is Nothing, the resulting exception goes to the
        ' Catch below.
        Dim frmSK As New frmSerialKey
        ' The crypto helper is built with the algorithm name TripleDES and is used both to decrypt
        ' the key text and to extract its date.
        Dim objCrypt8 As New CalnoRix.Utilities.CalnoRixCryptoG("TripleDES")

        Try
            Dim AuditTrailobject As New CalnoRix.Reports.Reports
            AuditTrailobject.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "ActivationKey", "Selected ActivationKey:" & sbarPanUserID.Text)
            AuditTrailobject = Nothing

            ' The audit entry is written before the dialog opens, so it is recorded even when the
            ' user cancels.
            frmSK.ShowDialog()
            ' The key is copied onto the account before the result is checked, so a cancelled
            ' dialog still replaces SerialKey in memory. Update is never called on that path.
            mobjAccount.SerialKey = frmSK.SerialKey
            ' On Cancel the form is disposed and the method leaves. Exit Sub inside a Try still
            ' runs the Finally block, so FlushMemory is called.
            If frmSK.DialogResult = Windows.Forms.DialogResult.Cancel Then
                frmSK.Dispose()
                frmSK = Nothing
                Exit Sub
            Else
                Dim strActivationKey As String = ""
                ' The stored key is decrypted into plain text for the length and prefix checks
                ' below.
                strActivationKey = objCrypt8.Decrypt(mobjAccount.SerialKey)
                ' The key is accepted only if the decrypted text is at least 18 characters long
                ' after trimming. Shorter text goes to the Invalid Serial Key message.
                If Len(strActivationKey.Trim()) > 17 Then
                    ' Mid is 1-based. The first 7 characters of the decrypted key must equal the 7
                    ' mailbox ID characters starting at position 6. For the mailbox ID
                    ' ABCDE1234567XY, those characters are 1234567.
                    If Mid(strActivationKey.Trim(), 1, 7) = Mid(mobjAccount.MailboxID, 6, 7) Then
                        mobjAccount.SerialKey = mobjAccount.SerialKey
                        ' The registration date is recovered from the same encrypted key. Update
                        ' then saves both values, and this is the only path here that saves
                        ' anything.
                        mobjAccount.RegistrationDate = objCrypt8.DecryptDate(mobjAccount.SerialKey)
                        mobjAccount.Update()
                    Else
                        ' A prefix mismatch shows an error and leaves. The account keeps the new
                        ' SerialKey in memory, but it is not saved.
                        MessageBox.Show("Invalid Serial Key", "Check Serial Key", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                Else
                    MessageBox.Show("Invalid Serial Key", "Check Serial Key", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            End If
            frmSK.Dispose()

        Catch ex As Exception

            ' Only administrators get an event-log entry, and no user sees a message box on
            ' failure. The error-database write below runs for everyone.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            End If

            TradEConnectDC.ErrorDatabase.LogException(ex)

        Finally
            ' Runs on every exit, including the Exit Sub paths taken on cancel and on an invalid
            ' key.
            FlushMemory()
        End Try

    End Sub

#End Region

End Class
