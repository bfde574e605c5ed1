' Opens the main form's query, report, duplicate, shortcut and communication screens, each as a
' modal dialog, and records an audit-trail entry for each one. Most loaders follow the same order:
' create the form, copy the CR number and user ID (and sometimes the mailbox ID) from the
' status-bar panels, call Bind_Controls, write the audit entry, then call ShowDialog. Errors are
' caught inside each loader, so no exception reaches the menu code that calls it. A Finally block
' disposes the dialog and calls FlushMemory. The communication loaders share one lazily created
' recipient-mailbox object held in mobjRecipientMailbox.
#Region "Imports Statements"
Imports System.Security.Cryptography
Imports TradEConnectDC
Imports CalnoRix.Reports
Imports CalnoRix.Utilities
Imports TradEConnectUC
Imports TradEPermit
Imports TradEPermit.InPayment
Imports TradEPermit.InNonPayment
Imports TradEPermit.Outward
Imports TradEPermit.TranshipmentMovement
Imports TradEPermit.Shortcut
Imports TradEPermit.CCP
#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Private Class Variables"
#End Region

#Region "Loading Report"
#Region "Others"
#Region "Queries"
#Region "Change Program Password"
    ''' <summary>
    ''' Opens the password-change dialog for the user shown in the status bar. Only the user ID is
    ''' passed in, not the CR number, but the CR number is still written to the audit entry.
    ''' </summary>
    Private Sub LoadChangeProgramPassword()
        Dim frm As New frmChangePassword

        Try
            ' The user ID must be set before Bind_Controls, because binding is the first step
            ' after the properties are filled in. The same order of properties, then
            ' Bind_Controls, then ShowDialog holds in every loader below.
            frm.FormUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            ' The audit entry is written after binding succeeds and before the dialog opens. If
            ' Bind_Controls throws, no audit row is written and the dialog is never shown. If the
            ' audit write throws, the dialog is also skipped.
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "ChangeProgramPassword", "Selected UserID Change Program Password : " & sbarPanUserID.Text)
            objReports = Nothing

            ' ShowDialog blocks until the user closes the form, so the Finally block runs only
            ' after the dialog is gone.
            frm.ShowDialog()
        Catch ex As Exception
            ' Only users in the Windows Administrators role get the extra CalnoRixExceptionEvent
            ' log. Every user's exception goes to ErrorDatabase on the next step.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it must be
            ' disposed here. Dispose runs on both the success path and the error path.
            frm.Dispose()
            ' FlushMemory runs last in every loader, after the dialog's resources are released.
            FlushMemory()
        End Try
    End Sub
#End Region

