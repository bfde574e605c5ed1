' Implements the main form's toolbar buttons, hover menus and help dialogs, along with the helpers
' that set up and issue daily job numbers. The status-bar panels for company number, user ID and
' mailbox ID identify the current user for audit-trail entries, account lookups and mail exchange
' calls. The field mstrPanelTitle records which panel is showing: the Print handler uses it to
' choose a report or a browser print preview, the Open, Find and Save handlers do nothing while it
' is empty, and Home clears it. Most handlers log a caught exception to the error database, and
' also to the exception event log when the Windows user is a local administrator.
' CreateSequenceRange saves the per-company number ranges, and CreateNewJobNumber draws each new
' number from one of them.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports CalnoRix.Utilities
Imports System.IO
Imports CalnoRix.Reports
Imports System.Data
Imports TradEConnectDC
Imports System.Security.Cryptography

Imports CalnoRixCommunication
Imports CalnoRixCommunication.LibMHXClientIFaceLib

Imports System.Deployment.Application
Imports System.Configuration

Imports System.Runtime.InteropServices.Marshal
Imports TradEConnectUC

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Private Sub - Functions"

    ''' <summary>
    ''' Writes an audit-trail entry, then shows the error-report form modally. The entry's
    ''' description is "Selected Technical Support" joined directly to the user ID, with no
    ''' separator. FlushMemory runs in Finally, so it is called whether the dialog succeeds or
    ''' fails.
    ''' </summary>
    Private Sub LoadTechnicalSupport()
        Dim ofrmReportErrors As frmReportErrors

        ofrmReportErrors = New frmReportErrors

        Try
            Dim objReports As New CalnoRix.Reports.Reports

            objReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Technical Support", "Selected Technical Support" & sbarPanUserID.Text)
            objReports = Nothing

            ' A saved report goes to support through the program's support mail.
            If ofrmReportErrors.ShowDialog() = Windows.Forms.DialogResult.OK Then
                SendEmailToSupport("TradEConnect Error Report", ofrmReportErrors.Report)
            End If

        Catch exError As Exception
            ' The cursor is reset here because an exception can leave a wait cursor from the
            ' caller. The administrator-role check decides only whether the event log also
            ' receives the exception; the error database always gets it.
            Me.Cursor = System.Windows.Forms.Cursors.Default

            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                CalnoRixExceptionEvent.Log(exError)
            End If
            ErrorDatabase.LogException(exError)
        Finally
            ofrmReportErrors = Nothing

            FlushMemory()
        End Try

    End Sub

    ''' <summary>
    ''' Shows the About dialog modally. Any exception it raises is logged rather than passed to the
    ''' caller.
    ''' </summary>
    Private Sub LoadAboutTradEConnect()
        Dim ofrmAboutTradEConnect As frmAboutTradEConnect

        ofrmAboutTradEConnect = New frmAboutTradEConnect

        Try
            ofrmAboutTradEConnect.ShowDialog()
        Catch exError As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                CalnoRixExceptionEvent.Log(exError)
            End If
            ErrorDatabase.LogException(exError)
        Finally
            ofrmAboutTradEConnect = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Starts Account.exe with the current user ID as its command line and blocks this thread until
    ''' that process exits. The form therefore stays unresponsive while the maintenance program is
    ''' open.
    ''' </summary>
    Private Sub LoadUserMaintenance()
        Dim psiLoader As System.Diagnostics.ProcessStartInfo
        Dim ps() As System.Diagnostics.Process
        Dim prc As System.Diagnostics.Process
        prc = New System.Diagnostics.Process

        psiLoader = New System.Diagnostics.ProcessStartInfo("Account.exe")
        psiLoader.Arguments = pstrUserID

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Try
            ps = System.Diagnostics.Process.GetProcessesByName("Account")

            ' Allows only one instance: if any process named "Account" is already running, the
            ' method returns without starting another. The Finally block still runs on this early
            ' exit, so the wait cursor is cleared and FlushMemory is called.
            If ps.Length > 0 Then
                Exit Sub
            Else
                prc = System.Diagnostics.Process.Start(psiLoader)
                ' The cursor is restored before WaitForExit, so the user sees a normal cursor
                ' while the external program is open.
                Me.Cursor = System.Windows.Forms.Cursors.Default
                prc.WaitForExit()
                prc.Close()
            End If
        Catch exError As Exception
            Me.Cursor = System.Windows.Forms.Cursors.Default
            prc.Close()

            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                CalnoRixExceptionEvent.Log(exError)
            End If
            ErrorDatabase.LogException(exError)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as one configuration in the manager's collection has a non-blank
    ''' CompanyCRNumber after trimming. It returns False for an empty collection, for a collection
    ''' whose company numbers are all blank, and for any exception, because the result is set to
    ''' False at the start.
    ''' </summary>
    Private Function IsConfigured() As Boolean
        Dim oConfiguration As TradEConnectUC.Configuration
        Dim oConfigMgr As TradEConnectUC.ConfigurationMgr
        Dim dicEntry As DictionaryEntry

        IsConfigured = False

        Try
            oConfigMgr = TradEConnectUC.ConfigurationMgr.GetInstance
            If oConfigMgr.Count > 0 Then
                For Each dicEntry In oConfigMgr
                    ' Each dictionary value is assigned to a typed configuration variable through
                    ' late binding, which Option Strict Off allows. A value of another type would
                    ' throw and so give False.
                    oConfiguration = dicEntry.Value
                    If Len(oConfiguration.CompanyCRNumber.Trim) > 0 Then
                        IsConfigured = True
                        oConfiguration = Nothing
                        ' Exit Function inside Try still runs the Finally block, so the local
                        ' references are cleared on this path too.
                        Exit Function
                    End If
                    oConfiguration = Nothing
                Next
            Else
                IsConfigured = False
            End If

        Catch exError As Exception
            oConfigMgr = Nothing
            dicEntry = Nothing
            oConfiguration = Nothing
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                CalnoRixExceptionEvent.Log(exError)
            End If
            ErrorDatabase.LogException(exError)
        Finally
            oConfigMgr = Nothing
            dicEntry = Nothing
            oConfiguration = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Loads the account whose ID is the trimmed status-bar user ID and checks its role. Only a
    ''' role of "ADM" counts, compared after trimming and ignoring case, so " adm " also returns
    ''' True. A blank role, any other role, or an exception during loading returns False.
    ''' </summary>
    Private Function IsAdministrator() As Boolean
        Dim oAccount As TradEConnectUC.Account

        oAccount = New TradEConnectUC.Account

        IsAdministrator = False

        Try
            oAccount.UserID = sbarPanUserID.Text.Trim
            oAccount.LoadRecord()
            If Len(oAccount.Role.Trim) > 0 Then
                If UCase(oAccount.Role.Trim) = "ADM" Then
                    IsAdministrator = True
                Else
                    IsAdministrator = False
                End If
            Else
                IsAdministrator = False
            End If
        Catch exError As Exception
            oAccount = Nothing
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                CalnoRixExceptionEvent.Log(exError)
            End If
            ErrorDatabase.LogException(exError)
        Finally
            oAccount = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Saves twenty-one sequence-range records, lettered A to U, for the company shown in the
    ''' status bar. Range A spans the whole span 1 to 9999. B to T split 1 to 9500 into consecutive
    ''' blocks of 500, and U takes 9501 to 9999. The ceiling of 9999 matches the four-digit sequence
    ''' part that CreateNewJobNumber builds. There is no error handling here, so if any Save throws,
    ''' the later ranges are not written and the exception reaches the caller.
    ''' </summary>
    Private Sub CreateSequenceRange()
        'SEQRANGE Start Here

        Dim oSequenceNumberA As New TradEConnectUC.SequenceNumber
        With oSequenceNumberA
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_A"
            .PermitStartSequence = 1
            .PermitEndSequence = 9999
            .Save()
        End With
        oSequenceNumberA = Nothing

        Dim oSequenceNumberB As New TradEConnectUC.SequenceNumber
        With oSequenceNumberB
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_B"
            .PermitStartSequence = 1
            .PermitEndSequence = 500
            .Save()
        End With
        oSequenceNumberB = Nothing

        Dim oSequenceNumberC As New TradEConnectUC.SequenceNumber
        With oSequenceNumberC
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_C"
            .PermitStartSequence = 501
            .PermitEndSequence = 1000
            .Save()
        End With
        oSequenceNumberC = Nothing

        Dim oSequenceNumberD As New TradEConnectUC.SequenceNumber
        With oSequenceNumberD
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_D"
            .PermitStartSequence = 1001
            .PermitEndSequence = 1500
            .Save()
        End With
        oSequenceNumberD = Nothing

        Dim oSequenceNumberE As New TradEConnectUC.SequenceNumber
        With oSequenceNumberE
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_E"
            .PermitStartSequence = 1501
            .PermitEndSequence = 2000
            .Save()
        End With
        oSequenceNumberE = Nothing

        Dim oSequenceNumberF As New TradEConnectUC.SequenceNumber
        With oSequenceNumberF
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_F"
            .PermitStartSequence = 2001
            .PermitEndSequence = 2500
            .Save()
        End With
        oSequenceNumberF = Nothing

        Dim oSequenceNumberG As New TradEConnectUC.SequenceNumber
        With oSequenceNumberG
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_G"
            .PermitStartSequence = 2501
            .PermitEndSequence = 3000
            .Save()
        End With
        oSequenceNumberG = Nothing

        Dim oSequenceNumberH As New TradEConnectUC.SequenceNumber
        With oSequenceNumberH
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_H"
            .PermitStartSequence = 3001
            .PermitEndSequence = 3500
            .Save()
        End With
        oSequenceNumberH = Nothing

        Dim oSequenceNumberI As New TradEConnectUC.SequenceNumber
        With oSequenceNumberI
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_I"
            .PermitStartSequence = 3501
            .PermitEndSequence = 4000
            .Save()
        End With
        oSequenceNumberI = Nothing

        Dim oSequenceNumberJ As New TradEConnectUC.SequenceNumber
        With oSequenceNumberJ
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_J"
            .PermitStartSequence = 4001
            .PermitEndSequence = 4500
            .Save()
        End With
        oSequenceNumberJ = Nothing

        Dim oSequenceNumberK As New TradEConnectUC.SequenceNumber
        With oSequenceNumberK
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_K"
            .PermitStartSequence = 4501
            .PermitEndSequence = 5000
            .Save()
        End With
        oSequenceNumberK = Nothing

        Dim oSequenceNumberL As New TradEConnectUC.SequenceNumber
        With oSequenceNumberL
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_L"
            .PermitStartSequence = 5001
            .PermitEndSequence = 5500
            .Save()
        End With
        oSequenceNumberL = Nothing

        Dim oSequenceNumberM As New TradEConnectUC.SequenceNumber
        With oSequenceNumberM
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_M"
            .PermitStartSequence = 5501
            .PermitEndSequence = 6000
            .Save()
        End With
        oSequenceNumberM = Nothing

        Dim oSequenceNumberN As New TradEConnectUC.SequenceNumber
        With oSequenceNumberN
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_N"
            .PermitStartSequence = 6001
            .PermitEndSequence = 6500
            .Save()
        End With
        oSequenceNumberN = Nothing

        Dim oSequenceNumberO As New TradEConnectUC.SequenceNumber
        With oSequenceNumberO
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_O"
            .PermitStartSequence = 6501
            .PermitEndSequence = 7000
            .Save()
        End With
        oSequenceNumberO = Nothing

        Dim oSequenceNumberP As New TradEConnectUC.SequenceNumber
        With oSequenceNumberP
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_P"
            .PermitStartSequence = 7001
            .PermitEndSequence = 7500
            .Save()
        End With
        oSequenceNumberP = Nothing

        Dim oSequenceNumberQ As New TradEConnectUC.SequenceNumber
        With oSequenceNumberQ
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_Q"
            .PermitStartSequence = 7501
            .PermitEndSequence = 8000
            .Save()
        End With
        oSequenceNumberQ = Nothing

        Dim oSequenceNumberR As New TradEConnectUC.SequenceNumber
        With oSequenceNumberR
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_R"
            .PermitStartSequence = 8001
            .PermitEndSequence = 8500
            .Save()
        End With
        oSequenceNumberR = Nothing

        Dim oSequenceNumberS As New TradEConnectUC.SequenceNumber
        With oSequenceNumberS
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_S"
            .PermitStartSequence = 8501
            .PermitEndSequence = 9000
            .Save()
        End With
        oSequenceNumberS = Nothing

        Dim oSequenceNumberT As New TradEConnectUC.SequenceNumber
        With oSequenceNumberT
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_T"
            .PermitStartSequence = 9001
            .PermitEndSequence = 9500
            .Save()
        End With
        oSequenceNumberT = Nothing

        Dim oSequenceNumberU As New TradEConnectUC.SequenceNumber
        With oSequenceNumberU
            .CompanyCRNumber = sbarPanCRNumber.Text
            .SequenceRangeType = "SEQRANGE_U"
            .PermitStartSequence = 9501
            .PermitEndSequence = 9999
            .Save()
        End With
        oSequenceNumberU = Nothing
        'SEQRANGE End

    End Sub

    ''' <summary>
    ''' Builds a twelve-character job number: eight date digits from StringFormatDateNow followed by
    ''' a four-digit daily sequence. The range record is chosen by pstrCRNumber and the account's
    ''' MailboxTypeForSequence, not by the status-bar company number. The counter is written back
    ''' only after the number passes validation. Every failure is rethrown, so callers must handle
    ''' exceptions themselves.
    ''' </summary>
    Private Function CreateNewJobNumber() As String
        Dim oException As CalnoRixException
        Dim nSequenceNo As Integer = 0
        Dim strSequenceNo As String = ""
        Dim strCreateNewJobNumber As String = ""
        Dim strFormatDateNow As String = ""

        CreateNewJobNumber = ""

        Dim oSequenceNumber As TradEConnectUC.SequenceNumber

        Try
            oSequenceNumber = New TradEConnectUC.SequenceNumber(pstrCRNumber, mobjAccount.MailboxTypeForSequence)

            oSequenceNumber.LoadRecord()
            ' On a record already used today, the next number is the last issued plus one, for
            ' example 41 becomes 42. On the first call of a new day, the stored date moves to
            ' today and numbering restarts at the range's start value, for example 501 for range
            ' C.
            If oSequenceNumber.PermitSequenceDate = Date.Now.Date Then
                nSequenceNo = oSequenceNumber.PermitSequence + 1
            Else
                oSequenceNumber.PermitSequenceDate = Date.Now.Date
                nSequenceNo = oSequenceNumber.PermitStartSequence
            End If
            ' When the range is used up for the day, no number is issued and the stored counter is
            ' left unchanged. For range B, a last issued value of 500 gives 501, which is above
            ' the end of 500, so the exception is thrown.
            If nSequenceNo > oSequenceNumber.PermitEndSequence Then
                oException = New CalnoRixException("No job number left today in the sequence number range assigned to this account.  Please check Account Configuration.")
                Throw oException
            End If

            strFormatDateNow = StringFormatDateNow()
            ' Left-pads the sequence to four digits, so 7 becomes "0007" and 42 becomes "0042". A
            ' value of five or more digits matches no case, which leaves strSequenceNo empty. The
            ' length check below then rejects it.
            Select Case Len(nSequenceNo.ToString)
                Case 1
                    strSequenceNo = "000" & nSequenceNo.ToString
                Case 2
                    strSequenceNo = "00" & nSequenceNo.ToString
                Case 3
                    strSequenceNo = "0" & nSequenceNo.ToString
                Case 4
                    strSequenceNo = nSequenceNo.ToString
            End Select

            strCreateNewJobNumber = strFormatDateNow & strSequenceNo
            ' Eight date characters plus four sequence characters make exactly 12. For example, a
            ' day string of "yyyyMMdd" and sequence "0042" join to a valid number. Any other
            ' length throws, and because Update has not yet run, the counter is not advanced.
            If Len(strCreateNewJobNumber.Trim) <> 12 Then
                oException = New CalnoRixException("Invalid Job Number. Please check User Profile.")
                Throw oException
            Else
                ' The new sequence and, on a new day, the changed date are saved only here. A
                ' failure before this point leaves the stored record untouched, so the same number
                ' can be issued again on the next call.
                oSequenceNumber.PermitSequence = nSequenceNo
                oSequenceNumber.Update()
                CreateNewJobNumber = strCreateNewJobNumber
            End If
        Catch exError As Exception
            Throw exError
        Finally
            oSequenceNumber = Nothing
            nSequenceNo = 0
            strSequenceNo = Nothing
            strFormatDateNow = Nothing
            oException = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the current local date as eight digits in year, month and day order. Month and day
    ''' are zero-padded to two digits, so the seventh day of month 3 gives a suffix of "0307". The
    ''' year is used exactly as ToString renders it. Date.Now is read separately for the year, the
    ''' month and the day.
    ''' </summary>
    Private Function StringFormatDateNow() As String
        Dim strDateTime As String = ""
        Dim strDateConvertedMonth As String = ""
        Dim strDateConvertedDay As String = ""

        StringFormatDateNow = ""

        Try
            strDateConvertedMonth = Date.Now.Month.ToString
            strDateConvertedDay = Date.Now.Day.ToString

            strDateTime = Date.Now.Year.ToString & IIf(Len(strDateConvertedMonth) = 1, "0" & strDateConvertedMonth, strDateConvertedMonth) & IIf(Len(strDateConvertedDay) = 1, "0" & strDateConvertedDay, strDateConvertedDay)

            Return strDateTime
        Catch exError As Exception
            Throw exError
        Finally
            strDateConvertedMonth = Nothing
            strDateConvertedDay = Nothing
        End Try
    End Function

