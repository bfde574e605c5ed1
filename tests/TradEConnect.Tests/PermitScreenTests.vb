Imports System.Windows.Forms
Imports TradEConnectDC
Imports TradEPermit

''' <summary>The permit screens: declaration forms, explorers, references, cancellation and reports over the ttec_ted_* tables.</summary>
Public Class PermitScreenTests

    ''' <summary>A new company whose user (user ID = CR number, mailbox MB+CR) draws job numbers from SEQRANGE_B.</summary>
    Private Shared Function NewAccount(Optional ByVal strUserID As String = "") As String
        DBHelper.EnsureDatabase()
        Dim strCR As String = "PS" & Guid.NewGuid().ToString("N").Substring(0, 10)
        AddUser(strCR, strCR)
        Dim objRange As New TradEConnectUC.SequenceNumber(strCR, "SEQRANGE_B")
        objRange.PermitStartSequence = 1
        objRange.PermitEndSequence = 500
        objRange.Save()
        AppPublicVariables.pstrCRNumber = strCR
        Return strCR
    End Function

    Private Shared Sub AddUser(ByVal strCR As String, ByVal strUserID As String)
        Dim objAccount As New TradEConnectUC.Account(strUserID)
        objAccount.CRNumber = strCR
        objAccount.MailboxID = "MB" & strUserID
        objAccount.MailboxTypeForSequence = "SEQRANGE_B"
        objAccount.Save()
    End Sub

    ''' <summary>Saves a declaration of a kind under a job number, with a declarant ID to recognise it by.</summary>
    Private Shared Function NewDeclaration(ByVal strKind As String, ByVal strCode As String, ByVal strJob As String, ByVal strCR As String, _
                                           ByVal strUser As String, Optional ByVal strStatus As String = "") As UC.Declaration
        Dim objDeclaration As UC.Declaration = Activator.CreateInstance(GetType(UC.Declaration).Assembly.GetType("TradEPermit.UC." & strKind), strJob, strCR, strUser)
        objDeclaration.TradeNetMessage.MessageType = strCode
        objDeclaration.TradeNetMessage.MessageStatus = strStatus
        objDeclaration.Header.MessageType = strCode
        objDeclaration.Header.DeclarantID = "D" & strJob
        objDeclaration.Save()
        Return objDeclaration
    End Function

    ''' <summary>What the user does in a declaration form: press Save.</summary>
    Private Shared Sub PressSave(ByVal frm As Form)
        frm.Show()
        ClickSave(frm)
        frm.Close()
    End Sub

    Private Shared Sub ClickSave(ByVal frm As Form)
        frm.Controls.OfType(Of FlowLayoutPanel)().First().Controls.OfType(Of Button)().First(Function(b) b.Text = "&Save").PerformClick()
    End Sub

    Private Shared Function Listed(ByVal frm As frmPermitList) As List(Of String)
        frm.Bind_Controls()
        Dim dtRows As DataTable = frm.Controls.OfType(Of DataGridView)().First().DataSource
        Return dtRows.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
    End Function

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
        Dim objNew As Object = Activator.CreateInstance(GetType(UC.Declaration).Assembly.GetType("TradEPermit.UC." & strKind), "J1", strCR, strCR)
        objNew.TradeNetMessage.MessageType = strCode
        objNew.Header.MessageType = strCode
        objNew.Items.Add(New UC.Item)
        objNew.Items(0).HSCode = "85171200"
        Dim frmNew As frmPermitDeclaration = frmPermitExplorer.NewDeclarationForm(objNew)
        Assert.Equal("frm" & strKind & "Declaration", frmNew.GetType().Name)
        frmNew.RecordType = "New"
        frmNew.Bind_Controls()
        PressSave(frmNew)

        Dim frmExplorer As frmPermitExplorer = Activator.CreateInstance(objExplorer)
        frmExplorer.DisplayCRNumber = strCR
        frmExplorer.DisplayUserID = strCR
        frmExplorer.TaskName = "Edit"
        frmExplorer.Show()
        Assert.Equal({"J1"}, Listed(frmExplorer))
        frmPermitExplorer.ShowDeclaration = Sub(f)
                                                f.Declaration.Header.DeclarantID = "EDITED"
                                                PressSave(f)
                                            End Sub
        frmExplorer.SelectJob("J1")
        frmExplorer.EditSelected()
        frmExplorer.Close()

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
        Using pnlHome As New pnlMain, tmrUser As New Timer
            tmrUser.Interval = 200
            AddHandler tmrUser.Tick, Sub()
                                         For Each frm As frmPermitDeclaration In Application.OpenForms.OfType(Of frmPermitDeclaration)().ToList()
                                             tmrUser.Stop()
                                             ClickSave(frm)
                                         Next
                                     End Sub
            tmrUser.Start()
            GetType(pnlMain).GetMethod(strHandler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pnlHome, {Nothing, EventArgs.Empty})
        End Using

        Dim strJob As String = Date.Today.ToString("yyyyMMdd") & "0001"
        Assert.Equal(strCode, DBHelper.ExecuteScalar("SELECT Message_Type FROM ttec_ted_trade_net_message WHERE Job_Number = @p0 AND CR_Number = @p1", strJob, strCR))
        Assert.Equal(If(strCode.EndsWith("UPD"), "CNL", Nothing), DBHelper.ExecuteScalar("SELECT Update_Indicator_Code FROM ttec_ted_declaration_update WHERE Job_Number = @p0 AND CR_Number = @p1", strJob, strCR))
    End Sub

    <Fact>
    Public Sub ExplorersListTheirOwnTypesForTheUserOrMailbox()
        Dim strCR As String = NewAccount()
        AddUser(strCR, strCR & "B")
        NewDeclaration("InPayment", "IPTDEC", "J1", strCR, strCR)
        NewDeclaration("InPayment", "IPTDEC", "J2", strCR, strCR & "B")
        NewDeclaration("InPayment", "IPTPMT", "J3", strCR, strCR)
        NewDeclaration("Outward", "OUTPMT", "J4", strCR, strCR & "B")

        Assert.Equal({"J1"}, Listed(Open(Of InPayment.frmInPaymentExplorer)(strCR, strCR)))
        Assert.Equal({"J3"}, Listed(Open(Of InPayment.frmInPaymentPermitExplorer)(strCR, strCR)))
        Assert.Equal({"J2"}, Listed(Open(Of TradEPermit.Shortcut.frmDeclarationEntryExplorer)(strCR, strCR & "B")))
        Assert.Equal({"J4"}, Listed(Open(Of TradEPermit.Shortcut.frmInTrayMailBoxIDExplorer)(strCR, strCR & "B")))
        Assert.Equal({"J4"}, Listed(Open(Of CCP.frmOUT_CCPExplorer)(strCR, strCR & "B")))
        Assert.Empty(Listed(Open(Of CCP.frmOUT_CCPExplorer)(strCR, strCR)))
    End Sub

    <Fact>
    Public Sub DuplicateSavesACopyUnderItsOwnJobNumber()
        Dim strCR As String = NewAccount()
        NewDeclaration("Outward", "OUTDEC", "J1", strCR, strCR)
        Dim frmExplorer As Outward.frmOutwardExplorer = Open(Of Outward.frmOutwardExplorer)(strCR, strCR, "Duplicate")
        Listed(frmExplorer)
        frmExplorer.SelectJob("J1")
        Dim strJob As String = frmExplorer.DuplicateSelected()

        Assert.Matches("^" & Date.Today.ToString("yyyyMMdd") & "\d{4}$", strJob)
        Assert.Equal({"J1", strJob}, Listed(frmExplorer))
        Dim objCopy As UC.Outward = frmPermitExplorer.LoadDeclaration(strJob, strCR, strCR, "OUTDEC")
        Assert.Equal({"DJ1", strJob}, {objCopy.Header.DeclarantID, objCopy.TradeNetMessage.JobNumber})
    End Sub

    <Theory>
    <InlineData(GetType(InPaymentUpdate.frmInPaymentUpdateReference), "InPayment", "IPT", "AMD")>
    <InlineData(GetType(Refund.frmRefundReference), "InPayment", "IPT", "RFD")>
    <InlineData(GetType(TranshipmentMovementUpdate.frmTranshipmentMovementUpdateReference), "TranshipmentMovement", "TNP", "AMD")>
    Public Sub AReferenceOpensTheUpdateOfTheChosenPermit(ByVal objReference As Type, ByVal strKind As String, ByVal strPrefix As String, ByVal strIndicator As String)
        Dim strCR As String = NewAccount()
        NewDeclaration(strKind, strPrefix & "PMT", "P1", strCR, strCR, "A")
        Dim frmReference As frmPermitReference = Activator.CreateInstance(objReference)
        frmReference.DisplayCRNumber = strCR
        frmReference.DisplayUserID = strCR
        frmReference.Show()
        Assert.Equal({"P1"}, Listed(frmReference))
        frmReference.SelectJob("P1")
        frmPermitExplorer.ShowDeclaration = AddressOf PressSave
        frmReference.OpenUpdate()

        Dim frmUpdates As New frmPermitExplorer("", strPrefix & "UPD")
        frmUpdates.DisplayCRNumber = strCR
        frmUpdates.DisplayUserID = strCR
        Dim strJob As String = Listed(frmUpdates).Single()
        Dim objUpdate As Object = frmPermitExplorer.LoadDeclaration(strJob, strCR, strCR, strPrefix & "UPD")
        Dim objDeclaration As UC.Declaration = CallByName(objUpdate, strKind, CallType.Get)
        Assert.Equal({strIndicator, "DP1", "P1", strPrefix & "UPD", ""},
                     {CallByName(objUpdate, strKind & "Update", CallType.Get).UpdateIndicatorCode, objDeclaration.Header.DeclarantID,
                      objDeclaration.Header.PreviousPermitNumber, objDeclaration.TradeNetMessage.MessageType, objDeclaration.TradeNetMessage.MessageStatus})
    End Sub

    <Fact>
    Public Sub ACancellationIsSavedWithCNLAndListedByItsUpdateExplorer()
        Dim strCR As String = NewAccount()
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
        Assert.Equal({"C1"}, Listed(Open(Of frmUpdate)(strCR, strCR)))
        Dim objReloaded As UC.OutwardUpdate = frmPermitExplorer.LoadDeclaration("C1", strCR, strCR, "OUTUPD")
        Assert.Equal("CNL", objReloaded.OutwardUpdate.UpdateIndicatorCode)
    End Sub

    <Fact>
    Public Sub ReportsListTheRowsOfTheirCRNumber()
        Dim strCR As String = NewAccount()
        Dim objSent As UC.Declaration = NewDeclaration("InPayment", "IPTDEC", "J1", strCR, strCR, "S")
        objSent.Summary.TotalGoodsServicesTaxAmount = 9
        objSent.HeaderCustomsProcedureCodes.Add(New UC.HeaderCustomsProcedureCode With {.CustomsProcedureCode = "IPT01"})
        objSent.Save()
        Dim objPermit As UC.Declaration = NewDeclaration("InPayment", "IPTPMT", "J2", strCR, strCR, "A")
        objPermit.HeaderRemarks.Add(New UC.HeaderRemarks With {.Remarks = "KEEP DRY"})
        objPermit.Save()
        Dim objReports As New CalnoRix.Reports.Reports
        objReports.Write_Audit_Trail(strCR, strCR, "IPTDEC", "Created")

        Assert.Equal({"J1", "J2"}, Listed(Open(Of frmGSTDutyPayment)(strCR, strCR)))
        Assert.Equal({"J1"}, Listed(Open(Of frmSubmittedDeclaration)(strCR, strCR)))
        Assert.Equal({"J2"}, Listed(Open(Of frmPermitCondition)(strCR, strCR)))
        Assert.Equal({"J1"}, Listed(Open(Of frmReplyStatus)(strCR, strCR)))
        Assert.Equal({"IPT01"}, Listed(Open(Of frmCustomsCommonCodes)(strCR, strCR)))
        Assert.Equal({strCR, strCR}, Listed(Open(Of frmUserStatistics)(strCR, strCR)))
        Assert.Single(Listed(Open(Of frmAuditTrail)(strCR, strCR)))
    End Sub

    <Fact>
    Public Sub ANewDeclarationAndADuplicateCarryTodaysDateInTheirExplorer()
        Dim strCR As String = NewAccount()
        AppPublicVariables.pstrUserID = strCR
        Dim objOld As UC.Declaration = NewDeclaration("InPayment", "IPTDEC", "OLD", strCR, strCR)
        objOld.TradeNetMessage.DateCreated = #1/1/2000#
        objOld.Save()
        Using pnlHome As New pnlMain, tmrUser As New Timer
            tmrUser.Interval = 200
            AddHandler tmrUser.Tick, Sub()
                                         For Each frm As frmPermitDeclaration In Application.OpenForms.OfType(Of frmPermitDeclaration)().ToList()
                                             tmrUser.Stop()
                                             ClickSave(frm)
                                         Next
                                     End Sub
            tmrUser.Start()
            GetType(pnlMain).GetMethod("IPTDEC_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pnlHome, {Nothing, EventArgs.Empty})
        End Using
        Dim frmExplorer As InPayment.frmInPaymentExplorer = Open(Of InPayment.frmInPaymentExplorer)(strCR, strCR, "Duplicate")
        Listed(frmExplorer)
        frmExplorer.SelectJob("OLD")
        frmExplorer.DuplicateSelected()

        Dim dtRows As DataTable = frmExplorer.Controls.OfType(Of DataGridView)().First().DataSource
        Assert.Equal({#1/1/2000#, Date.Today, Date.Today}, dtRows.Rows.Cast(Of DataRow)().Select(Function(r) CDate(r("Date_Created")).Date))
    End Sub

    <Fact>
    Public Sub TheInTrayPrintsTheChosenPermitInTheReportViewerAndMarksItPrinted()
        Dim strCR As String = NewAccount()
        NewDeclaration("InPayment", "IPTPMT", "P1", strCR, strCR, "A")
        Dim frmInTray As TradEPermit.Shortcut.frmInTrayMailBoxIDExplorer = Open(Of TradEPermit.Shortcut.frmInTrayMailBoxIDExplorer)(strCR, strCR)
        Listed(frmInTray)
        frmInTray.SelectJob("P1")
        Dim dtShown As DataTable = Nothing
        Using tmrUser As New Timer
            tmrUser.Interval = 200
            AddHandler tmrUser.Tick, Sub()
                                         For Each frm As CalnoRix.Windows.Control.Base.frmReportViewer In Application.OpenForms.OfType(Of CalnoRix.Windows.Control.Base.frmReportViewer)().ToList()
                                             tmrUser.Stop()
                                             dtShown = frm.ReportTable
                                             frm.Close()
                                         Next
                                     End Sub
            tmrUser.Start()
            frmInTray.Controls.OfType(Of FlowLayoutPanel)().First().Controls.OfType(Of Button)().First(Function(b) b.Text = "&Print").PerformClick()
        End Using

        Assert.Equal({"P1", "DP1"}, {dtShown.Rows(0)("Job_Number"), dtShown.Rows(0)("Declarant_ID")})
        Assert.Equal(1, CInt(DBHelper.ExecuteScalar("SELECT Permit_Print_Indicator FROM ttec_ted_trade_net_message WHERE Job_Number = 'P1' AND CR_Number = @p0", strCR)))
    End Sub
End Class