#Region "CCP Explorer"
    ''' <summary>
    ''' Loads the CCP explorer for the IPTPMT/IPTUPT message types. The next five loaders differ
    ''' only in the form class and the audit text, so a change to the shared pattern has to be
    ''' repeated in each one.
    ''' </summary>
    Private Sub LoadIPT_CCPExplorer()
        Dim frm As New frmIPT_CCPExplorer()
        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "IPTPMT/IPTUPT CCP Explorer", "Selected Load IPTPMT/IPTUPT CCP Explorer")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the INPPMT/INPUPT CCP explorer. Here ShowDialog comes straight after the
    ''' audit write, with no blank line, but the order is unchanged.
    ''' </summary>
    Private Sub LoadINP_CCPExplorer()
        Dim frm As New frmINP_CCPExplorer
        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "INPPMT/INPUPT CCP Explorer", "Selected Load INPPMT/INPUPT CCP Explorer")
            objReports = Nothing
            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the TNPPMT/TNPUPT CCP explorer.
    ''' </summary>
    Private Sub LoadTNP_CCPExplorer()
        Dim frm As New frmTNP_CCPExplorer
        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "TNPPMT/TNPUPT CCP Explorer", "Selected Load TNPPMT/TNPUPT CCP Explorer")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the OUTPMT/OUTUPT CCP explorer.
    ''' </summary>
    Private Sub LoadOUT_CCPExplorer()
        Dim frm As New frmOUT_CCPExplorer
        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "OUTPMT/OUTUPT CCP Explorer", "Selected Load OUTPMT/OUTUPT CCP Explorer")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the COODCI CCP explorer.
    ''' </summary>
    Private Sub LoadCOO_CCPExplorer()
        Dim frm As New frmCOO_CCPExplorer
        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            ' The module name says "COODCI CCP Explorer", but the description leaves out "CCP".
            ' Anyone filtering audit rows by description will not match the module text exactly.
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "COODCI CCP Explorer", "Selected Load COODCI Explorer")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the status CCP explorer.
    ''' </summary>
    Private Sub LoadSTATUS_CCPExplorer()
        Dim frm As New frmSTATUS_CCPExplorer
        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Status CCP Explorer", "Selected Status_CCP Explorer")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region


#End Region
#Region "Reports"
#Region "GSTDutyReport"

    ''' <summary>
    ''' Opens the GST/duty payment report screen. The module name "GSTDutyReport" is the key written
    ''' to the audit trail for this screen.
    ''' </summary>
    Private Sub LoadGSTDutyReport()
        Dim frm As New frmGSTDutyPayment

        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "GSTDutyReport", "Selected GSTDuty Report")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#Region "SubmittedDeclarationReport"
    ''' <summary>
    ''' Opens the submitted-declaration report screen with the current CR number and user ID.
    ''' </summary>
    Private Sub LoadSubmittedDeclarationReport()
        Dim frm As New frmSubmittedDeclaration

        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "SubmittedDeclarationReport", "Selected SubmittedDeclaration Report")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#Region "Update Report"
    ''' <summary>
    ''' Opens the update report screen.
    ''' </summary>
    Private Sub LoadUpdateReport()
        Dim frm As New frmUpdate

        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "UpdateReport", "Selected Update Report")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#Region "Audit Trail Report"
    ''' <summary>
    ''' Opens the audit-trail report screen. Opening it writes its own audit row, so that row
    ''' appears in later runs of this report.
    ''' </summary>
    Private Sub LoadAuditTrailReport()
        Dim frm As New frmAuditTrail

        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "AuditTrailReport", "Selected Audit Trail Report")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#Region "User Statistics Report"
    ''' <summary>
    ''' Opens the user-statistics report screen.
    ''' </summary>
    Private Sub LoadUserStatisticsReport()
        Dim frm As New frmUserStatistics

        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "UserStatisticsReport", "Selected User Statistics Report")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#Region "PermitConditionReport"
    ''' <summary>
    ''' Opens the permit-condition report screen.
    ''' </summary>
    Private Sub LoadPermitConditionsReport()
        Dim frm As New frmPermitCondition

        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "PermitConditionReport", "Selected Permit Condition Report")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                ' Unlike most loaders, this one logs administrator errors with LogNoPrompt instead
                ' of Log. The customs-common-codes loader does the same.
                CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#Region "No Reply Reports"
    ''' <summary>
    ''' Opens the no-reply/status screen. The audit module text is "No Reply/StatusReport", while
    ''' the description calls it an explorer.
    ''' </summary>
    Private Sub LoadReplyStatus()
        Dim frm As New frmReplyStatus

        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "No Reply/StatusReport", "Selected No Reply/Status Explorer")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#Region "CustomsCommonCodesReport"
    ''' <summary>
    ''' Opens the customs-common-codes report screen.
    ''' </summary>
    Private Sub LoadCustomsCommonCodeReport()
        Dim frm As New frmCustomsCommonCodes

        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "CustomsCommonCodesReport", "Selected CustomsCommonCodes Report")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                ' Like the permit-condition loader, administrator errors go through LogNoPrompt
                ' here.
                CalnoRixExceptionEvent.LogNoPrompt(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub
#End Region

#End Region
#End Region
#Region "Duplicate"

    ''' <summary>
    ''' Opens the in-payment declaration explorer in duplicate mode. Unlike the CCP explorers, it
    ''' also receives the mailbox ID from the status bar.
    ''' </summary>
    Private Sub LoadDuplicateIPTDECPMTExplorer()
        Dim frm As New frmInPaymentExplorer

        Try

            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.DisplayMailboxID = sbarPanMailboxID.Text
            ' TaskName is set before Bind_Controls, so binding already sees the duplicate mode.
            ' The three other duplicate loaders set the same literal "Duplicate".
            frm.TaskName = "Duplicate"
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Duplicate - IPTDEC", "Selected Load IPTDEC Explorer")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            ' Clearing the local after Dispose has no effect beyond this method. The form is
            ' already released by the line above.
            frm = Nothing
            FlushMemory()
        End Try

    End Sub
    ''' <summary>
    ''' Same duplicate-mode pattern for the in-non-payment declaration explorer, audited under
    ''' "Duplicate - INPDEC".
    ''' </summary>
    Private Sub LoadDuplicateINPDECPMTExplorer()
        Dim frm As New frmInNonPaymentExplorer

        Try
            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.DisplayMailboxID = sbarPanMailboxID.Text
            frm.TaskName = "Duplicate"
            frm.Bind_Controls()


            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Duplicate - INPDEC", "Selected Load INPDEC Explorer")
            objReports = Nothing

            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)

            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            frm = Nothing
            FlushMemory()
        End Try

    End Sub
    ''' <summary>
    ''' Same duplicate-mode pattern for the transhipment/movement declaration explorer, audited
    ''' under "Duplicate - TNPDEC".
    ''' </summary>
    Private Sub LoadDuplicateTNPDECPMTExplorer()
        Dim frm As New frmTranshipmentMovementExplorer

        Try

            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.DisplayMailboxID = sbarPanMailboxID.Text
            frm.TaskName = "Duplicate"
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Duplicate - TNPDEC", "Selected Load TNPDEC Explorer")
            objReports = Nothing


            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            frm = Nothing
            FlushMemory()
        End Try

    End Sub

    ''' <summary>
    ''' Same duplicate-mode pattern for the outward declaration explorer, audited under "Duplicate -
    ''' OUTDEC".
    ''' </summary>
    Private Sub LoadDuplicateOUTDECPMTExplorer()
        Dim frm As New frmOutwardExplorer
        Try

            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.DisplayMailboxID = sbarPanMailboxID.Text
            frm.TaskName = "Duplicate"
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Duplicate - OUTDEC", "Selected Load OUTDEC Explorer")
            objReports = Nothing


            frm.ShowDialog()


        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            frm = Nothing
            FlushMemory()
        End Try
    End Sub