#End Region

#Region "Handles"
    ''' <summary>
    ''' Chooses the print action from the title of the panel currently shown. The four data panels
    ''' first regenerate their XML, then open a maximised report viewer modally under a report key:
    ''' "Currency" for both exchange-rate panels, "Party" and "PartyUEN" for the trader profiles.
    ''' The web-content titles all open the print preview of the shared message panel's browser. An
    ''' empty or unrecognised title, including the empty value Home leaves behind, shows the "No
    ''' Record Found" warning.
    ''' </summary>
    Private Sub tsbtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnPrint.Click

        Try
            Select Case mstrPanelTitle
                Case "Current - Currency Exchange Rate"
                    PnlCurrencyExchangeRate1.LoadXML()
                    Dim ofrmReportViewer As New CalnoRix.Windows.Control.Base.frmReportViewer("Currency", False)
                    ofrmReportViewer.WindowState = FormWindowState.Maximized
                    ofrmReportViewer.ShowDialog()
                    ofrmReportViewer = Nothing
                Case "Old - Currency Exchange Rate"
                    PnlOldCurrencyExchangeRate1.LoadXML()
                    Dim ofrmReportViewer As New CalnoRix.Windows.Control.Base.frmReportViewer("Currency", False)
                    ofrmReportViewer.WindowState = FormWindowState.Maximized
                    ofrmReportViewer.ShowDialog()
                    ofrmReportViewer = Nothing
                Case "Party/Trader Profile"
                    ' As the code stands, the "Party/Trader Profile" title uses PnlUENPartyTrader1
                    ' with the "Party" report key. The "UEN Party/Trader Profile" title uses
                    ' PnlPartyTrader1 with "PartyUEN".
                    PnlUENPartyTrader1.LoadCRPartyTraderXML()
                    Dim ofrmReportViewer As New CalnoRix.Windows.Control.Base.frmReportViewer("Party", False)
                    ofrmReportViewer.WindowState = FormWindowState.Maximized
                    ofrmReportViewer.ShowDialog()
                    ofrmReportViewer = Nothing
                Case "UEN Party/Trader Profile"
                    PnlPartyTrader1.LoadUENPartyTraderXML()
                    Dim ofrmReportViewer As New CalnoRix.Windows.Control.Base.frmReportViewer("PartyUEN", False)
                    ofrmReportViewer.WindowState = FormWindowState.Maximized
                    ofrmReportViewer.ShowDialog()
                    ofrmReportViewer = Nothing
                Case "CalnorixITC"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case "CACircular"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case "CAProduct"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case "SGExgRate"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case "HSCode"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case "SGCustoms"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case "StrategicGoods"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case "VesselArivalDepature"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case "FlightsArrivalDeparture"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case "CertificateofOrigin"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case "UENSearch"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case "TradeExchangeHome"
                    PnlMessage1.WebBrowser1.ShowPrintPreviewDialog()
                Case Else
                    MessageBox.Show("No Record Found to Print", "iTradeConnect - Print", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Select
        Catch exError As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                CalnoRixExceptionEvent.Log(exError)
            End If
            ErrorDatabase.LogException(exError)
        End Try

    End Sub

    Private Sub tsbtnEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnEmail.Click

        ' Passes an empty mailto URI to the shell, which opens the system's default mail client
        ' with a blank message.
        Process.Start("mailto:")

    End Sub

    ''' <summary>
    ''' Returns the form to its home view. It scans the controls in Panel1 and switches off the
    ''' state flag on each listed lookup panel whose flag is set. Panels not listed here keep their
    ''' state. Control names are matched exactly, so a renamed panel would be skipped silently.
    ''' </summary>
    Private Sub tsbtnHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnHome.Click
        Dim ctl As Control

        For Each ctl In Me.Panel1.Controls
            If TypeOf ctl Is CalnoRix.Windows.Control.Base.PaneRight Or TypeOf ctl Is UserControl Then
                Select Case ctl.Name
                    Case "PnlCountry1"
                        If PnlCountry1.CountryState = True Then
                            PnlCountry1.CountryState = False
                        End If
                    Case "PnlInternationalPort1"
                        If PnlInternationalPort1.InternationalPortState = True Then
                            PnlInternationalPort1.InternationalPortState = False
                        End If
                    Case "PnlHarmoniseSystemCode1"
                        If PnlHarmoniseSystemCode1.HarmoniseSystemState = True Then
                            PnlHarmoniseSystemCode1.HarmoniseSystemState = False
                        End If
                    Case "PnlOldHarmoniseSystemCode1"
                        If PnlOldHarmoniseSystemCode1.HarmoniseSystemState = True Then
                            PnlOldHarmoniseSystemCode1.HarmoniseSystemState = False
                        End If
                    Case "PnlNewHarmoniseSystemCode1"
                        If PnlNewHarmoniseSystemCode1.HarmoniseSystemState = True Then
                            PnlNewHarmoniseSystemCode1.HarmoniseSystemState = False
                        End If
                    Case "PnlCASCProduct1"
                        If PnlCASCProduct1.CASCProductState = True Then
                            PnlCASCProduct1.CASCProductState = False
                        End If
                    Case "PnlCurrencyExchangeRate1"
                        If PnlCurrencyExchangeRate1.CurrencyExchangeRateState = True Then
                            PnlCurrencyExchangeRate1.CurrencyExchangeRateState = False
                        End If
                    Case "PnlOldCurrencyExchangeRate1"
                        If PnlOldCurrencyExchangeRate1.CurrencyOldExchangeRateState = True Then
                            PnlOldCurrencyExchangeRate1.CurrencyOldExchangeRateState = False
                        End If
                End Select
            End If
        Next

        ' Clearing mstrPanelTitle after docking the main panel makes Open, Find and Save do
        ' nothing. It also makes Print show its warning until another panel sets a title.
        DockPanel(Me.PnlMain1)
        mstrPanelTitle = ""

    End Sub

    Private Sub tsbtnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnBack.Click

        ' Back and Forward always act on the message panel's browser history, whichever panel is
        ' showing.
        PnlMessage1.WebBrowser1.GoBack()

    End Sub

    Private Sub tsbtnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnForward.Click

        PnlMessage1.WebBrowser1.GoForward()

    End Sub

    Private Sub tsbtnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnOpen.Click

        ' The browser is given focus, and DoEvents lets the focus change be processed before
        ' SendKeys posts Ctrl+O. Without that, the keystroke could go to whichever control had
        ' focus before. The early exit skips this whenever no panel title is set.
        If Len(mstrPanelTitle) = 0 Then Exit Sub
        PnlMessage1.WebBrowser1.Select()
        Application.DoEvents()

        SendKeys.Send("^o")

    End Sub

    Private Sub tsbtnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnFind.Click

        ' Uses the same focus-then-keystroke sequence as Open, but sends Ctrl+F to bring up the
        ' browser's find box.
        If Len(mstrPanelTitle) = 0 Then Exit Sub
        PnlMessage1.WebBrowser1.Select()
        Application.DoEvents()

        SendKeys.Send("^f")

    End Sub

    Private Sub tsbtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnSave.Click

        If Len(mstrPanelTitle) = 0 Then Exit Sub

        ' Opens the browser's own Save As dialog for the page the message panel is showing.
        PnlMessage1.WebBrowser1.ShowSaveAsDialog()

    End Sub

    ''' <summary>
    ''' Opens the send dialog modally with the company number, user ID, primary recipient mailbox,
    ''' own mailbox ID and the fixed argument "C". The audit entry is written only after the dialog
    ''' closes without an exception.
    ''' </summary>
    Private Sub tsbtnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnSend.Click

        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The recipient mailbox for module "IPTDEC" is loaded once and kept in
            ' mobjRecipientMailbox, which the Receive handler also uses. Whichever button is
            ' pressed first does the load, and later presses reuse the cached record.
            If mobjRecipientMailbox Is Nothing Then
                mobjRecipientMailbox = New TradEConnectUC.RecipientMailbox
                mobjRecipientMailbox.ModuleName = "IPTDEC"
                mobjRecipientMailbox.LoadRecord()
            End If

            Dim ofrmMHXSend As New MHXSend(sbarPanCRNumber.Text, sbarPanUserID.Text, mobjRecipientMailbox.PrimaryRecipientMailbox, sbarPanMailboxID.Text, "C")
            ofrmMHXSend.ShowDialog()

            Dim oReports As New CalnoRix.Reports.Reports
            oReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Communication Send ", "Selected Communication Send by:" & sbarPanUserID.Text)
            oReports = Nothing

        Catch exError As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                CalnoRixExceptionEvent.Log(exError)
            End If
            ErrorDatabase.LogException(exError)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Runs a receive through MHXRecv.ReceivePermit with the same cached recipient mailbox as Send.
    ''' Note that the user ID and company number are passed in the opposite order to the send
    ''' dialog's constructor. If the receive throws, no audit entry is written; the wait cursor is
    ''' still reset in Finally.
    ''' </summary>
    Private Sub tsbtnReceive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnReceive.Click

        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            If mobjRecipientMailbox Is Nothing Then
                mobjRecipientMailbox = New TradEConnectUC.RecipientMailbox
                mobjRecipientMailbox.ModuleName = "IPTDEC"
                mobjRecipientMailbox.LoadRecord()
            End If

            Dim oMHXRecv As New MHXRecv(sbarPanUserID.Text, sbarPanCRNumber.Text, mobjRecipientMailbox.PrimaryRecipientMailbox, sbarPanMailboxID.Text)
            oMHXRecv.ReceivePermit()

            Dim oReports As New CalnoRix.Reports.Reports
            oReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Communication Receive ", "Selected Communication Receive by:" & sbarPanUserID.Text)
            oReports = Nothing

        Catch exError As Exception
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) = True Then
                CalnoRixExceptionEvent.Log(exError)
            End If
            ErrorDatabase.LogException(exError)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' The four hover handlers open their drop-down menus when the pointer rests on the button, so
    ''' no click is needed.
    ''' </summary>
    Private Sub tsbCommunication_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCommunication.MouseHover

        tsbCommunication.ShowDropDown()

    End Sub

    Private Sub tsbToolsUtilities_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbToolsUtilities.MouseHover

        tsbToolsUtilities.ShowDropDown()

    End Sub

    Private Sub tsbUserfulLinks_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbUserfulLinks.MouseHover

        tsbUserfulLinks.ShowDropDown()

    End Sub

    Private Sub tsbHelp_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbHelp.MouseHover

        tsbHelp.ShowDropDown()

    End Sub

    Private Sub lblRenewalInfo_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblRenewalInfo.MouseHover

        ' Icon value 1 is passed unchanged into the balloon call.
        ShowMessage(1)

    End Sub

    ''' <summary>
    ''' Shows a balloon tip for the window under the mouse pointer. The cursor position is read with
    ''' GetCursorPos, the window at that point is found with WindowFromPoint, and the balloon is
    ''' anchored to that window and its parent. The message includes the licence expiry date from
    ''' pstrLicenceExpiredDate. The balloon function's return value is stored but not used.
    ''' </summary>
    Private Sub ShowMessage(ByRef nIcon As Integer)
        Dim pt As frmMain.POINTAPI
        Call GetCursorPos(pt)
        Dim hNextWnd As Integer
        hNextWnd = WindowFromPoint(pt.X, pt.Y)
        Dim strMsg As String
        strMsg = "Your renewal of Annual Maintenance does go a long way in extending " & vbCrLf & " our support towards TradeNet users." & vbCrLf & vbCrLf & "Your licence expire on : " & pstrLicenceExpiredDate & "." & vbCrLf & "Please feel free to call us @ 6555 0100 or email us: helpdesk@support.example"

        Dim strTitle As String
        strTitle = "Maintenance Renewal:"

        Dim nDlgReturn As Integer
        nDlgReturn = XBalloonMsgShow(strTitle, strMsg, hNextWnd, GetParent(hNextWnd), 0, nIcon, 1, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Reports whether a request to the given URI gets any response. A response is closed at once
    ''' and gives True; any exception from GetResponse, including an HTTP error status, gives False.
    ''' The Uri object is built before the Try block, so a malformed string throws to the caller
    ''' instead of returning False.
    ''' </summary>
    Public Function IsConnectionAvailable(ByVal strURI As String) As Boolean
        Dim objURI As New Uri(strURI)
        Dim objrequest As System.Net.WebRequest = System.Net.WebRequest.Create(strURI)
        Try
            Dim objresponse As System.Net.WebResponse
            objresponse = objrequest.GetResponse
            objresponse.Close()
            objrequest = Nothing
            Return True
        Catch ex As Exception
            objrequest = Nothing
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Runs LoadCommunication and, once it returns, writes an audit entry labelled
    ''' "Change90DaysPassword" with the current user ID. If LoadCommunication throws, no entry is
    ''' written and the exception goes to the caller.
    ''' </summary>
    Private Sub tsmItemChange90DaysPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItemChange90DaysPassword.Click
        LoadCommunication()

        Dim oReports As New CalnoRix.Reports.Reports
        oReports.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Change90DaysPassword", "Change90DaysPassword by : " & sbarPanUserID.Text)
        oReports = Nothing
    End Sub

End Class
