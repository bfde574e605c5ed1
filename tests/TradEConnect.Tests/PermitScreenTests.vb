Imports System.Windows.Forms
Imports TradEConnectDC
Imports TradEPermit

''' <summary>The permit screens: declaration forms, explorers, references, cancellation and reports over the ttec_ted_* tables.</summary>
Public Class PermitScreenTests

    ''' <summary>A new company whose user (user ID = CR number, mailbox MB+CR) draws job numbers from SEQRANGE_B.</summary>
    Private Shared Function NewAccount(Optional ByVal strUserID As String = "") As String
        ' The database must exist before the Account and SequenceNumber rows are saved.
        DBHelper.EnsureDatabase()
        ' A fresh CR number, "PS" plus 10 hex characters, keeps rows from other tests and runs out
        ' of this account's lists.
        Dim strCR As String = "PS" & Guid.NewGuid().ToString("N").Substring(0, 10)
        ' The first user's ID is the CR number itself.
        AddUser(strCR, strCR)
        ' Job numbers are drawn from 1 to 500 of this range.
        ' TheHomePanelDrawsNoJobNumberPastTheEndOfItsRange sets the counter to 500 to test the
        ' upper end.
        Dim objRange As New TradEConnectUC.SequenceNumber(strCR, "SEQRANGE_B")
        objRange.PermitStartSequence = 1
        objRange.PermitEndSequence = 500
        objRange.Save()
        ' Each call overwrites this global, so the account made last is the current one.
        AppPublicVariables.pstrCRNumber = strCR
        Return strCR
    End Function

    Private Shared Sub AddUser(ByVal strCR As String, ByVal strUserID As String)
        Dim objAccount As New TradEConnectUC.Account(strUserID)
        objAccount.CRNumber = strCR
        ' "MB" plus the user ID. Open builds DisplayMailboxID the same way, so mailbox-based
        ' explorers match the rows these users save.
        objAccount.MailboxID = "MB" & strUserID
        objAccount.MailboxTypeForSequence = "SEQRANGE_B"
        objAccount.Save()
    End Sub

    ''' <summary>Saves a declaration of a kind under a job number, with a declarant ID to recognise it by.</summary>
    Private Shared Function NewDeclaration(ByVal strKind As String, ByVal strCode As String, ByVal strJob As String, ByVal strCR As String, _
                                           ByVal strUser As String, Optional ByVal strStatus As String = "") As UC.Declaration
        ' The class is looked up by name in the declaration assembly and built with (job, CR,
        ' user); for example, "Outward" gives TradEPermit.UC.Outward. An unknown kind makes
        ' GetType return Nothing, and CreateInstance then throws.
        Dim objDeclaration As UC.Declaration = Activator.CreateInstance(GetType(UC.Declaration).Assembly.GetType("TradEPermit.UC." & strKind), strJob, strCR, strUser)
        ' The type is set on both the message and the header. Explorers tell kinds apart by it,
        ' for example IPTDEC against IPTPMT.
        objDeclaration.TradeNetMessage.MessageType = strCode
        ' Status defaults to "". Tests pass "A" for permits and "S" for a submitted declaration.
        objDeclaration.TradeNetMessage.MessageStatus = strStatus
        objDeclaration.Header.MessageType = strCode
        ' "D" plus the job, so J1 gives DJ1. A copy or update can then be traced to its source;
        ' the Duplicate and reference tests expect DJ1 and DP1.
        objDeclaration.Header.DeclarantID = "D" & strJob
        objDeclaration.Save()
        Return objDeclaration
    End Function

    ''' <summary>What the user does in a declaration form: press Save.</summary>
    Private Shared Sub PressSave(ByVal frm As Form)
        ' PerformClick raises Click only for a button that can be selected, that is visible and
        ' enabled, so the form is shown first. It is closed afterwards so it does not linger into
        ' later tests.
        frm.Show()
        ClickSave(frm)
        frm.Close()
    End Sub

    Private Shared Sub ClickSave(ByVal frm As Form)
        ' The text is matched literally, including the & of the mnemonic.
        ClickButton(frm, "&Save")
    End Sub

    ''' <summary>Presses the button of the form's button row that has this text.</summary>
    Private Shared Sub ClickButton(ByVal frm As Form, ByVal strText As String)
        ' Searches only the first FlowLayoutPanel directly on the form, and First throws if there
        ' is none. Every button with the text is clicked, and none matching does nothing. ToList
        ' copies the buttons first so a click that changes the controls does not break the loop.
        For Each btnButton As Button In frm.Controls.OfType(Of FlowLayoutPanel)().First().Controls.OfType(Of Button)().ToList()
            If btnButton.Text = strText Then btnButton.PerformClick()
        Next
    End Sub

    Private Shared Function Listed(ByVal frm As frmPermitList) As List(Of String)
        ' Bind_Controls reloads the grid, so every call reflects the database as it is now.
        frm.Bind_Controls()
        Dim dtRows As DataTable = frm.Controls.OfType(Of DataGridView)().First().DataSource
        Dim lstJobs As New List(Of String)
        For Each drRow As DataRow In dtRows.Rows
            ' Returns the first column, whatever it holds: the job number in explorers, the
            ' procedure code or user ID in some reports.
            lstJobs.Add(CStr(drRow(0)))
        Next
        Return lstJobs
    End Function

    ''' <summary>Clicks the row of a job number in the form's list.</summary>
    Private Shared Sub SelectJob(ByVal frm As frmPermitList, ByVal strJobNumber As String)
        Dim dgvList As DataGridView = frm.Controls.OfType(Of DataGridView)().First()
        For Each dgvRow As DataGridViewRow In dgvList.Rows
            ' Setting CurrentCell selects the row as a click would. If several rows match, the
            ' last one wins; with no match, the selection is left unchanged.
            If CStr(dgvRow.Cells("Job_Number").Value) = strJobNumber Then dgvList.CurrentCell = dgvRow.Cells(0)
        Next
    End Sub

    ''' <summary>The user at the declaration form a screen opens: sets the declarant ID when given one, and presses Save.</summary>
    Private Class SaveAnswer
        Inherits DialogAnswer

        ''' <summary>
        ''' The declarant ID to type in; "" leaves the saved value as it is.
        ''' </summary>
        Private mstrDeclarantID As String
        ''' <summary>
        ''' The declaration form already saved. A later tick that still sees it closes it instead of
        ''' saving again, so each declaration form is saved once.
        ''' </summary>
        Private mfrmSaved As Form

        Public Sub New(ByVal strDeclarantID As String)
            mstrDeclarantID = strDeclarantID
        End Sub

        Protected Overrides Sub Answer(ByVal frmOpen As Form)
            If Not TypeOf frmOpen Is frmPermitDeclaration Then
                ' Any other form gets the base behaviour, which closes it only if it is modal.
                MyBase.Answer(frmOpen)
            ElseIf frmOpen Is mfrmSaved Then
                frmOpen.Close()
            Else
                mfrmSaved = frmOpen
                ' The field grid opens on the whole declaration; its header's declarant ID is typed in there.
                If mstrDeclarantID <> "" Then frmOpen.Controls.OfType(Of PropertyGrid)().First().SelectedObject.Header.DeclarantID = mstrDeclarantID
                ClickSave(frmOpen)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' One helper for every list screen: T must derive from frmPermitList and have a parameterless
    ''' constructor. The mailbox follows the "MB" plus user rule from AddUser. The task defaults to
    ''' "Edit"; duplicate tests pass "Duplicate". The form is shown and left open.
    ''' </summary>
    Private Shared Function Open(Of T As {frmPermitList, New})(ByVal strCR As String, ByVal strUser As String, Optional ByVal strTask As String = "Edit") As T
        Dim frm As New T
        frm.DisplayCRNumber = strCR
        frm.DisplayUserID = strUser
        frm.DisplayMailboxID = "MB" & strUser
        frm.TaskName = strTask
        frm.Show()
        Return frm
    End Function

    <Theory>
    <InlineData("InPayment", "IPTDEC", GetType(InPayment.frmInPaymentExplorer))>
    <InlineData("InNonPayment", "INPDEC", GetType(InNonPayment.frmInNonPaymentExplorer))>
    <InlineData("Outward", "OUTDEC", GetType(Outward.frmOutwardExplorer))>
    <InlineData("TranshipmentMovement", "TNPDEC", GetType(TranshipmentMovement.frmTranshipmentMovementExplorer))>
    <InlineData("CertificateOfOrigin", "COODEC", GetType(CertificateOfOrigin.frmCertificateOfOriginExplorer))>
    Public Sub ANewDeclarationIsSavedListedAndEditedFromItsExplorer(ByVal strKind As String, ByVal strCode As String, ByVal objExplorer As Type)
        Dim strCR As String = NewAccount()
        ' Held as Object so Header, Items and TradeNetMessage resolve late, on the concrete class
        ' chosen by strKind.
        Dim objNew As Object = Activator.CreateInstance(GetType(UC.Declaration).Assembly.GetType("TradEPermit.UC." & strKind), "J1", strCR, strCR)
        objNew.TradeNetMessage.MessageType = strCode
        objNew.Header.MessageType = strCode
        objNew.Items.Add(New UC.Item)
        objNew.Items(0).HSCode = "85171200"
        ' The form class is picked from the declaration. The assert expects, for example,
        ' InPayment to give frmInPaymentDeclaration.
        Dim frmNew As frmPermitDeclaration = frmPermitExplorer.NewDeclarationForm(objNew)
        Assert.Equal("frm" & strKind & "Declaration", frmNew.GetType().Name)
        ' RecordType is set before Bind_Controls binds the form.
        frmNew.RecordType = "New"
        frmNew.Bind_Controls()
        PressSave(frmNew)

        Dim frmExplorer As frmPermitExplorer = Activator.CreateInstance(objExplorer)
        frmExplorer.DisplayCRNumber = strCR
        frmExplorer.DisplayUserID = strCR
        frmExplorer.TaskName = "Edit"
        frmExplorer.Show()
        Assert.Equal({"J1"}, Listed(frmExplorer))
        ' The answerer exists only while Edit is clicked. Its timer handles the declaration form
        ' that Edit opens: it types EDITED as declarant ID and presses Save.
        Using objAnswer As New SaveAnswer("EDITED")
            SelectJob(frmExplorer, "J1")
            ClickButton(frmExplorer, "&Edit")
        End Using
        frmExplorer.Close()

        ' Reloading from the database checks that the edit was stored and that message type and HS
        ' code survived the round trip.
        Dim objReloaded As UC.Declaration = frmPermitExplorer.LoadDeclaration("J1", strCR, strCR, strCode)
        Assert.Equal({"EDITED", strCode, "85171200"}, {objReloaded.Header.DeclarantID, objReloaded.TradeNetMessage.MessageType, objReloaded.Items(0).HSCode})
    End Sub

    <Theory>
    <InlineData("IPTDEC_Click", "IPTDEC")>
    <InlineData("InnonpaymentToolStripMenuItem1_Click", "INPDEC")>
    <InlineData("OutwardToolStripMenuItem1_Click", "OUTDEC")>
    <InlineData("TranshipmentMovementToolStripMenuItem1_Click", "TNPDEC")>
    <InlineData("StandaloneCertificateOfOriginToolStripMenuItem_Click", "COODEC")>
    <InlineData("CancellationIPTUPDToolStripMenuItem_Click", "IPTUPD")>
    <InlineData("CancellationINPUPDToolStripMenuItem1_Click", "INPUPD")>
    <InlineData("CancellationOUTUPDToolStripMenuItem2_Click", "OUTUPD")>
    <InlineData("CancellationTNPUPDToolStripMenuItem_Click", "TNPUPD")>
    Public Sub TheHomePanelOpensANewDeclarationOrCancellationUnderItsJobNumberAndSaveStoresIt(ByVal strHandler As String, ByVal strCode As String)
        Dim strCR As String = NewAccount()
        AppPublicVariables.pstrUserID = strCR
        AppPublicVariables.pstrMailboxID = "MB" & strCR
        Using pnlHome As New pnlMain, objAnswer As New SaveAnswer("")
            ' Invokes the private click handler by name, passing Nothing as sender and empty event
            ' args.
            GetType(pnlMain).GetMethod(strHandler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pnlHome, {Nothing, EventArgs.Empty})
        End Using

        ' Expected job number: today's date as yyyyMMdd followed by 0001, the first draw from a
        ' range that starts at 1.
        Dim strJob As String = Date.Today.ToString("yyyyMMdd") & "0001"
        Assert.Equal(strCode, DBHelper.ExecuteScalar("SELECT Message_Type FROM ttec_ted_trade_net_message WHERE Job_Number = @p0 AND CR_Number = @p1", strJob, strCR))
        Dim objIndicator As Object = DBHelper.ExecuteScalar("SELECT Update_Indicator_Code FROM ttec_ted_declaration_update WHERE Job_Number = @p0 AND CR_Number = @p1", strJob, strCR)
        ' Cancellations (codes ending in UPD) also store an update row with indicator CNL.
        ' Declarations have none, so ExecuteScalar returns Nothing.
        If strCode.EndsWith("UPD") Then
            Assert.Equal("CNL", objIndicator)
        Else
            Assert.Null(objIndicator)
        End If
    End Sub

    <Fact>
    Public Sub TheHomePanelDrawsNoJobNumberPastTheEndOfItsRange()
        Dim strCR As String = NewAccount()
        AppPublicVariables.pstrUserID = strCR
        AppPublicVariables.pstrMailboxID = "MB" & strCR
        ' The counter is dated today and set to 500, the end of the range 1–500. The next draw
        ' would be 501, so nothing may be saved and the counter must stay at 500.
        DBHelper.ExecuteNonQuery("UPDATE ttec_sequence_number SET Permit_Sequence_Date = @p0, Permit_Sequence = 500 WHERE Company_CR_Number = @p1", Date.Today, strCR)
        Using pnlHome As New pnlMain, objAnswer As New SaveAnswer("")
            GetType(pnlMain).GetMethod("IPTDEC_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pnlHome, {Nothing, EventArgs.Empty})
        End Using

        ' COUNT(*) comes back as a Long, hence 0L.
        Assert.Equal(0L, DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_ted_trade_net_message WHERE CR_Number = @p0", strCR))
        Assert.Equal(500L, DBHelper.ExecuteScalar("SELECT Permit_Sequence FROM ttec_sequence_number WHERE Company_CR_Number = @p0", strCR))
    End Sub

    <Fact>
    Public Sub ExplorersListTheirOwnTypesForTheUserOrMailbox()
        ' A second user, strCR & "B", shares the account. The rows below are J1 IPTDEC by A, J2
        ' IPTDEC by B, J3 IPTPMT by A and J4 OUTPMT by B.
        Dim strCR As String = NewAccount()
        AddUser(strCR, strCR & "B")
        NewDeclaration("InPayment", "IPTDEC", "J1", strCR, strCR)
        NewDeclaration("InPayment", "IPTDEC", "J2", strCR, strCR & "B")
        NewDeclaration("InPayment", "IPTPMT", "J3", strCR, strCR)
        NewDeclaration("Outward", "OUTPMT", "J4", strCR, strCR & "B")

        ' The InPayment explorer lists only A's IPTDEC J1, not B's J2 or the IPTPMT J3. The permit
        ' explorer lists J3.
        Assert.Equal({"J1"}, Listed(Open(Of InPayment.frmInPaymentExplorer)(strCR, strCR)))
        Assert.Equal({"J3"}, Listed(Open(Of InPayment.frmInPaymentPermitExplorer)(strCR, strCR)))
        Assert.Equal({"J2"}, Listed(Open(Of TradEPermit.Shortcut.frmDeclarationEntryExplorer)(strCR, strCR & "B")))
        ' For user B, the in-tray and the CCP explorer both list the OUTPMT J4; for user A, the
        ' CCP explorer lists nothing.
        Assert.Equal({"J4"}, Listed(Open(Of TradEPermit.Shortcut.frmInTrayMailBoxIDExplorer)(strCR, strCR & "B")))
        Assert.Equal({"J4"}, Listed(Open(Of CCP.frmOUT_CCPExplorer)(strCR, strCR & "B")))
        Assert.Empty(Listed(Open(Of CCP.frmOUT_CCPExplorer)(strCR, strCR)))
    End Sub

    <Fact>
    Public Sub DuplicateSavesACopyUnderItsOwnJobNumber()
        Dim strCR As String = NewAccount()
        NewDeclaration("Outward", "OUTDEC", "J1", strCR, strCR)
        ' Opened with task "Duplicate"; Listed binds the grid before a row can be selected.
        Dim frmExplorer As Outward.frmOutwardExplorer = Open(Of Outward.frmOutwardExplorer)(strCR, strCR, "Duplicate")
        Listed(frmExplorer)
        SelectJob(frmExplorer, "J1")
        Dim strJob As String = frmExplorer.DuplicateSelected()

        ' The copy draws a new job number: today's yyyyMMdd plus four digits.
        Assert.Matches("^" & Date.Today.ToString("yyyyMMdd") & "\d{4}$", strJob)
        Assert.Equal({"J1", strJob}, Listed(frmExplorer))
        Dim objCopy As UC.Outward = frmPermitExplorer.LoadDeclaration(strJob, strCR, strCR, "OUTDEC")
        ' The copy keeps the source's declarant ID DJ1 but carries its own job number in the
        ' message.
        Assert.Equal({"DJ1", strJob}, {objCopy.Header.DeclarantID, objCopy.TradeNetMessage.JobNumber})
    End Sub

    <Fact>
    Public Sub AReferenceOpensTheUpdateOfTheChosenPermit()
        Dim strCR As String = NewAccount()
        ' A permit, type IPTPMT with status "A", for the reference screen to list.
        NewDeclaration("InPayment", "IPTPMT", "P1", strCR, strCR, "A")
        Dim frmReference As New Refund.frmRefundReference
        frmReference.DisplayCRNumber = strCR
        frmReference.DisplayUserID = strCR
        frmReference.Show()
        Assert.Equal({"P1"}, Listed(frmReference))
        Using objAnswer As New SaveAnswer("")
            SelectJob(frmReference, "P1")
            ClickButton(frmReference, "&Refund")
        End Using
        frmReference.Close()

        ' Lists IPTUPD declarations. Single throws unless the Refund press saved exactly one.
        Dim frmUpdates As New frmPermitExplorer("", "IPTUPD")
        frmUpdates.DisplayCRNumber = strCR
        frmUpdates.DisplayUserID = strCR
        Dim strJob As String = Listed(frmUpdates).Single()
        Dim objUpdate As UC.InPaymentUpdate = frmPermitExplorer.LoadDeclaration(strJob, strCR, strCR, "IPTUPD")
        ' The update has indicator RFD and copies the permit's declarant ID DP1. P1 becomes its
        ' previous permit number, the type is IPTUPD and the status starts empty.
        Assert.Equal({"RFD", "DP1", "P1", "IPTUPD", ""},
                     {objUpdate.InPaymentUpdate.UpdateIndicatorCode, objUpdate.InPayment.Header.DeclarantID,
                      objUpdate.InPayment.Header.PreviousPermitNumber, objUpdate.InPayment.TradeNetMessage.MessageType, objUpdate.InPayment.TradeNetMessage.MessageStatus})
    End Sub

    <Fact>
    Public Sub ACancellationIsSavedWithCNLAndListedByItsUpdateExplorer()
        Dim strCR As String = NewAccount()
        ' The update object holds both the Outward declaration and its update record. Types and
        ' indicator are set before the form is built from it.
        Dim objUpdate As New UC.OutwardUpdate("C1", strCR, strCR)
        objUpdate.Outward.TradeNetMessage.MessageType = "OUTUPD"
        objUpdate.Outward.Header.MessageType = "OUTUPD"
        objUpdate.OutwardUpdate.UpdateIndicatorCode = "CNL"
        Dim frmCancel As New Cancel.frmCancellation(objUpdate)
        frmCancel.UpdateType = "Cancellation"
        frmCancel.RecordType = "New"
        frmCancel.Bind_Controls()
        PressSave(frmCancel)

        Assert.Equal({"C1"}, Listed(Open(Of OutwardUpdate.frmOutwardUpdateExplorer)(strCR, strCR)))
        ' The general update screen lists C1 as well as the outward update explorer.
        Assert.Equal({"C1"}, Listed(Open(Of frmUpdate)(strCR, strCR)))
        Dim objReloaded As UC.OutwardUpdate = frmPermitExplorer.LoadDeclaration("C1", strCR, strCR, "OUTUPD")
        Assert.Equal("CNL", objReloaded.OutwardUpdate.UpdateIndicatorCode)
    End Sub

    <Fact>
    Public Sub ReportsListTheRowsOfTheirCRNumber()
        Dim strCR As String = NewAccount()
        ' J1 is submitted (status "S") with GST 9 and procedure code IPT01. Save runs again
        ' because NewDeclaration saved before these were added.
        Dim objSent As UC.Declaration = NewDeclaration("InPayment", "IPTDEC", "J1", strCR, strCR, "S")
        objSent.Summary.TotalGoodsServicesTaxAmount = 9
        Dim objCode As New UC.HeaderCustomsProcedureCode
        objCode.CustomsProcedureCode = "IPT01"
        objSent.HeaderCustomsProcedureCodes.Add(objCode)
        objSent.Save()
        ' J2 is a permit (status "A") with one remark; like J1, it is saved a second time.
        Dim objPermit As UC.Declaration = NewDeclaration("InPayment", "IPTPMT", "J2", strCR, strCR, "A")
        Dim objRemarks As New UC.HeaderRemarks
        objRemarks.Remarks = "KEEP DRY"
        objPermit.HeaderRemarks.Add(objRemarks)
        objPermit.Save()
        Dim objReports As New CalnoRix.Reports.Reports
        objReports.Write_Audit_Trail(strCR, strCR, "IPTDEC", "Created")

        ' The GST/duty report lists both rows, the submitted-declaration and reply-status reports
        ' list J1, and the permit-condition report lists J2.
        Assert.Equal({"J1", "J2"}, Listed(Open(Of frmGSTDutyPayment)(strCR, strCR)))
        Assert.Equal({"J1"}, Listed(Open(Of frmSubmittedDeclaration)(strCR, strCR)))
        Assert.Equal({"J2"}, Listed(Open(Of frmPermitCondition)(strCR, strCR)))
        Assert.Equal({"J1"}, Listed(Open(Of frmReplyStatus)(strCR, strCR)))
        Assert.Equal({"IPT01"}, Listed(Open(Of frmCustomsCommonCodes)(strCR, strCR)))
        ' The user statistics report expects two rows, each starting with the user ID.
        Assert.Equal({strCR, strCR}, Listed(Open(Of frmUserStatistics)(strCR, strCR)))
        Assert.Single(Listed(Open(Of frmAuditTrail)(strCR, strCR)))
    End Sub

    <Fact>
    Public Sub ANewDeclarationAndADuplicateCarryTodaysDateInTheirExplorer()
        Dim strCR As String = NewAccount()
        AppPublicVariables.pstrUserID = strCR
        Dim objOld As UC.Declaration = NewDeclaration("InPayment", "IPTDEC", "OLD", strCR, strCR)
        ' Redated and saved again, so one row is old and the two made below are dated today.
        objOld.TradeNetMessage.DateCreated = #1/1/2000#
        objOld.Save()
        ' The home panel saves a new IPTDEC under today's job number; the duplicate below adds a
        ' third row.
        Using pnlHome As New pnlMain, objAnswer As New SaveAnswer("")
            GetType(pnlMain).GetMethod("IPTDEC_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pnlHome, {Nothing, EventArgs.Empty})
        End Using
        Dim frmExplorer As InPayment.frmInPaymentExplorer = Open(Of InPayment.frmInPaymentExplorer)(strCR, strCR, "Duplicate")
        Listed(frmExplorer)
        SelectJob(frmExplorer, "OLD")
        frmExplorer.DuplicateSelected()

        Dim lstDates As New List(Of Date)
        For Each drRow As DataRow In CType(frmExplorer.Controls.OfType(Of DataGridView)().First().DataSource, DataTable).Rows
            lstDates.Add(CDate(drRow("Date_Created")).Date)
        Next
        ' Dates are compared in grid order and without their time part: the old row first, then
        ' today's two.
        Assert.Equal({#1/1/2000#, Date.Today, Date.Today}, lstDates)
    End Sub

    ''' <summary>The user at the report viewer: keeps the rows it shows, then closes it.</summary>
    Private Class ViewerAnswer
        Inherits DialogAnswer

        ''' <summary>
        ''' The rows of the viewer's first grid, taken before the base closes it. It stays Nothing
        ''' if no viewer appeared, so the assert below would then throw.
        ''' </summary>
        Public Shown As DataTable

        Protected Overrides Sub Answer(ByVal frmOpen As Form)
            If TypeOf frmOpen Is CalnoRix.Windows.Control.Base.frmReportViewer Then
                ' Read before MyBase.Answer, which closes the modal viewer.
                Shown = frmOpen.Controls.OfType(Of DataGridView)().First().DataSource
            End If
            MyBase.Answer(frmOpen)
        End Sub
    End Class

    <Fact>
    Public Sub TheInTrayPrintsTheChosenPermitInTheReportViewerAndMarksItPrinted()
        Dim strCR As String = NewAccount()
        NewDeclaration("InPayment", "IPTPMT", "P1", strCR, strCR, "A")
        Dim frmInTray As TradEPermit.Shortcut.frmInTrayMailBoxIDExplorer = Open(Of TradEPermit.Shortcut.frmInTrayMailBoxIDExplorer)(strCR, strCR)
        Listed(frmInTray)
        Using objAnswer As New ViewerAnswer
            SelectJob(frmInTray, "P1")
            ClickButton(frmInTray, "&Print")
            Assert.Equal({"P1", "DP1"}, {objAnswer.Shown.Rows(0)("Job_Number"), objAnswer.Shown.Rows(0)("Declarant_ID")})
        End Using
        ' Printing also sets the permit's print indicator to 1.
        Assert.Equal(1, CInt(DBHelper.ExecuteScalar("SELECT Permit_Print_Indicator FROM ttec_ted_trade_net_message WHERE Job_Number = 'P1' AND CR_Number = @p0", strCR)))
    End Sub
End Class