#End Region
#Region "Shortcuts"

    ''' <summary>
    ''' Opens the in-tray explorer for a view chosen by the caller. strViewType must be a numeric
    ''' string, and strMessageType is used only to build the audit texts.
    ''' </summary>
    Private Sub LoadInTrayExplorer(ByVal strViewType As String, ByVal strMessageType As String)
        Dim frm As New frmInTrayExplorer
        Try

            frm.DisplayCRNumber = sbarPanCRNumber.Text
            frm.DisplayUserID = sbarPanUserID.Text
            frm.DisplayMailboxID = sbarPanMailboxID.Text
            ' The account type comes from the shared AppPublicVariables, not from a status-bar
            ' panel like the other values.
            frm.DisplayAccountType = AppPublicVariables.pstrAccountType
            ' CInt throws on a non-numeric string such as "abc". The Catch then logs the error and
            ' the dialog is never shown, though Finally still disposes the form. A value of "3"
            ' sets ViewType to 3.
            frm.ViewType = CInt(strViewType)
            frm.Bind_Controls()

            Dim objReports As New CalnoRix.Reports.Reports
            ' The module text has no space before "CCP Explorer", but the description has one. For
            ' strMessageType "IPTDEC" the module becomes "IPTDECCCP Explorer" and the description
            ' becomes "Selected Load IPTDEC CCP Explorer".
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, strMessageType & "CCP Explorer", "Selected Load " & strMessageType & " CCP Explorer")
            objReports = Nothing


            frm.ShowDialog()
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            frm.Dispose()
            FlushMemory()
        End Try
    End Sub


