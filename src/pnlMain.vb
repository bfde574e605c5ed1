''' <summary>
''' Drives a main panel that opens declaration forms, reference pickers, mailbox send and receive
''' windows and in-tray explorers, and paints an animated gradient caption. Each handler that
''' creates a declaration or cancellation follows the same steps: load and cache the user's account,
''' reject an account with no sequence type, get a twelve-character job number from
''' CreateNewJobNumber, build the message object and its form, write an audit entry, then show the
''' form modally. Failures are logged for administrators, shown to other users, and always written
''' to the error database. Every click handler ends in FlushMemory, and the paint handler and timer
''' share m_Middle and m_Delta.
''' </summary>
Public Class pnlMain
    Inherits CalnoRix.Windows.Control.Base.PaneCaption
#Region "Windows Single Application"
    ''' <summary>
    ''' Win32 call used by FlushMemory with -1 for both sizes, which asks Windows to trim the given
    ''' process's working set, moving its pages out of physical memory. A nonzero return means
    ''' success; no caller here reads the result.
    ''' </summary>
    Public Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal process As IntPtr, ByVal minimumWorkingSetSize As Integer, ByVal maximumWorkingSetSize As Integer) As Integer
#End Region
    ''' <summary>
    ''' Recipient mailbox loaded on the first out-tray or received-declaration click, with
    ''' ModuleName "IPTDEC", and then reused by both handlers. Its PrimaryRecipientMailbox is passed
    ''' to the send and receive windows.
    ''' </summary>
    Private mobjRecipientMailbox As TradEConnectUC.RecipientMailbox
    ''' <summary>
    ''' Account for the current CR number and user, loaded by the first declaration or cancellation
    ''' click. Nothing in this class clears it, so later clicks reuse the same loaded values. Its
    ''' MailboxTypeForSequence picks the sequence record that CreateNewJobNumber reads and updates.
    ''' </summary>
    Private mobjAccount As TradEConnectUC.Account
    ''' <summary>
    ''' Position of the middle gradient stop of the caption. AnimatedCaption_Paint keeps it between
    ''' 0 and 1 and moves it by m_Delta on each paint.
    ''' </summary>
    Private m_Middle As Single = 0
    ''' <summary>
    ''' Step added to m_Middle on each paint. The only change made to it is negation, so it is
    ''' always +0.1 or -0.1.
    ''' </summary>
    Private m_Delta As Single = 0.1
    Private mfrmMe As CalnoRix.Utilities.CalnoRixForm

#Region "Class/Sub/Function"
    ''' <summary>
    ''' Gets the next job number for the account's sequence type and saves the value used. The
    ''' sequence record is built from the CR number and mobjAccount.MailboxTypeForSequence, so
    ''' mobjAccount must be loaded first; callers also check that the type is not blank. Every
    ''' creating handler calls this with the same account, so all declaration and cancellation types
    ''' share one daily counter. The result is the eight-character date from StringFormatDateNow
    ''' followed by the sequence padded to four digits. For example, if 41 was the last number used
    ''' today, the result is the date followed by "0042".
    ''' </summary>
    Private Function CreateNewJobNumber() As String
        Dim objSeq As TradEConnectUC.SequenceNumber
        Dim objAccount As TradEConnectUC.Account
        Dim objException As CalnoRix.Utilities.CalnoRixException

        Dim pstrJobNumber As String = ""
        Dim intSequence As Integer = 0
        Dim strFormatSequence As String = ""
        Dim strDateNow As String = ""
        Try

            ' If mobjAccount is Nothing, reading MailboxTypeForSequence raises a
            ' NullReferenceException before any record is loaded.
            objSeq = New TradEConnectUC.SequenceNumber(AppPublicVariables.pstrCRNumber, mobjAccount.MailboxTypeForSequence)
            objSeq.LoadRecord()
            ' The counter restarts each calendar day. When the stored date is today, the last used
            ' value is incremented. Otherwise today's first number is PermitStartSequence. For
            ' example, with a stored date from an earlier day and a start of 501, the first number
            ' today is 501, however far the earlier day went.
            If objSeq.PermitSequenceDate = Date.Now.Date Then
                intSequence = objSeq.PermitSequence + 1
            Else
                ' The new date is written back only by the Update below. If a later check throws,
                ' the record keeps its old date and number.
                objSeq.PermitSequenceDate = Date.Now.Date
                intSequence = objSeq.PermitStartSequence
            End If
            ' The range is checked after the increment. With an end of 500 and 500 already used
            ' today, 501 exceeds the end and this message is thrown. Nothing is saved, so every
            ' later request today fails the same way until the range or the date changes.
            If intSequence > objSeq.PermitEndSequence Then
                objException = New CalnoRix.Utilities.CalnoRixException("No job number left today in the sequence number range assigned to this account.  Please check Account Configuration.")
                Throw objException
            End If
            strDateNow = StringFormatDateNow()
            ' Pads on the left to four digits according to length: 7 becomes "0007", 42 becomes
            ' "0042", 501 becomes "0501", and 9999 stays as it is. A value of five or more digits
            ' matches no case and leaves strFormatSequence empty, and the length check below then
            ' rejects the number.
            Select Case Len(intSequence.ToString)
                Case 1
                    strFormatSequence = "000" & intSequence.ToString
                Case 2
                    strFormatSequence = "00" & intSequence.ToString
                Case 3
                    strFormatSequence = "0" & intSequence.ToString
                Case 4
                    strFormatSequence = intSequence.ToString
            End Select
            ' Eight date characters followed by four sequence characters make the twelve the check
            ' below needs.
            pstrJobNumber = strDateNow & strFormatSequence
            ' Only a twelve-character number is saved and returned. Any other length throws before
            ' Update runs, so a rejected number never advances the stored sequence.
            If Len(pstrJobNumber.Trim) <> 12 Then
                objException = New CalnoRix.Utilities.CalnoRixException("Invalid Job Number. Please check User Profile.")
                Throw objException
            Else
                ' The stored sequence and its date are saved only here, after every check has
                ' passed, so the number returned is the one recorded as used.
                objSeq.PermitSequence = intSequence
                objSeq.Update()
            End If
        Catch ex As Exception
            Throw ex
        Finally
            objSeq = Nothing
            intSequence = Nothing
            strFormatSequence = Nothing
            strDateNow = Nothing
            objException = Nothing
        End Try
        Return pstrJobNumber
    End Function
    ''' <summary>
    ''' Builds today's date as year, two-digit month and two-digit day. For example, month 3 and day
    ''' 7 give the year followed by "0307". The length stays eight while the year has four digits,
    ''' and CreateNewJobNumber's twelve-character check depends on that. Each part is read from
    ''' Date.Now separately.
    ''' </summary>
    Private Function StringFormatDateNow() As String
        Dim strDateNow As String = ""
        Dim intMonth As String = ""
        Dim intDay As String = ""
        Try
            intMonth = Date.Now.Month.ToString
            intDay = Date.Now.Day.ToString
            ' IIf evaluates both branches and returns Object, and & turns the result back into
            ' text. Month 11 stays "11", while month 4 becomes "04".
            strDateNow = Date.Now.Year.ToString & IIf(Len(intMonth) = 1, "0" + intMonth, intMonth) & IIf(Len(intDay) = 1, "0" + intDay, intDay)
        Catch ex As Exception
            Throw ex
        Finally
            intMonth = Nothing
            intDay = Nothing
        End Try
        Return strDateNow
    End Function
    ''' <summary>
    ''' Saves 21 sequence-range records for the current CR number, with types "SEQRANGE_A" through
    ''' "SEQRANGE_U". Range A covers the whole of 1 to 9999. B through T split that span into blocks
    ''' of 500, from B at 1–500 up to T at 9001–9500, and U covers 9501–9999, which is 499 numbers.
    ''' No end goes above 9999, the largest value CreateNewJobNumber can pad to four digits.
    ''' </summary>
    Private Sub CreateSequenceRange()
        ' A new SequenceNumber is created for each range, so each Save gets only the values set
        ' just before it.
        Dim objSeq As New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        ' Range A overlaps every later range because it covers the whole four-digit space on its
        ' own.
        objSeq.SequenceRangeType = "SEQRANGE_A"
        objSeq.PermitStartSequence = 1
        objSeq.PermitEndSequence = 9999
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_B"
        objSeq.PermitStartSequence = 1
        objSeq.PermitEndSequence = 500
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_C"
        ' Each block starts one after the previous block's end (B ends at 500, C starts at 501),
        ' so B through U do not overlap each other.
        objSeq.PermitStartSequence = 501
        objSeq.PermitEndSequence = 1000
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_D"
        objSeq.PermitStartSequence = 1001
        objSeq.PermitEndSequence = 1500
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_E"
        objSeq.PermitStartSequence = 1501
        objSeq.PermitEndSequence = 2000
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_F"
        objSeq.PermitStartSequence = 2001
        objSeq.PermitEndSequence = 2500
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_G"
        objSeq.PermitStartSequence = 2501
        objSeq.PermitEndSequence = 3000
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_H"
        objSeq.PermitStartSequence = 3001
        objSeq.PermitEndSequence = 3500
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_I"
        objSeq.PermitStartSequence = 3501
        objSeq.PermitEndSequence = 4000
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_J"
        objSeq.PermitStartSequence = 4001
        objSeq.PermitEndSequence = 4500
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_K"
        objSeq.PermitStartSequence = 4501
        objSeq.PermitEndSequence = 5000
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_L"
        objSeq.PermitStartSequence = 5001
        objSeq.PermitEndSequence = 5500
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_M"
        objSeq.PermitStartSequence = 5501
        objSeq.PermitEndSequence = 6000
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_N"
        objSeq.PermitStartSequence = 6001
        objSeq.PermitEndSequence = 6500
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_O"
        objSeq.PermitStartSequence = 6501
        objSeq.PermitEndSequence = 7000
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_P"
        objSeq.PermitStartSequence = 7001
        objSeq.PermitEndSequence = 7500
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_Q"
        objSeq.PermitStartSequence = 7501
        objSeq.PermitEndSequence = 8000
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_R"
        objSeq.PermitStartSequence = 8001
        objSeq.PermitEndSequence = 8500
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_S"
        objSeq.PermitStartSequence = 8501
        objSeq.PermitEndSequence = 9000
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_T"
        objSeq.PermitStartSequence = 9001
        objSeq.PermitEndSequence = 9500
        objSeq.Save()
        objSeq = Nothing

        objSeq = New TradEConnectUC.SequenceNumber
        objSeq.CompanyCRNumber = AppPublicVariables.pstrCRNumber
        objSeq.SequenceRangeType = "SEQRANGE_U"
        ' The last block stops at 9999, so its numbers still fit in four padded digits.
        objSeq.PermitStartSequence = 9501
        objSeq.PermitEndSequence = 9999
        objSeq.Save()
        objSeq = Nothing
    End Sub
    ''' <summary>
    ''' Creates a new IPTDEC declaration. The steps run in this order: load the account, check its
    ''' sequence type, get and save a job number, build the message object and form, write the audit
    ''' entry, show the form. The number is saved before the form is built, and nothing here gives
    ''' it back. A failure later in this handler, or a form the user closes without saving, still
    ''' uses up that number.
    ''' </summary>
    Private Sub IPTDEC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IPTDEC.Click
        Dim frm As TradEPermit.InPayment.frmInPaymentDeclaration = Nothing
        Dim objPayment As TradEPermit.UC.InPayment
        Dim objAudit As CalnoRix.Reports.Reports
        Dim objException As CalnoRix.Utilities.CalnoRixException
        Dim pstrJobNumber As String = ""
        Dim intSequence As Integer = 0
        Try
            ' In this handler the wait cursor is reset only in Catch or Finally, so it stays set
            ' on the panel while the dialog is open.
            Cursor = Cursors.WaitCursor
            ' The account is loaded once for the panel and cached in mobjAccount. Later clicks of
            ' any creating handler reuse it without reloading.
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account
                mobjAccount.CRNumber = AppPublicVariables.pstrCRNumber
                mobjAccount.UserID = AppPublicVariables.pstrUserID
                mobjAccount.LoadRecord()
            End If
            If mobjAccount IsNot Nothing Then
                ' A blank mailbox type would leave CreateNewJobNumber with no sequence record to
                ' use, so it is checked first. The exception goes to the Catch below: it is
                ' logged, no number is drawn and no form opens. A user who is not an
                ' administrator is shown the message.
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    objException = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw objException
                End If
            End If
            ' The sequence is advanced and saved here. From this point the number is used up, even
            ' if building the message object or the form below throws.
            pstrJobNumber = CreateNewJobNumber()
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(AppPublicVariables.pstrUserID)
            End If
            ' The new job number, CR number and user ID go into the message object, and the form
            ' is then built around that object.
            objPayment = New TradEPermit.UC.InPayment(pstrJobNumber, AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID)
            ' The same type code is set on both the TradeNet message and the header; every
            ' creating handler sets the two together.
            objPayment.TradeNetMessage.MessageType = "IPTDEC"
            objPayment.Header.MessageType = "IPTDEC"
            frm = New TradEPermit.InPayment.frmInPaymentDeclaration(objPayment)
            ' The record type and identity properties are all assigned before Bind_Controls. Every
            ' form handler in this panel keeps that order.
            frm.RecordType = "New"
            frm.CRNumber = AppPublicVariables.pstrCRNumber
            frm.UserID = AppPublicVariables.pstrUserID
            frm.MailboxID = AppPublicVariables.pstrMailboxID
            frm.Bind_Controls()

            ' The audit entry is written before ShowDialog, so the creation and its job number are
            ' recorded whatever the user then does in the form.
            objAudit = New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(mobjAccount.CRNumber, mobjAccount.UserID, "IPTDEC", "Created New IPTDEC Declaration : " & pstrJobNumber)
            objAudit = Nothing

            ' The dialog is modal: the handler waits here until the form closes, and the Finally
            ' then disposes it.
            frm.ShowDialog()
            objPayment = Nothing
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "IPTDEC", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            ' frm is assigned only after its constructor returns. A failure before that leaves it
            ' Nothing, and nothing is disposed.
            If frm IsNot Nothing Then frm.Dispose()
            Cursor = Cursors.Default
            pstrJobNumber = Nothing
            objException = Nothing
            ' FlushMemory runs on every exit path, whether the handler succeeded or failed.
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as IPTDEC_Click, using InNonPayment and the code "INPDEC" for the message type,
    ''' audit entry and error caption.
    ''' </summary>
    Private Sub InnonpaymentToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InnonpaymentToolStripMenuItem1.Click
        Dim frm As TradEPermit.InNonPayment.frmInNonPaymentDeclaration = Nothing
        Dim objNonPayment As TradEPermit.UC.InNonPayment
        Dim objAudit As CalnoRix.Reports.Reports
        Dim objException As CalnoRix.Utilities.CalnoRixException
        Dim pstrJobNumber As String = ""
        Dim intSequence As Integer = 0
        Try
            Cursor = Cursors.WaitCursor
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account
                mobjAccount.CRNumber = AppPublicVariables.pstrCRNumber
                mobjAccount.UserID = AppPublicVariables.pstrUserID
                mobjAccount.LoadRecord()
            End If
            If mobjAccount IsNot Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    objException = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw objException
                End If
            End If
            ' Uses the same account sequence record as IPTDEC, so numbers for both types come from
            ' one daily counter.
            pstrJobNumber = CreateNewJobNumber()
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(AppPublicVariables.pstrUserID)
            End If
            objNonPayment = New TradEPermit.UC.InNonPayment(pstrJobNumber, AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID)
            objNonPayment.TradeNetMessage.MessageType = "INPDEC"
            objNonPayment.Header.MessageType = "INPDEC"
            frm = New TradEPermit.InNonPayment.frmInNonPaymentDeclaration(objNonPayment)
            frm.RecordType = "New"
            frm.CRNumber = AppPublicVariables.pstrCRNumber
            frm.UserID = AppPublicVariables.pstrUserID
            frm.MailboxID = AppPublicVariables.pstrMailboxID
            frm.Bind_Controls()

            objAudit = New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(mobjAccount.CRNumber, mobjAccount.UserID, "INPDEC", "Created New INPDEC Declaration : " & pstrJobNumber)
            objAudit = Nothing

            frm.ShowDialog()
            objNonPayment = Nothing
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "INPDEC", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            If frm IsNot Nothing Then frm.Dispose()
            Cursor = Cursors.Default
            pstrJobNumber = Nothing
            objException = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as IPTDEC_Click, using Outward and "OUTDEC". Here the cursor is also reset as
    ''' soon as the dialog closes.
    ''' </summary>
    Private Sub OutwardToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutwardToolStripMenuItem1.Click
        Dim frm As TradEPermit.Outward.frmOutwardDeclaration = Nothing
        Dim objOutward As TradEPermit.UC.Outward
        Dim objAudit As CalnoRix.Reports.Reports
        Dim objException As CalnoRix.Utilities.CalnoRixException
        Dim pstrJobNumber As String = ""
        Dim intSequence As Integer = 0
        Try
            Cursor = Cursors.WaitCursor
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account
                mobjAccount.CRNumber = AppPublicVariables.pstrCRNumber
                mobjAccount.UserID = AppPublicVariables.pstrUserID
                mobjAccount.LoadRecord()
            End If
            If mobjAccount IsNot Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    objException = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw objException
                End If
            End If
            pstrJobNumber = CreateNewJobNumber()
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(AppPublicVariables.pstrUserID)
            End If
            objOutward = New TradEPermit.UC.Outward(pstrJobNumber, AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID)
            objOutward.TradeNetMessage.MessageType = "OUTDEC"
            objOutward.Header.MessageType = "OUTDEC"
            frm = New TradEPermit.Outward.frmOutwardDeclaration(objOutward)
            frm.RecordType = "New"
            frm.CRNumber = AppPublicVariables.pstrCRNumber
            frm.UserID = AppPublicVariables.pstrUserID
            frm.MailboxID = AppPublicVariables.pstrMailboxID
            frm.Bind_Controls()

            objAudit = New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(mobjAccount.CRNumber, mobjAccount.UserID, "OUTDEC", "Created New OUTDEC Declaration : " & pstrJobNumber)
            objAudit = Nothing

            frm.ShowDialog()
            ' The cursor resets once the modal form returns, before the Finally runs.
            Cursor = Cursors.Default
            objOutward = Nothing
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "OUTDEC", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            If frm IsNot Nothing Then frm.Dispose()
            Cursor = Cursors.Default
            pstrJobNumber = Nothing
            objException = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as IPTDEC_Click, using TranshipmentMovement and "TNPDEC". Its Finally does not
    ''' reset the cursor; the success path resets it after the dialog and the failure path resets it
    ''' in Catch.
    ''' </summary>
    Private Sub TranshipmentMovementToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TranshipmentMovementToolStripMenuItem1.Click
        Dim frm As TradEPermit.TranshipmentMovement.frmTranshipmentMovementDeclaration = Nothing
        Dim objTranshipment As TradEPermit.UC.TranshipmentMovement
        Dim objAudit As CalnoRix.Reports.Reports
        Dim objException As CalnoRix.Utilities.CalnoRixException
        Dim pstrJobNumber As String = ""
        Dim intSequence As Integer = 0
        Try
            Cursor = Cursors.WaitCursor
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account
                mobjAccount.CRNumber = AppPublicVariables.pstrCRNumber
                mobjAccount.UserID = AppPublicVariables.pstrUserID
                mobjAccount.LoadRecord()
            End If
            If mobjAccount IsNot Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    objException = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw objException
                End If
            End If
            pstrJobNumber = CreateNewJobNumber()
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(AppPublicVariables.pstrUserID)
            End If
            objTranshipment = New TradEPermit.UC.TranshipmentMovement(pstrJobNumber, AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID)
            objTranshipment.TradeNetMessage.MessageType = "TNPDEC"
            objTranshipment.Header.MessageType = "TNPDEC"
            frm = New TradEPermit.TranshipmentMovement.frmTranshipmentMovementDeclaration(objTranshipment)

            frm.RecordType = "New"
            frm.CRNumber = AppPublicVariables.pstrCRNumber
            frm.UserID = AppPublicVariables.pstrUserID
            frm.MailboxID = AppPublicVariables.pstrMailboxID
            frm.Bind_Controls()

            objAudit = New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(mobjAccount.CRNumber, mobjAccount.UserID, "TNPDEC", "Created New TNPDEC Declaration : " & pstrJobNumber)
            objAudit = Nothing

            frm.ShowDialog()
            Cursor = Cursors.Default
            objTranshipment = Nothing
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "TNPDEC", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            ' Only frm is disposed here. Both earlier paths have already reset the cursor.
            If frm IsNot Nothing Then frm.Dispose()
            pstrJobNumber = Nothing
            objException = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as IPTDEC_Click, using CertificateOfOrigin and "COODEC". Like the transhipment
    ''' handler, it resets the cursor after the dialog and in Catch, not in Finally.
    ''' </summary>
    Private Sub StandaloneCertificateOfOriginToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StandaloneCertificateOfOriginToolStripMenuItem.Click
        Dim frm As TradEPermit.CertificateOfOrigin.frmCertificateOfOriginDeclaration = Nothing
        Dim objCO As TradEPermit.UC.CertificateOfOrigin
        Dim objAudit As CalnoRix.Reports.Reports
        Dim objException As CalnoRix.Utilities.CalnoRixException
        Dim pstrJobNumber As String = ""
        Dim intSequence As Integer = 0
        Try
            Cursor = Cursors.WaitCursor
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account
                mobjAccount.CRNumber = AppPublicVariables.pstrCRNumber
                mobjAccount.UserID = AppPublicVariables.pstrUserID
                mobjAccount.LoadRecord()
            End If
            If mobjAccount IsNot Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    objException = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw objException
                End If
            End If
            pstrJobNumber = CreateNewJobNumber()
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(AppPublicVariables.pstrUserID)
            End If
            objCO = New TradEPermit.UC.CertificateOfOrigin(pstrJobNumber, AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID)
            objCO.TradeNetMessage.MessageType = "COODEC"
            objCO.Header.MessageType = "COODEC"
            frm = New TradEPermit.CertificateOfOrigin.frmCertificateOfOriginDeclaration(objCO)
            frm.RecordType = "New"
            frm.CRNumber = AppPublicVariables.pstrCRNumber
            frm.UserID = AppPublicVariables.pstrUserID
            frm.MailboxID = AppPublicVariables.pstrMailboxID
            frm.Bind_Controls()

            objAudit = New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(mobjAccount.CRNumber, mobjAccount.UserID, "COODEC", "Created New COODEC Declaration : " & pstrJobNumber)
            objAudit = Nothing

            frm.ShowDialog()
            Cursor = Cursors.Default
            objCO = Nothing
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "COODEC", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            If frm IsNot Nothing Then frm.Dispose()
            pstrJobNumber = Nothing
            objException = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the IPTUPD reference picker. No account is loaded and no job number is drawn; the CR
    ''' number, user and mailbox come straight from AppPublicVariables. On failure a
    ''' non-administrator sees no message, and the error only goes to the error database.
    ''' </summary>
    Private Sub AmendmentIPTUPDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AmendmentIPTUPDToolStripMenuItem.Click
        Dim frm As New TradEPermit.InPaymentUpdate.frmInPaymentUpdateReference
        Dim pstrJobNumber As String = ""
        Try
            frm.DisplayCRNumber = AppPublicVariables.pstrCRNumber
            frm.DisplayUserID = AppPublicVariables.pstrUserID
            frm.DisplayMailboxID = AppPublicVariables.pstrMailboxID
            frm.Bind_Controls()

            Dim objAudit As New CalnoRix.Reports.Reports
            ' The audit entry uses AppPublicVariables rather than mobjAccount, so it works even if
            ' no creating handler has loaded the account yet.
            Call objAudit.Write_Audit_Trail(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "IPTUPD", "Selected IPTUPD References")
            objAudit = Nothing

            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            frm = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the INPUPD reference picker, with the same properties, audit and error handling as the
    ''' IPTUPD picker.
    ''' </summary>
    Private Sub AmendmentINPUPDToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AmendmentINPUPDToolStripMenuItem1.Click
        Dim frm As New TradEPermit.InNonPaymentUpdate.frmInNonPaymentUpdateReference
        Try
            frm.DisplayCRNumber = AppPublicVariables.pstrCRNumber
            frm.DisplayUserID = AppPublicVariables.pstrUserID
            frm.DisplayMailboxID = AppPublicVariables.pstrMailboxID
            frm.Bind_Controls()

            Dim objAudit As New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "INPUPD", "Selected INPUPD References")
            objAudit = Nothing

            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            frm = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the OUTUPD reference picker, with the same flow as the other reference pickers.
    ''' </summary>
    Private Sub AmendmentOUTUPDToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AmendmentOUTUPDToolStripMenuItem2.Click
        Dim frm As New TradEPermit.OutwardUpdate.frmOutwardUpdateReference
        Try
            frm.DisplayCRNumber = AppPublicVariables.pstrCRNumber
            frm.DisplayUserID = AppPublicVariables.pstrUserID
            frm.DisplayMailboxID = AppPublicVariables.pstrMailboxID
            frm.Bind_Controls()
            Dim objAudit As New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "OUTUPD", "Selected OUTUPD References")
            objAudit = Nothing

            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            frm = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the TNPUPD reference picker, with the same flow as the other reference pickers.
    ''' </summary>
    Private Sub AmendmentTNPUPDToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AmendmentTNPUPDToolStripMenuItem3.Click
        Dim frm As New TradEPermit.TranshipmentMovementUpdate.frmTranshipmentMovementUpdateReference
        Try
            frm.DisplayCRNumber = AppPublicVariables.pstrCRNumber
            frm.DisplayUserID = AppPublicVariables.pstrUserID
            frm.DisplayMailboxID = AppPublicVariables.pstrMailboxID
            frm.Bind_Controls()
            Dim objAudit As New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "TNPUPD", "Selected TNPUPD References")
            objAudit = Nothing

            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            frm = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Handles two menu items, and both open the refund reference picker. The audit entry is filed
    ''' under IPTUPD and marked as being for refund.
    ''' </summary>
    Private Sub RefundIPTUPDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefundIPTUPDToolStripMenuItem.Click, InPaymentAmendmentAndRefundToolStripMenuItem.Click
        Dim frm As New TradEPermit.Refund.frmRefundReference
        Try
            frm.DisplayCRNumber = AppPublicVariables.pstrCRNumber
            frm.DisplayUserID = AppPublicVariables.pstrUserID
            frm.DisplayMailboxID = AppPublicVariables.pstrMailboxID
            frm.Bind_Controls()

            Dim objAudit As New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "IPTUPD", "Selected IPTUPD References - For Refund")
            objAudit = Nothing

            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            frm = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Starts a new IPTUPD cancellation. It runs the same account check and job-number step as the
    ''' declaration handlers, then opens an InPaymentUpdate marked with update indicator "CNL" in
    ''' the shared cancellation form.
    ''' </summary>
    Private Sub CancellationIPTUPDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancellationIPTUPDToolStripMenuItem.Click
        Dim mstrUpdateType As String = "Cancellation"
        Dim frm As TradEPermit.Cancel.frmCancellation = Nothing
        Dim objUpdate As TradEPermit.UC.InPaymentUpdate
        Dim objException As CalnoRix.Utilities.CalnoRixException
        Dim objAudit As CalnoRix.Reports.Reports
        Dim pstrJobNumber As String = ""
        Dim intSequence As Integer = 0

        Try
            Cursor = Cursors.WaitCursor
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account
                mobjAccount.CRNumber = AppPublicVariables.pstrCRNumber
                mobjAccount.UserID = AppPublicVariables.pstrUserID
                mobjAccount.LoadRecord()
            End If
            If mobjAccount IsNot Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    objException = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw objException
                End If
            End If
            pstrJobNumber = CreateNewJobNumber()
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(AppPublicVariables.pstrUserID)
            End If
            ' Unlike the other update types here, InPaymentUpdate takes the message type and an
            ' empty string as extra constructor arguments.
            objUpdate = New TradEPermit.UC.InPaymentUpdate(pstrJobNumber, AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "IPTUPD", "")
            objUpdate.InPayment.TradeNetMessage.MessageType = "IPTUPD"
            ' "CNL" goes on the update part. The message type on both the TradeNet message and the
            ' header stays IPTUPD.
            objUpdate.InPaymentUpdate.UpdateIndicatorCode = "CNL"
            objUpdate.InPayment.Header.MessageType = "IPTUPD"
            frm = New TradEPermit.Cancel.frmCancellation(objUpdate)
            ' UpdateType and MessageType tell the shared frmCancellation which update it holds.
            ' The same form class serves all four cancellation handlers.
            frm.UpdateType = mstrUpdateType
            frm.RecordType = "New"
            frm.CRNumber = AppPublicVariables.pstrCRNumber
            frm.UserID = AppPublicVariables.pstrUserID
            frm.MailboxID = AppPublicVariables.pstrMailboxID
            frm.MessageType = "IPTUPD"
            frm.Bind_Controls()

            objAudit = New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "IPTUPD", "Declare a new Cancellation IPTUPD: " & pstrJobNumber)
            objAudit = Nothing

            ' The form is disposed and set to Nothing inside Try, so the Finally check finds
            ' Nothing and skips a second Dispose.
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "IPTUPD", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            If frm IsNot Nothing Then frm.Dispose()
            Cursor = Cursors.Default
            pstrJobNumber = Nothing
            objException = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' INPUPD cancellation: same flow as the IPTUPD one, with InNonPaymentUpdate built from only
    ''' the job number, CR number and user ID.
    ''' </summary>
    Private Sub CancellationINPUPDToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancellationINPUPDToolStripMenuItem1.Click
        Dim mstrUpdateType As String = "Cancellation"
        Dim frm As TradEPermit.Cancel.frmCancellation = Nothing
        Dim objUpdate As TradEPermit.UC.InNonPaymentUpdate
        Dim objException As CalnoRix.Utilities.CalnoRixException
        Dim objAudit As CalnoRix.Reports.Reports
        Dim pstrJobNumber As String = ""
        Dim intSequence As Integer = 0

        Try
            Cursor = Cursors.WaitCursor
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account
                mobjAccount.CRNumber = AppPublicVariables.pstrCRNumber
                mobjAccount.UserID = AppPublicVariables.pstrUserID
                mobjAccount.LoadRecord()
            End If
            If mobjAccount IsNot Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    objException = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw objException
                End If
            End If
            pstrJobNumber = CreateNewJobNumber()
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(AppPublicVariables.pstrUserID)
            End If
            objUpdate = New TradEPermit.UC.InNonPaymentUpdate(pstrJobNumber, AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID)
            objUpdate.InNonPayment.TradeNetMessage.MessageType = "INPUPD"
            ' The cancellation indicator sits on the update part; the message type stays INPUPD.
            objUpdate.InNonPaymentUpdate.UpdateIndicatorCode = "CNL"
            objUpdate.InNonPayment.Header.MessageType = "INPUPD"
            frm = New TradEPermit.Cancel.frmCancellation(objUpdate)
            frm.UpdateType = mstrUpdateType
            frm.RecordType = "New"
            frm.CRNumber = AppPublicVariables.pstrCRNumber
            frm.UserID = AppPublicVariables.pstrUserID
            frm.MailboxID = AppPublicVariables.pstrMailboxID
            frm.MessageType = "INPUPD"
            frm.Bind_Controls()

            objAudit = New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "INPUPD", "Declare a new Cancellation INPUPD: " & pstrJobNumber)
            objAudit = Nothing

            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "INPUPD", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            If frm IsNot Nothing Then frm.Dispose()
            Cursor = Cursors.Default
            pstrJobNumber = Nothing
            objException = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' OUTUPD cancellation: same flow, with OutwardUpdate and the message type "OUTUPD".
    ''' </summary>
    Private Sub CancellationOUTUPDToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancellationOUTUPDToolStripMenuItem2.Click
        Dim mstrUpdateType As String = "Cancellation"
        Dim frm As TradEPermit.Cancel.frmCancellation = Nothing
        Dim objUpdate As TradEPermit.UC.OutwardUpdate
        Dim objException As CalnoRix.Utilities.CalnoRixException
        Dim objAudit As CalnoRix.Reports.Reports
        Dim pstrJobNumber As String = ""
        Dim intSequence As Integer = 0

        Try
            Cursor = Cursors.WaitCursor
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account
                mobjAccount.CRNumber = AppPublicVariables.pstrCRNumber
                mobjAccount.UserID = AppPublicVariables.pstrUserID
                mobjAccount.LoadRecord()
            End If
            If mobjAccount IsNot Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    objException = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw objException
                End If
            End If
            pstrJobNumber = CreateNewJobNumber()
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(AppPublicVariables.pstrUserID)
            End If
            objUpdate = New TradEPermit.UC.OutwardUpdate(pstrJobNumber, AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID)
            objUpdate.Outward.TradeNetMessage.MessageType = "OUTUPD"
            objUpdate.OutwardUpdate.UpdateIndicatorCode = "CNL"
            objUpdate.Outward.Header.MessageType = "OUTUPD"
            frm = New TradEPermit.Cancel.frmCancellation(objUpdate)
            frm.UpdateType = mstrUpdateType
            frm.RecordType = "New"
            frm.CRNumber = AppPublicVariables.pstrCRNumber
            frm.UserID = AppPublicVariables.pstrUserID
            frm.MailboxID = AppPublicVariables.pstrMailboxID
            frm.MessageType = "OUTUPD"
            frm.Bind_Controls()

            objAudit = New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "OUTUPD", "Declare a new Cancellation OUTUPD: " & pstrJobNumber)
            objAudit = Nothing

            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "OUTUPD", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            If frm IsNot Nothing Then frm.Dispose()
            Cursor = Cursors.Default
            pstrJobNumber = Nothing
            objException = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' TNPUPD cancellation: same flow, with TranshipmentMovementUpdate. The cursor is reset right
    ''' after the dialog, and the Finally does not reset it.
    ''' </summary>
    Private Sub CancellationTNPUPDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancellationTNPUPDToolStripMenuItem.Click
        Dim mstrUpdateType As String = "Cancellation"
        Dim frm As TradEPermit.Cancel.frmCancellation = Nothing
        Dim objUpdate As TradEPermit.UC.TranshipmentMovementUpdate
        Dim objException As CalnoRix.Utilities.CalnoRixException
        Dim objAudit As CalnoRix.Reports.Reports
        Dim pstrJobNumber As String = ""
        Dim intSequence As Integer = 0

        Try
            Cursor = Cursors.WaitCursor
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account
                mobjAccount.CRNumber = AppPublicVariables.pstrCRNumber
                mobjAccount.UserID = AppPublicVariables.pstrUserID
                mobjAccount.LoadRecord()
            End If
            If mobjAccount IsNot Nothing Then
                If Len(mobjAccount.MailboxTypeForSequence.Trim) = 0 Then
                    objException = New CalnoRix.Utilities.CalnoRixException("No sequence number range assigned to this account.  Please check Account Configuration.")
                    Throw objException
                End If
            End If
            pstrJobNumber = CreateNewJobNumber()
            If mobjAccount Is Nothing Then
                mobjAccount = New TradEConnectUC.Account(AppPublicVariables.pstrUserID)
            End If
            objUpdate = New TradEPermit.UC.TranshipmentMovementUpdate(pstrJobNumber, AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID)
            objUpdate.TranshipmentMovement.TradeNetMessage.MessageType = "TNPUPD"
            objUpdate.TranshipmentMovementUpdate.UpdateIndicatorCode = "CNL"
            objUpdate.TranshipmentMovement.Header.MessageType = "TNPUPD"
            frm = New TradEPermit.Cancel.frmCancellation(objUpdate)
            frm.UpdateType = mstrUpdateType
            frm.RecordType = "New"
            frm.CRNumber = AppPublicVariables.pstrCRNumber
            frm.UserID = AppPublicVariables.pstrUserID
            frm.MailboxID = AppPublicVariables.pstrMailboxID
            frm.MessageType = "TNPUPD"
            frm.Bind_Controls()

            objAudit = New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "TNPUPD", "Declare a new Cancellation TNPUPD: " & pstrJobNumber)
            objAudit = Nothing

            frm.ShowDialog()
            Cursor = Cursors.Default
            frm.Dispose()
            frm = Nothing
            ' All local references are cleared on success. The Finally then finds frm as Nothing.
            objUpdate = Nothing
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            Else
                MessageBox.Show(ex.Message, "TNPUPD", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            If frm IsNot Nothing Then frm.Dispose()
            pstrJobNumber = Nothing
            objException = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the declaration-entry explorer. It also passes the account type, and the audit entry
    ''' is written under "Create New Explorer" before the explorer opens.
    ''' </summary>
    Private Sub DeclarationEntry_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeclarationEntry.DoubleClick
        Dim frm As New TradEPermit.Shortcut.frmDeclarationEntryExplorer
        Try
            frm.DisplayCRNumber = AppPublicVariables.pstrCRNumber
            frm.DisplayUserID = AppPublicVariables.pstrUserID
            frm.DisplayMailboxID = AppPublicVariables.pstrMailboxID
            frm.DisplayAccountType = AppPublicVariables.pstrAccountType
            frm.Bind_Controls()

            Dim objAudit As New CalnoRix.Reports.Reports
            Call objAudit.Write_Audit_Trail(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, "Create New Explorer", "Selected Create New Shortcut")
            objAudit = Nothing

            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            Cursor = Cursors.Default
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            frm = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the send window for the primary recipient mailbox. It handles both the out-tray
    ''' double-click and a click on its label.
    ''' </summary>
    Private Sub OutTray_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutTray.DoubleClick, lblOutTray.Click
        Try
            ' Loaded once and cached. This handler and the received-declaration handler both look
            ' up module IPTDEC, so whichever runs first loads the record for both.
            If mobjRecipientMailbox Is Nothing Then
                mobjRecipientMailbox = New TradEConnectUC.RecipientMailbox
                mobjRecipientMailbox.ModuleName = "IPTDEC"
                mobjRecipientMailbox.LoadRecord()
            End If
            ' MHXSend takes the CR number before the user ID, while MHXRecv below takes the user
            ' ID first. Each call must keep its own argument order.
            Dim frm As New CalnoRixCommunication.MHXSend(AppPublicVariables.pstrCRNumber, AppPublicVariables.pstrUserID, mobjRecipientMailbox.PrimaryRecipientMailbox, AppPublicVariables.pstrMailboxID, AppPublicVariables.pstrMessageStatus)
            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the receive window for the same cached recipient mailbox. It handles both the
    ''' double-click and a click on the label.
    ''' </summary>
    Private Sub ReceivedDeclaration_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReceivedDeclaration.DoubleClick, lblReceivedDeclaration.Click
        Try
            If mobjRecipientMailbox Is Nothing Then
                mobjRecipientMailbox = New TradEConnectUC.RecipientMailbox
                mobjRecipientMailbox.ModuleName = "IPTDEC"
                mobjRecipientMailbox.LoadRecord()
            End If
            Dim frm As New CalnoRixCommunication.MHXRecv(AppPublicVariables.pstrUserID, AppPublicVariables.pstrCRNumber, mobjRecipientMailbox.PrimaryRecipientMailbox, AppPublicVariables.pstrMailboxID)
            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the in-tray explorer. It also handles the print-by-user-ID menu item, so that menu
    ''' opens the same explorer. No audit entry is written.
    ''' </summary>
    Private Sub InTray_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles InTray.DoubleClick, lblInTray.Click, PrintByUserIDToolStripMenuItem.Click
        Dim frm As New TradEPermit.Shortcut.frmInTrayExplorer
        Try
            frm.DisplayCRNumber = AppPublicVariables.pstrCRNumber
            frm.DisplayUserID = AppPublicVariables.pstrUserID
            frm.DisplayMailboxID = AppPublicVariables.pstrMailboxID
            frm.DisplayAccountType = AppPublicVariables.pstrAccountType
            frm.Bind_Controls()

            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            frm = Nothing
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the mailbox-ID in-tray explorer with the same properties as the in-tray explorer. No
    ''' audit entry is written.
    ''' </summary>
    Private Sub PrintByMailBoxIDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintByMailBoxIDToolStripMenuItem.Click
        Dim frm As New TradEPermit.Shortcut.frmInTrayMailBoxIDExplorer
        Try
            frm.DisplayCRNumber = AppPublicVariables.pstrCRNumber
            frm.DisplayUserID = AppPublicVariables.pstrUserID
            frm.DisplayMailboxID = AppPublicVariables.pstrMailboxID
            frm.DisplayAccountType = AppPublicVariables.pstrAccountType
            frm.Bind_Controls()
            frm.ShowDialog()
            frm.Dispose()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Call CalnoRix.Utilities.CalnoRixExceptionEvent.Log(ex)
            End If
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        Finally
            frm = Nothing
            FlushMemory()
        End Try
    End Sub
#Region "Main Pane Caption MouseHover/MouseLeave"
    ''' <summary>
    ''' Hovering outlines the label and pops up the create-new menu. New Point(3) uses the
    ''' single-integer constructor, which takes X from the low 16 bits and Y from the high 16 bits,
    ''' so the menu appears at X 3, Y 0 relative to the label.
    ''' </summary>
    Private Sub lblDeclarationEntry_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDeclarationEntry.MouseHover
        lblDeclarationEntry.BorderStyle = BorderStyle.FixedSingle
        cmsCreateNew.Show(lblDeclarationEntry, New Point(3))

    End Sub
    ''' <summary>
    ''' Leaving the label only removes the outline. The menu stays open until mnuStrip_MouseLeave
    ''' closes it.
    ''' </summary>
    Private Sub lblDeclarationEntry_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDeclarationEntry.MouseLeave
        lblDeclarationEntry.BorderStyle = BorderStyle.None
    End Sub
    ''' <summary>
    ''' The out-tray label only gets an outline on hover; no menu opens.
    ''' </summary>
    Private Sub lblOutTray_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOutTray.MouseHover
        lblOutTray.BorderStyle = BorderStyle.FixedSingle
    End Sub
    Private Sub lblOutTray_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOutTray.MouseLeave
        lblOutTray.BorderStyle = BorderStyle.None
    End Sub
    Private Sub lblReceivedDeclaration_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblReceivedDeclaration.MouseHover
        lblReceivedDeclaration.BorderStyle = BorderStyle.FixedSingle
    End Sub
    Private Sub lblReceivedDeclaration_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblReceivedDeclaration.MouseLeave
        lblReceivedDeclaration.BorderStyle = BorderStyle.None
    End Sub
    ''' <summary>
    ''' Like the create-new label, hovering here outlines the label and pops cmsInTray at X 3, Y 0.
    ''' </summary>
    Private Sub lblInTray_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblInTray.MouseHover
        lblInTray.BorderStyle = BorderStyle.FixedSingle
        cmsInTray.Show(lblInTray, New Point(3))
    End Sub
    Private Sub lblInTray_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblInTray.MouseLeave
        lblInTray.BorderStyle = BorderStyle.None
    End Sub
    ''' <summary>
    ''' The submenu opens on hover, without a click.
    ''' </summary>
    Private Sub NewDeclarationToolStripMenuItem_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles NewDeclarationToolStripMenuItem.MouseHover
        NewDeclarationToolStripMenuItem.ShowDropDown()
    End Sub
    Private Sub UpdatePermitToolStripMenuItem_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles UpdatePermitToolStripMenuItem.MouseHover
        UpdatePermitToolStripMenuItem.ShowDropDown()
    End Sub
    ''' <summary>
    ''' Despite its name, this handles cmsCreateNew. When the pointer leaves the menu, it closes
    ''' only if neither of its first two items is pressed, so a pressed item keeps it open. The menu
    ''' must have at least two items, or the index lookup throws.
    ''' </summary>
    Private Sub mnuStrip_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles cmsCreateNew.MouseLeave
        If cmsCreateNew.Items(0).Pressed = False And cmsCreateNew.Items(1).Pressed = False Then
            ' Automatic closing is turned back on before the menu is closed directly.
            cmsCreateNew.AutoClose = True
            cmsCreateNew.Close()
        End If
    End Sub
    ''' <summary>
    ''' Same rule for cmsInTray: it closes on leave unless its first or second item is pressed, and
    ''' it also needs at least two items.
    ''' </summary>
    Private Sub cmsInTray_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles cmsInTray.MouseLeave
        If cmsInTray.Items(0).Pressed = False And cmsInTray.Items(1).Pressed = False Then
            cmsInTray.AutoClose = True
            cmsInTray.Close()
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Fills the caption text, drawn as a path, with a gradient whose middle stop sits at m_Middle,
    ''' then moves m_Middle for the next paint. The timer below triggers the repaints that make it
    ''' move.
    ''' </summary>
    Private Sub AnimatedCaption_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles AnimatedCaption.Paint
        ' Red and blue are replaced by the InterpolationColors below. The gradient spans the
        ' panel's width (Me.ClientSize), not the caption control's width.
        Dim LinBrush As System.Drawing.Drawing2D.LinearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(Me.ClientSize.Width, 0), Color.Red, Color.Blue)
        Dim clrBlend As New System.Drawing.Drawing2D.ColorBlend()
        clrBlend.Colors = New Color() {Color.Transparent, Color.WhiteSmoke, Color.White}
        ' GDI+ needs the blend positions to start at 0 and end at 1. The clamp below keeps
        ' m_Middle inside that range, so the middle stop always lies between the two ends.
        clrBlend.Positions = New Single() {0.0F, m_Middle, 1.0F}
        LinBrush.InterpolationColors = clrBlend
        Dim sf As StringFormat = New StringFormat
        sf.LineAlignment = StringAlignment.Center
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        ' The text is added as a path 14 units high in the chosen font's bold style and centred
        ' vertically in the caption's client rectangle by the StringFormat.
        gp.AddString("Easy Declaration 1 -> 2 -> 3 -> 4", Me.Font.FontFamily, FontStyle.Bold, 14, Me.AnimatedCaption.ClientRectangle, sf)
        ' Finally disposes the brush, path and format even if FillPath throws.
        Try
            e.Graphics.FillPath(LinBrush, gp)
        Finally
            LinBrush.Dispose()
            gp.Dispose()
            sf.Dispose()
        End Try
        ' Each paint moves the highlight by 0.1, and once it passes outside 0 to 1 the direction
        ' flips and the value is held at that end, so it sweeps back and forth. Any repaint
        ' advances it, not only a timer tick.
        m_Middle += m_Delta
        ' Once the sum passes an end, for example 1.1, m_Delta becomes -0.1 and the value is
        ' clamped to 1.0, so the next paint gives 0.9. At the low end, -0.1 flips the step to +0.1
        ' and is clamped to 0.
        If m_Middle > 1.0F OrElse m_Middle < 0.0F Then m_Delta = -m_Delta
        m_Middle = Math.Max(0.0F, Math.Min(1.0F, m_Middle))
    End Sub

    ''' <summary>
    ''' Each tick invalidates the caption, and the repaint moves the animation forward. Its speed
    ''' therefore follows the timer interval, plus any other repaints.
    ''' </summary>
    Private Sub tmrRotate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRotate.Tick
        AnimatedCaption.Invalidate()
    End Sub

    ''' <summary>
    ''' Forces a garbage collection, waits for finalizers, and then on NT-family Windows trims the
    ''' working set of this process and of every process named TradEConnect. Any exception is
    ''' swallowed, so callers in Finally blocks are never interrupted by it.
    ''' </summary>
    Private Sub FlushMemory()
        Dim objP As Process
        Dim objProcess As Process()
        Try
            ' Finalizers are run after the collection, so objects queued for finalization by that
            ' collection are finished before the memory is trimmed.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            ' On a platform that is not NT-family, nothing is trimmed, but the collection above
            ' still runs.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess.Handle, -1, -1)
                ' Process names are matched without the file extension, so this can include the
                ' current process, which is then trimmed a second time. An exception on any one
                ' process ends the loop through the empty Catch, and the remaining processes are
                ' not trimmed.
                objProcess = System.Diagnostics.Process.GetProcessesByName("TradEConnect")
                For Each objP In objProcess
                    SetProcessWorkingSetSize(objP.Handle, -1, -1)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
