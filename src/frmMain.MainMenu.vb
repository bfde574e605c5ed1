Imports CalnoRix.Utilities

' frmMain's main menu: every item built from the menu table (ttec_menu) reaches its job through its caption.
Partial Public Class frmMain

    ''' <summary>
    ''' Runs the job of the clicked menu item by comparing its Text with the literal captions below.
    ''' The comparison is exact and includes the &amp; that marks the access key, so a caption in
    ''' the menu table that differs by one character matches no case and the click does nothing.
    ''' sender must be a MenuItem, because the cast on the next line runs before the Try and any
    ''' other sender throws to the caller instead of reaching the message box.
    ''' </summary>
    Private Sub mnuTradEConnect_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim strCaption As String = CType(sender, System.Windows.Forms.MenuItem).Text
        Try
            Select Case strCaption
                Case "E&xit"
                    Me.Close()
                Case "&IPTDEC - In Payment Declaration"
                    LoadIPTDEC()
                Case "I&NPDEC - In Non Payment Declaration"
                    LoadINPDEC()
                Case "&OUTDEC - Outward Declaration"
                    LoadOUTDEC()
                Case "&TNPDEC - Transhipment/Movement Declaration"
                    LoadTNPDEC()
                Case "&COODEC - Stand-alone Certificate of Origin Declaration"
                    LoadCOODEC()
                Case "&IPTUPD - In Payment Permit Amendment"
                    LoadAmendmentIPTUPD()
                Case "I&NPUPD - In Non Payment Permit Amendment"
                    LoadAmendmentINPUPD()
                Case "&OUTUPD - Outward Permit Amendment"
                    LoadAmendmentOUTUPD()
                Case "&TNPUPD - Transhipment/Movement Permit Amendment"
                    LoadAmendmentTNPUPD()
                ' Both the refund caption and the amendment-and-refund caption open the same
                ' refund screen.
                Case "&IPTUPD - In Payment Permit Refund", "&IPTUPD - In Payment Permit Amendment and Refund"
                    LoadRefundIPTUPD()
                Case "&IPTUPD - In Payment Permit Cancellation"
                    ' Each cancellation loader is given the mode text "Cancellation" rather than
                    ' having its own cancellation method.
                    LoadCancellationIPTUPD("Cancellation")
                Case "I&NPUPD - In Non Payment Permit Cancellation"
                    LoadCancellationINPUPD("Cancellation")
                Case "&OUTUPD - Outward Permit Cancellation"
                    LoadCancellationOUTUPD("Cancellation")
                Case "&TNPUPD - Transhipment Permit Cancellation"
                    LoadCancellationTNPUPD("Cancellation")
                ' The explorer captions carry no &, so they match only menu items whose text has
                ' no access-key marker.
                Case "IPTDEC - In Payment Declaration Explorer"
                    LoadIPTDecExplorer()
                Case "IPTUPD - In Payment Update Declaration Explorer"
                    LoadIPTUpdExplorer()
                Case "IPTPMT - In Payment Permit Explorer"
                    LoadIPTPmtExplorer()
                Case "IPTUPT - In Payment Update Permit Explorer"
                    LoadIPTUptExplorer()
                Case "INPDEC - In Non Payment Declaration Explorer"
                    LoadINPDecExplorer()
                Case "INPUPD - In Non Payment Update Declaration Explorer"
                    LoadINPUpdExplorer()
                Case "INPPMT - In Non Payment Permit Explorer"
                    LoadINPPmtExplorer()
                Case "INPUPT - In Non Payment Update Permit Explorer"
                    LoadINPUptExplorer()
                Case "OUTDEC - Outward Declaration Explorer"
                    LoadOUTDecExplorer()
                Case "OUTUPD - Outward Update Declaration Explorer"
                    LoadOUTUpdExplorer()
                Case "OUTPMT - Outward Permit Explorer"
                    LoadOUTPmtExplorer()
                Case "OUTUPT - Outward Update Permit Explorer"
                    LoadOUTUptExplorer()
                Case "TNPDEC - Transhipment/Movement Declaration Explorer"
                    LoadTNPDecExplorer()
                Case "TNPUPD - Transhipment/Movement Update Declaration Explorer"
                    LoadTNPUpdExplorer()
                Case "TNPPMT - Transhipment/Movement Permit Explorer"
                    LoadTNPPmtExplorer()
                Case "TNPUPT - Transhipment/Movement Update Permit Explorer"
                    LoadTNPUptExplorer()
                Case "COODEC - Certificate of Origin Declaration Explorer"
                    LoadCOODecExplorer()
                Case "COODCI - Certificate of Origin Permit Explorer"
                    LoadCOODciExplorer()
                ' The duplicate captions contain no &, and each one opens the explorer for one
                ' declaration type paired with its permit type.
                Case "Duplicate IPTDEC/IPTPMT"
                    LoadDuplicateIPTDECPMTExplorer()
                Case "Duplicate INPDEC/INPPMT"
                    LoadDuplicateINPDECPMTExplorer()
                Case "Duplicate OUTDEC/OUTPMT"
                    LoadDuplicateOUTDECPMTExplorer()
                Case "Duplicate TNPDEC/TNPPMT"
                    LoadDuplicateTNPDECPMTExplorer()
                Case "IPT CCP Explorer"
                    LoadIPT_CCPExplorer()
                Case "INP CCP Explorer"
                    LoadINP_CCPExplorer()
                Case "OUT CCP Explorer"
                    LoadOUT_CCPExplorer()
                Case "TNP CCP Explorer"
                    LoadTNP_CCPExplorer()
                Case "COO CCP Explorer"
                    LoadCOO_CCPExplorer()
                Case "CCP Status Explorer"
                    LoadSTATUS_CCPExplorer()
                Case "&In-Tray Explorer"
                    ' The in-tray explorer is the only loader here that is given fixed arguments
                    ' from the menu, "0" and "INTRAY".
                    LoadInTrayExplorer("0", "INTRAY")
                Case "&Send"
                    LoadCommunicationSend()
                Case "&Receive"
                    LoadCommunicationRecv()
                Case "Reset &Send Status"
                    LoadResetSend()
                Case "&Communication Program"
                    LoadCommunication()
                Case "CC&N Export"
                    LoadCCN()
                ' Each of these captions is passed unchanged to Navigate as its shortcut, and
                ' Navigate docks the panel whose text matches it exactly. For example, "Country
                ' Code" docks PnlCountry1, and both "Harmonise System Code" and "Harmonise System
                ' Code - AHTN2022" dock PnlHarmoniseSystemCode1. The numbered guidance captions
                ' load their file from mstrHTMLPath into PnlMessage1. A caption added here without
                ' a matching string in Navigate moves every panel out of view.
                Case "Party/Trader Profile", "UEN Party/Trader Profile", "Current Exchange Rate", "Old Exchange Rate", _
                     "Harmonise System Code", "Harmonise System Code - AHTN2022", "Harmonise System Code - AHTN2017", _
                     "Harmonise System Code - New", "Singapore Place Code", "Textile Category Code", "Country Code", _
                     "Unit of Measurement Code", "Port Code", "PO Type Code", "User Profile", "CASC Product Code", _
                     "Permit Condition Code", "Customs Procedure Code", "TradeNet Messages", "IPT Message", _
                     "1. Overview of TradeNet ver 4.0", "2. Diagram for Import/Export/Transhipment In General", _
                     "3a. Flow Chart for Payment of GST or Duty/GST", "3b. Legend of Flow Chart for Payment of GST or Duty/GST", _
                     "4a. Chart for TradeNet ver 4.0 Message Processing", "4b. Legend of Chart for TradeNet ver 4.0 Message Processing", _
                     "5. Use of CASC Product Code/Sub CASC Product Code", "6. Mapping of TradeNet ver 3 to ver 4 Messages"
                    Navigate(strCaption)
                Case "&System Configuration"
                    LoadSystemConfiguration()
                Case "&User Maintenance"
                    LoadUserMaintenance()
                Case "&GST/Duty Payment Report"
                    LoadGSTDutyReport()
                Case "&Submitted Declaration Report"
                    LoadSubmittedDeclarationReport()
                Case "&Update Report"
                    LoadUpdateReport()
                Case "&Audit Trail Report"
                    LoadAuditTrailReport()
                Case "User S&tatistics Report"
                    LoadUserStatisticsReport()
                Case "&Permit Conditions Report"
                    LoadPermitConditionsReport()
                Case "&Reply Status Report"
                    LoadReplyStatus()
                Case "&Customs Common Codes Report"
                    LoadCustomsCommonCodeReport()
                Case "&Archive"
                    ' Archive, restore, backup and deletion reuse the toolstrip click handlers and
                    ' pass on the menu item's sender and arguments unchanged.
                    tsmArchive_Click(sender, e)
                Case "&Restore"
                    tsmRestore_Click(sender, e)
                Case "&Database Backup/Tuning"
                    tsmItemDatabaseBackup_Click(sender, e)
                Case "&Deletion By Date"
                    tsmItemPermitDeletion_Click(sender, e)
                Case "&Activation Key"
                    LoadActivationKey()
                Case "Change &Program Password"
                    LoadChangeProgramPassword()
                Case "&Technical Support"
                    LoadTechnicalSupport()
                Case "&About iTradeConnect"
                    LoadAboutTradEConnect()
            End Select
        Catch ex As Exception
            ' Any exception thrown by a loader ends up here. The message box is modal, so both log
            ' writes below wait until the user closes it.
            MessageBox.Show("TradeConnect Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The exception goes to the event log only when the user runs as a Windows
            ' administrator.
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                Call CalnoRixExceptionEvent.Log(ex)
            End If
            ' The exception is written to the error database for every user, whether or not it
            ' also went to the event log.
            Call TradEConnectDC.ErrorDatabase.LogException(ex)
        End Try
    End Sub
End Class