#End Region
#End Region
#Region "Communication"
    ''' <summary>
    ''' Opens the receive (in-tray) communication dialog for the primary recipient mailbox. That
    ''' mailbox is read from a RecipientMailbox record loaded for module "IPTDEC".
    ''' </summary>
    Private Sub LoadCommunicationRecv()
        Try

            ' The mailbox record is created and loaded only on the first call, from either this
            ' method or LoadCommunicationSend. Later calls reuse the cached
            ' PrimaryRecipientMailbox without reloading it.
            If mobjRecipientMailbox Is Nothing Then
                mobjRecipientMailbox = New RecipientMailbox
                mobjRecipientMailbox.ModuleName = "IPTDEC"
                mobjRecipientMailbox.LoadRecord()
            End If

            ' MHXRecv takes the user ID first and the CR number second. This is the reverse of
            ' MHXSend below, so check the order when editing either call.
            Dim frmMHXRecv As New CalnoRixCommunication.MHXRecv(sbarPanUserID.Text, sbarPanCRNumber.Text, mobjRecipientMailbox.PrimaryRecipientMailbox, sbarPanMailboxID.Text)
            ' This inner Try/Finally disposes the receive dialog even if the audit write or
            ' ShowDialog throws. The outer Catch then logs the exception.
            Try
                Dim objReports As New CalnoRix.Reports.Reports
                objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Communication - In-Tray", "Selected Load Communication - In-Tray")
                objReports = Nothing

                frmMHXRecv.ShowDialog()
            Finally
                frmMHXRecv.Dispose()
            End Try
            ' The outer Finally only flushes memory; it does not dispose. Disposal of the receive
            ' dialog is handled entirely by the inner Finally above.
            frmMHXRecv = Nothing

        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the send (out-tray) communication dialog, using the same cached recipient mailbox as
    ''' LoadCommunicationRecv.
    ''' </summary>
    Private Sub LoadCommunicationSend()

        Try

            If mobjRecipientMailbox Is Nothing Then
                mobjRecipientMailbox = New RecipientMailbox
                mobjRecipientMailbox.ModuleName = "IPTDEC"
                mobjRecipientMailbox.LoadRecord()
            End If

            ' MHXSend takes the CR number before the user ID, followed by the mailbox, the mailbox
            ' ID and the fixed flag "C".
            Dim frmMHXSend As New CalnoRixCommunication.MHXSend(sbarPanCRNumber.Text, sbarPanUserID.Text, mobjRecipientMailbox.PrimaryRecipientMailbox, sbarPanMailboxID.Text, "C")

            Dim objReports As New CalnoRix.Reports.Reports
            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Communication - Out-Tray", "Selected Load Communication - Out-Tray")
            objReports = Nothing

            frmMHXSend.ShowDialog()
            ' Dispose is called here in sequence after the dialog closes, not in a Finally block.
            frmMHXSend.Dispose()
            frmMHXSend = Nothing
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            FlushMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Starts the external communication tools, or shows the mailbox password dialog, depending on
    ''' a registry-read setting. The communication directory comes from the configuration record
    ''' loaded for the current CR number.
    ''' </summary>
    Private Sub LoadCommunication()
        Dim config As TradEConnectUC.Configuration
        Dim strPassword As String = ""
        Try
            config = New TradEConnectUC.Configuration(sbarPanCRNumber.Text)
            config.LoadRecord()

            ' The stored path is kept unchanged when the configuration has no communication
            ' directory.
            If config.CommunicationDirectory IsNot Nothing Then
                mstrCommunicationPath = config.CommunicationDirectory
            End If

            ' When the trailing backslash is missing, the path is rebuilt from
            ' config.CommunicationDirectory rather than from the current value. For example,
            ' "C:\Comm" becomes "C:\Comm\", so that the file names below can be joined directly.
            If mstrCommunicationPath.EndsWith("\") = False Then
                mstrCommunicationPath = config.CommunicationDirectory & "\"
            End If

            ' When isUsingDBExtPath is False, the two external programs are started. Otherwise the
            ' MHXChangePassword dialog is shown instead.
            If CalnoRixRegReader.isUsingDBExtPath = False Then
                ' The profile name is the mailbox ID from its sixth character onward, because Mid
                ' is 1-based. A mailbox ID of "ABCDEFGH" gives "FGH.pro". The whole path is
                ' wrapped in quotes so that spaces in the directory stay inside one argument.
                Dim P As Process = Process.Start(mstrCommunicationPath & "setpro.exe", """" & mstrCommunicationPath & Mid(sbarPanMailboxID.Text, 6) & ".pro""")
                Dim N As Process = Process.Start(mstrCommunicationPath & "MHXWin.exe")
                ' Process.Start can return Nothing when no new process is started, which is why
                ' both results are checked. Dispose only releases the process handle; the programs
                ' keep running, and this method does not wait for them.
                If P IsNot Nothing Then P.Dispose()
                If N IsNot Nothing Then N.Dispose()

            Else
                ' The password dialog receives only the full mailbox ID. It is disposed straight
                ' after it closes.
                Dim frmMHXChangePassword As New CalnoRixCommunication.MHXChangePassword(sbarPanMailboxID.Text)
                frmMHXChangePassword.ShowDialog()
                frmMHXChangePassword.Dispose()
            End If

            ' One audit row is written for either branch, and only when the launch or the dialog
            ' returned without an exception.
            Dim objReports As New CalnoRix.Reports.Reports

            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Communication", "Selected Load Communication:" & sbarPanUserID.Text)
            objReports = Nothing
        Catch ex As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRixExceptionEvent.Log(ex)
            End If
            ErrorDatabase.LogException(ex)
        Finally
            ' Releases the configuration reference on every path, including after an error.
            config = Nothing
            FlushMemory()
        End Try
    End Sub

#End Region

End Class
