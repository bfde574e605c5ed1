' Handles the main form's menu and toolbar commands for imports, reference links, remote support
' and update checks. Reference links are looked up by key through getUsefulLink. Some are shown in
' the docked web panel PnlMessage1, after each UserControl or PaneRight in Panel1 is undocked.
' Others are opened in an external browser process, with a second executable as fallback. The
' support command starts qs.exe, looks for a support client ID in the registry and then in a
' copied log file, and mails the reloaded account's details over SMTP. The update check compares
' version lines from a local ver.dat with a downloaded one, saves the newest versions in
' AppPublicVariables and passes a notice to NotifyCalnorixUpdateMessage.
#Region " Imports "
Imports System.IO 'For File,Directory Classes
Imports System.IO.Path
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text 'For StringBuilder Class
Imports System.Xml 'For XML Classes 
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Reflection.Assembly
Imports Microsoft.VisualBasic.ApplicationServices

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Forms Events "

#Region " Form Closing Event "

#End Region 'End of Form Closing Event

#Region " Open Form Event "

#End Region 'End of Open Form Event
#End Region 'End of Forms Events


#Region " Methods "

    ''' <summary>
    ''' Reports whether a TradeNet message record exists for the given job, CR number, user and
    ''' message type. It builds the message object from these keys and loads it. A JobNumber still
    ''' Nothing after LoadRecord counts as not found.
    ''' </summary>
    Private Function checkJobNumberExist(ByVal strJobNumber As String, ByVal strCRNumber As String, ByVal strUserID As String, ByVal strMessageType As String) As Boolean

        Dim objTradeNetMessage As New TradEPermit.UC.TradeNetMessage(strJobNumber, strCRNumber, strUserID, strMessageType, True)

        objTradeNetMessage.LoadRecord()

        If IsNothing(objTradeNetMessage.JobNumber) Then

            Return False
        Else
            Return True
        End If

    End Function

#End Region 'End of Methods

#Region " Tool Strip Menu Items Events "

    ''' <summary>
    ''' Opens the TradeNet Messages view through Navigate. A failure is always written to the error
    ''' database, and also to the exception event log when the Windows user is in the Administrators
    ''' role. Nothing is shown to the user.
    ''' </summary>
    Private Sub tsmImportMessageExplorer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmImportMessageExplorer.Click

        Try

            Me.Navigate("TradeNet Messages")

        Catch eSql As Exception

            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(eSql)
            End If
            TradEConnectDC.ErrorDatabase.LogException(eSql)
        End Try

    End Sub

    ''' <summary>
    ''' Serves both the import message/declaration item and the import/export function item. The
    ''' integration dialog gets the CR number, user ID and mailbox ID from the status bar panels.
    ''' The messages view is refreshed only when the dialog reports a completed import.
    ''' </summary>
    Private Sub tsmImportMessageDeclaration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmImportMessageDeclaration.Click, tsmItemImportExportFunction.Click

        Dim MyfrmCalnoRixDataIntegration As New frmCalnoRixDataIntegration

        Try

            Dim vrpd As CalnoRix.Reports.Reports

            MyfrmCalnoRixDataIntegration.DisplayCRNumber = sbarPanCRNumber.Text
            MyfrmCalnoRixDataIntegration.DisplayUserID = sbarPanUserID.Text
            MyfrmCalnoRixDataIntegration.DisplayMailboxID = sbarPanMailboxID.Text

            ' The audit entry is written before ShowDialog, so it is recorded even when the user
            ' cancels the dialog.
            vrpd = New CalnoRix.Reports.Reports
            vrpd.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Load Import Message/Declaration Function", "Selected Import Message/Declaration Function by :" & sbarPanUserID.Text)
            vrpd = Nothing

            MyfrmCalnoRixDataIntegration.ShowDialog()

            ' DataImportCompleted is read after ShowDialog returns; the dialog object is still
            ' usable here because Dispose runs only in Finally.
            If MyfrmCalnoRixDataIntegration.DataImportCompleted Then
                Me.Navigate("TradeNet Messages")
            End If

        Catch eSql As Exception

            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(eSql)
            End If
            TradEConnectDC.ErrorDatabase.LogException(eSql)
        Finally

            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' after both success and failure, followed by FlushMemory.
            MyfrmCalnoRixDataIntegration.Dispose()
            Me.FlushMemory()
        End Try

    End Sub


    ''' <summary>
    ''' Shows the link stored under its key inside the form's own web panel. Each UserControl or
    ''' PaneRight in Panel1 is undocked first, so that PnlMessage1, set to Fill, takes the whole
    ''' area. The other in-panel link handlers below use the same undock, fill and navigate order.
    ''' </summary>
    Private Sub tsmItemSelmeNexITC_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemSelmeNexITC.Click

        Me.mstrPanelTitle = "CalnorixITC"

        For Each tmpControl As Control In Me.Panel1.Controls
            If TypeOf tmpControl Is UserControl Or TypeOf tmpControl Is CalnoRix.Windows.Control.Base.PaneRight Then UnDockPanel(tmpControl, tmpControl)
        Next

        PnlMessage1.Dock = DockStyle.Fill

        Dim ITCURL As String

        ITCURL = CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_CalnorixITC")

        ' New Uri needs an absolute address, so an empty or relative registry value throws
        ' UriFormatException here. This handler has no Try, so the exception leaves it.
        PnlMessage1.WebBrowser1.Navigate(New Uri(ITCURL))

    End Sub

    ''' <summary>
    ''' Opens the country and port code link in an external browser rather than the panel. The first
    ''' executable is started with --new-window and the link. If that start throws, for example
    ''' because the executable cannot be found, the link is passed to a second executable. The
    ''' fallback start has no handler of its own, so its failure propagates. mstrPanelTitle is set
    ''' even though the panel does not change.
    ''' </summary>
    Private Sub tsmItemCAProductCountryPortCodeSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemCAProductCountryPortCodeSearch.Click
        Me.mstrPanelTitle = "CAProduct"

        Try
            System.Diagnostics.Process.Start("chrome.exe", "--new-window " + CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_CASCCountryPortCode"))

        Catch ex As Exception
            System.Diagnostics.Process.Start("iexplore.exe", CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_CASCCountryPortCode"))
        End Try

    End Sub

    ''' <summary>
    ''' Same in-panel sequence as the handler above, for the circular link key; mstrPanelTitle is
    ''' set first to name the panel's content.
    ''' </summary>
    Private Sub tsmItemCACircular_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.mstrPanelTitle = "CACircular"

        For Each tmpControl As Control In Me.Panel1.Controls
            If TypeOf tmpControl Is UserControl Or TypeOf tmpControl Is CalnoRix.Windows.Control.Base.PaneRight Then UnDockPanel(tmpControl, tmpControl)
        Next

        PnlMessage1.Dock = DockStyle.Fill

        Dim CACircularURL As String

        CACircularURL = CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_CACircular")

        PnlMessage1.WebBrowser1.Navigate(New Uri(CACircularURL))

    End Sub

    ''' <summary>
    ''' In-panel view of the exchange rate link, following the same undock, fill and navigate order.
    ''' </summary>
    Private Sub tsmItemSingaporeCustomsExchangeRate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemSingaporeCustomsExchangeRate.Click
        Me.mstrPanelTitle = "SGExgRate"

        For Each tmpControl As Control In Me.Panel1.Controls
            If TypeOf tmpControl Is UserControl Or TypeOf tmpControl Is CalnoRix.Windows.Control.Base.PaneRight Then UnDockPanel(tmpControl, tmpControl)
        Next

        PnlMessage1.Dock = DockStyle.Fill

        Dim ExchageRateURL As String

        ExchageRateURL = CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_SGExRate")

        PnlMessage1.WebBrowser1.Navigate(New Uri(ExchageRateURL))
    End Sub

    ''' <summary>
    ''' In-panel view of the customs link, with the same steps.
    ''' </summary>
    Private Sub tsmItemSingaporeCustoms_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemSingaporeCustoms.Click
        Me.mstrPanelTitle = "SGCustoms"

        For Each tmpControl As Control In Me.Panel1.Controls
            If TypeOf tmpControl Is UserControl Or TypeOf tmpControl Is CalnoRix.Windows.Control.Base.PaneRight Then UnDockPanel(tmpControl, tmpControl)
        Next

        PnlMessage1.Dock = DockStyle.Fill

        Dim CustomsURL As String

        CustomsURL = CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_SGCustoms")

        PnlMessage1.WebBrowser1.Navigate(New Uri(CustomsURL))
    End Sub

    ''' <summary>
    ''' In-panel view of the strategic goods link, with the same steps.
    ''' </summary>
    Private Sub tsmItemStrategicGoodsControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemStrategicGoodsControl.Click
        Me.mstrPanelTitle = "StrategicGoods"

        For Each tmpControl As Control In Me.Panel1.Controls
            If TypeOf tmpControl Is UserControl Or TypeOf tmpControl Is CalnoRix.Windows.Control.Base.PaneRight Then UnDockPanel(tmpControl, tmpControl)
        Next

        PnlMessage1.Dock = DockStyle.Fill

        Dim StrategicGoodsURL As String

        StrategicGoodsURL = CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_StrategicGoods")

        PnlMessage1.WebBrowser1.Navigate(New Uri(StrategicGoodsURL))
    End Sub

    ''' <summary>
    ''' External-browser link for vessel arrivals and departures, with the same two-step start and
    ''' fallback.
    ''' </summary>
    Private Sub tsmItemVesselArrivalDepartureFromSingapore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemVesselArrivalDepartureFromSingapore.Click
        Me.mstrPanelTitle = "VesselArivalDepature"

        Try

            System.Diagnostics.Process.Start("chrome.exe", "--new-window " + CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_VesselArivalDepature"))

        Catch ex As Exception
            System.Diagnostics.Process.Start("iexplore.exe", CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_VesselArivalDepature"))
        End Try

    End Sub

    ''' <summary>
    ''' In-panel view of the flights link, with the same undock, fill and navigate steps.
    ''' </summary>
    Private Sub tsmItemFlightsArrivalDeparture_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemFlightsArrivalDeparture.Click
        Me.mstrPanelTitle = "FlightsArrivalDepature"

        For Each tmpControl As Control In Me.Panel1.Controls
            If TypeOf tmpControl Is UserControl Or TypeOf tmpControl Is CalnoRix.Windows.Control.Base.PaneRight Then UnDockPanel(tmpControl, tmpControl)
        Next

        PnlMessage1.Dock = DockStyle.Fill

        Dim FlightArrivalDepatureURL As String

        FlightArrivalDepatureURL = CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_FlightsArrivalDepature")

        PnlMessage1.WebBrowser1.Navigate(New Uri(FlightArrivalDepatureURL))

    End Sub

    ''' <summary>
    ''' Serves both the menu item and the toolbar button; opens the UEN search link externally with
    ''' the same fallback.
    ''' </summary>
    Private Sub tsmItemSearchYourUEN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemSearchYourUEN.Click, tsbUEN.Click
        Me.mstrPanelTitle = "UENSearch"

        Try

            System.Diagnostics.Process.Start("chrome.exe", "--new-window " + CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_UENSearch"))

        Catch ex As Exception
            System.Diagnostics.Process.Start("iexplore.exe", CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_UENSearch"))

        End Try

    End Sub

    ''' <summary>
    ''' Serves the menu item and the toolbar button; opens the trade exchange link externally with
    ''' the same fallback.
    ''' </summary>
    Private Sub tsmItemTradeExchange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemTradeExchange.Click, tsbNTP.Click
        Me.mstrPanelTitle = "TradeExchangeHome"

        Try

            System.Diagnostics.Process.Start("chrome.exe", "--new-window " + CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_TradExchange"))

        Catch ex As Exception
            System.Diagnostics.Process.Start("iexplore.exe", CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_TradExchange"))
        End Try

    End Sub

    ''' <summary>
    ''' Only sets the form-level flag bolfrmBWClosed; its signature fits EventHandler, so it can be
    ''' attached to a close event.
    ''' </summary>
    Private Sub frmBWClose(ByVal sender As Object, ByVal e As System.EventArgs)
        bolfrmBWClosed = True
    End Sub


    ''' <summary>
    ''' Opens the HS code link externally; unlike most link handlers, it leaves mstrPanelTitle
    ''' unchanged.
    ''' </summary>
    Private Sub tsbHSCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbHSCode.Click

        Try
            System.Diagnostics.Process.Start("chrome.exe", "--new-window " + CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_HSCode"))

        Catch ex As Exception
            System.Diagnostics.Process.Start("iexplore.exe", CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_HSCode"))
        End Try

    End Sub

    ''' <summary>
    ''' In-panel view of the certificate of origin link, with the same steps as the other panel
    ''' handlers.
    ''' </summary>
    Private Sub tsmItemCertificateofOrigin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemCertificateofOrigin.Click
        Me.mstrPanelTitle = "CertificateofOrigin"

        For Each tmpControl As Control In Me.Panel1.Controls
            If TypeOf tmpControl Is UserControl Or TypeOf tmpControl Is CalnoRix.Windows.Control.Base.PaneRight Then UnDockPanel(tmpControl, tmpControl)
        Next

        PnlMessage1.Dock = DockStyle.Fill

        Dim CertificateofOriginURL As String

        CertificateofOriginURL = CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_CertificateofOrigin")

        PnlMessage1.WebBrowser1.Navigate(New Uri(CertificateofOriginURL))
    End Sub

    ''' <summary>
    ''' Opens the GST search link externally with the same fallback and, like the HS code button,
    ''' leaves mstrPanelTitle unchanged.
    ''' </summary>
    Private Sub tsbGSTSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbGSTSearch.Click

        Try
            System.Diagnostics.Process.Start("chrome.exe", "--new-window " + CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_GSTSearch"))

        Catch ex As Exception
            System.Diagnostics.Process.Start("iexplore.exe", CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_GSTSearch"))
        End Try

    End Sub

    ''' <summary>
    ''' Starts qs.exe from the application's folder and, when a support client ID can be found,
    ''' mails the support desk. Process.Start throws when the file is missing. That skips the mail
    ''' and shows the error text in a message box, and blnStatus is set only after a successful
    ''' start.
    ''' </summary>
    Private Sub tsmItemInstantLiveSupport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemInstantLiveSupport.Click

        Dim strCustomerID As String
        Dim blnStatus As Boolean = False
        Dim strPath As String
        Dim objProcess As Process

        Try
            strPath = My.Application.Info.DirectoryPath + "\qs.exe"

            objProcess = Process.Start(strPath)
            blnStatus = True

            If blnStatus = True Then

                ' The registry ID is tried first, and the log-derived ID only when it is empty; no
                ' mail is sent when both are empty. The mail itself reads the ID through
                ' GetClientId again, not the log value.
                If Len(GetClientId()) > 0 Then
                    SendEmailToSupport()
                Else
                    If Len(GetLocClientId()) > 0 Then
                        SendEmailToSupport()

                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show("Please check configuration." & ex.Message, "Calnorix - Instant Live Support", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the ClientID value from the named subkey of HKEY_LOCAL_MACHINE, returning an empty
    ''' string when that subkey is absent. The value reaches a String through implicit conversion,
    ''' so a numeric registry value comes back as its digits.
    ''' </summary>
    Private Function GetClientId() As String
        Dim keyother As Microsoft.Win32.RegistryKey
        Dim strID As String

        strID = ""

        keyother = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\TeamViewer3")
        If Not keyother Is Nothing Then
            strID = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\TeamViewer3").GetValue("ClientID")
        End If
        Return strID

    End Function


    ''' <summary>
    ''' Returns the text found in the first log line that holds the identify command. It returns
    ''' an empty string when no such line exists or when there is no log.
    ''' </summary>
    Private Function GetLocClientId() As String
        Dim strline As String
        Dim strclient As String
        Dim strtemp As String
        Dim strFileName As String
        Dim bolFlag As Boolean
        Dim dirSystem As String

        ' getSystemDirectory is joined directly to tmp.txt, so it must end with a path separator
        ' for the copy to land inside that folder.
        dirSystem = CalnoRix.Utilities.CalnoRixRegReader.getSystemDirectory
        bolFlag = False
        strtemp = ""
        ' The log is looked for under the user's roaming APPDATA folder. When it does not exist,
        ' the function returns the empty strtemp without touching tmp.txt.
        strclient = System.Environment.GetEnvironmentVariable("APPDATA") + "\TeamViewer\TeamViewer3_Logfile.log"
        strFileName = dirSystem + "tmp.txt"

        ' The log is read through a copy, tmp.txt in the system folder, made afresh on each call.
        If System.IO.File.Exists(strclient) = True Then
            System.IO.File.Copy(strclient, strFileName, True)
            Using sr As StreamReader = File.OpenText(strFileName)
                While Not sr.EndOfStream
                    strline = sr.ReadLine()
                    If (strline.Contains("CT.Receive.CMD_IDENTIFY From=0 To=")) Then
                        ' The string "To" is taken as the characters T and o, so LastIndexOfAny
                        ' finds the last of either anywhere in the line. Mid counts from 1 while
                        ' that index counts from 0, so the 13 characters start one before the
                        ' found character. A last match at index 40 gives characters 39 to 51, and
                        ' Remove then drops the first three of them.
                        strtemp = Mid(strline, strline.LastIndexOfAny("To"), 13)
                        strtemp = strtemp.Remove(0, 3)
                        strtemp = strtemp.Trim()
                        ' Every letter L in the remaining text is removed, not just a leading one;
                        ' text without an L is returned as it stands after trimming.
                        If (strtemp.Contains("L")) = True Then
                            strtemp = strtemp.Replace("L", "")
                            strtemp = strtemp.Trim()
                        Else
                            Exit While
                        End If
                        Exit While
                    End If
                End While
            End Using
        End If

        Return strtemp

    End Function


    ''' <summary>
    ''' Does nothing when no account is loaded. The account is reloaded by user ID so the e-mail
    ''' carries the current record. Every failure is swallowed, and the confirmation box appears
    ''' only after Send succeeds. Technical Support's error report goes the same way under its own
    ''' subject, its text after the account's details.
    ''' </summary>
    Private Sub SendEmailToSupport(Optional ByVal strSubject As String = "TradEConnect Live Support Started", Optional ByVal strReport As String = "")
        Dim message As New System.Net.Mail.MailMessage
        Dim CompanyName As String
        Dim strCRNumber As String
        Dim strEmptyenter As String = ""
        Dim strBody As String
        Dim strTelephoneNumber As String
        Dim strMailboxID As String
        Dim strSub As String
        Dim strUserID As String
        Dim strCompany_Name As String
        Dim objComp As TradEConnectUC.Configurations

        Try

            ' Reloading replaces the form's mobjAccount with a new instance, so other code that
            ' reads the field afterwards sees the reloaded record.
            If Not mobjAccount Is Nothing Then
                'UPDATE Account Data  
                mobjAccount = New TradEConnectUC.Account(mobjAccount.UserID)

                'Load Account Data  
                mobjAccount.LoadRecord()

                strCRNumber = mobjAccount.CRNumber.ToString
                ' The three name parts are joined with no separator. This joined value fills the
                ' mail's User Name field, while Company Name comes from the configuration record.
                strCompany_Name = mobjAccount.Name1.ToString & mobjAccount.Name2.ToString & mobjAccount.Name3.ToString
                strUserID = mobjAccount.UserID.ToString
                strMailboxID = mobjAccount.MailboxID.ToString()
                strTelephoneNumber = mobjAccount.TelephoneNumber.ToString()
                objComp = Nothing


                ' objComp is set to Nothing just above, so this branch is taken on every call that
                ' has an account.
                If objComp Is Nothing Then

                    objComp = New TradEConnectUC.Configurations(True)

                    ' The company name is built from the first entry of the configuration set,
                    ' with its two name parts joined directly.
                    CompanyName = objComp(0).CompanyName1 & objComp(0).CompanyName2
                    strSub = "Please need Support for this Company..... "

                    With message
                        .IsBodyHtml = False
                        .To.Add("helpdesk@vendor.example")
                        .From = New System.Net.Mail.MailAddress("customer@vendor.example")
                        .Subject = strSubject & " Customer ID : " & GetClientId().ToString
                        ' {0} puts a line break after each field, and strEmptyenter is empty, so
                        ' nothing follows the dash lines. With strSub S and CR number 123, the
                        ' body starts 'Sub : S', a line break, ' ---------- ', a line break, '
                        ' CRNumber : 123'.
                        strBody = String.Format("Sub : {1}{0} ---------- {2}{0} CRNumber : {3}{0} Company Name : {4}{0} User Name : {5}{0} User ID : {6}{0} MailBox ID : {7}{0} TelephoneNumber : {8}{0} ------------{9}{0} Live Support Customer ID : {10}{0}", ControlChars.NewLine, strSub, strEmptyenter, strCRNumber, CompanyName, strCompany_Name, strUserID, strMailboxID, strTelephoneNumber, strEmptyenter, GetClientId().ToString())
                        ' An error report, when given, is appended straight after the final line
                        ' break of the account details.
                        .Body = strBody & strReport

                    End With

                    ' Server and port are both read as registry links. CInt throws on a
                    ' non-numeric port, and the outer Catch then ends the call silently.
                    Dim objMail As New System.Net.Mail.SmtpClient(CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_SMTP_Server"), CInt(CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_SMTP_Port")))

                    objMail.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network
                    Try
                        objMail.Send(message)
                    Catch ex As Exception
                        Return

                    End Try
                    ' DefaultDesktopOnly shows the box on the active desktop without this form as
                    ' its owner.
                    MessageBox.Show("Our Technical Support Team will contact you soon...Please Wait....", "Calnorix - Live Support", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

                End If 'If objComp Is Nothing Then

            End If 'If Not mobjAccount Is Nothing Then

        Catch ex As Exception
            Return
        End Try


    End Sub

    ''' <summary>
    ''' Sends the matching stop notice, with the same reload, field layout, SMTP settings and silent
    ''' failure as SendEmailToSupport. It differs in its fixed subject, no appended report and no
    ''' confirmation box.
    ''' </summary>
    Private Sub SendEmailToCancelSupport()
        Dim message As New System.Net.Mail.MailMessage
        Dim CompanyName As String
        Dim strCRNumber As String
        Dim strEmptyenter As String = ""
        Dim strBody As String
        Dim strTelephoneNumber As String
        Dim strMailboxID As String
        Dim strSub As String
        Dim strUserID As String
        Dim strCompany_Name As String
        Dim objComp As TradEConnectUC.Configurations

        Try

            If Not mobjAccount Is Nothing Then
                'UPDATE Account Data  
                mobjAccount = New TradEConnectUC.Account(mobjAccount.UserID)

                'Load Account Data  
                mobjAccount.LoadRecord()

                strCRNumber = mobjAccount.CRNumber.ToString
                strCompany_Name = mobjAccount.Name1.ToString & mobjAccount.Name2.ToString & mobjAccount.Name3.ToString
                strUserID = mobjAccount.UserID.ToString
                strMailboxID = mobjAccount.MailboxID.ToString()
                strTelephoneNumber = mobjAccount.TelephoneNumber.ToString()
                objComp = Nothing


                If objComp Is Nothing Then

                    objComp = New TradEConnectUC.Configurations(True)

                    CompanyName = objComp(0).CompanyName1 & objComp(0).CompanyName2
                    strSub = "Cutomer has stop the Support for this Company...."

                    With message
                        .IsBodyHtml = False
                        .To.Add("helpdesk@vendor.example")
                        .From = New System.Net.Mail.MailAddress("customer@vendor.example")
                        .Subject = "TradEConnect Live Support Stoped Customer ID : " & GetClientId().ToString
                        strBody = String.Format("Sub : {1}{0} ---------- {2}{0} CRNumber : {3}{0} Company Name : {4}{0} User Name : {5}{0} User ID : {6}{0} MailBox ID : {7}{0} TelephoneNumber : {8}{0} ------------{9}{0} Live Support Customer ID : {10}{0}", ControlChars.NewLine, strSub, strEmptyenter, strCRNumber, CompanyName, strCompany_Name, strUserID, strMailboxID, strTelephoneNumber, strEmptyenter, GetClientId().ToString())
                        .Body = strBody

                    End With

                    Dim objMail As New System.Net.Mail.SmtpClient(CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_SMTP_Server"), CInt(CalnoRix.Utilities.CalnoRixRegReader.getUsefulLink("TradEConnect_SMTP_Port")))

                    objMail.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network
                    Try
                        objMail.Send(message)
                    Catch ex As Exception
                        Return

                    End Try

                End If 'If objComp Is Nothing Then

            End If 'If Not mobjAccount Is Nothing Then

        Catch ex As Exception
            Return
        End Try


    End Sub

    ''' <summary>
    ''' Shows the wait cursor and runs the update check, whose result is not used here. The cursor
    ''' is restored by the check's Finally, and also by this Catch if the call itself throws, after
    ''' which the error is logged as in the other handlers.
    ''' </summary>
    Private Sub tsmItemTradeNetLiveUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmItemTradeNetLiveUpdate.Click
        Try

            Me.Cursor = Cursors.WaitCursor


            _CheckforUpdates()

        Catch eSql As Exception
            Me.Cursor = Cursors.Default

            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                CalnoRix.Utilities.CalnoRixExceptionEvent.Log(eSql)
            End If
            TradEConnectDC.ErrorDatabase.LogException(eSql)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when a newer application or customs version was found and a notice was
    ''' passed to NotifyCalnorixUpdateMessage. Otherwise the notice is cleared with an empty string
    ''' and False is returned. Any exception while reading or downloading is treated as no update.
    ''' </summary>
    Private Function _CheckforUpdates() As Boolean
        Try
            Dim CurrentCustomVersion As String
            Dim CurrentAppVersion As String
            Dim NewestCustomVersion As String
            Dim NewestAppVersion As String
            Dim strUpdateInformation As String = String.Empty
            Dim strAppDataPath As String
            Dim actual As StreamReader


            Try


                ' The version holders are Strings, so these assignments store the text 0, which is
                ' also what a missing local ver.dat leaves for comparison.
                CurrentAppVersion = 0
                CurrentCustomVersion = 0
                NewestCustomVersion = 0
                NewestAppVersion = 0

                If File.Exists((CalnoRix.Utilities.CalnoRixRegReader.getSystemDirectory) & "ver.dat") Then

                    Using sr As StreamReader = File.OpenText((CalnoRix.Utilities.CalnoRixRegReader.getSystemDirectory) & "ver.dat")
                        Dim s As String
                        Dim strArr() As String
                        While Not sr.EndOfStream
                            s = sr.ReadLine
                            ' Each line is split on spaces and the first token's length is cut
                            ' from the front, so 'TradeNet 5.2' gives 5.2 and 'Customs 1.07' gives
                            ' 1.07. A line that starts with a space has an empty first token, so
                            ' the whole trimmed line is kept. A line holding both words counts as
                            ' the application version, and a later matching line overrides an
                            ' earlier one.
                            strArr = s.Split(" ")
                            If s.Contains("TradeNet") = True Then
                                CurrentAppVersion = Microsoft.VisualBasic.Trim(s.Substring(strArr(0).Length))
                            ElseIf s.Contains("Customs") = True Then
                                CurrentCustomVersion = Microsoft.VisualBasic.Trim(s.Substring(strArr(0).Length))

                            End If
                        End While
                    End Using

                Else
                    CurrentAppVersion = 0
                    CurrentCustomVersion = 0
                End If

                ' The remote ver.dat is fetched synchronously over HTTP on the calling thread, so
                ' the form waits until the response arrives or the request fails; a failure goes
                ' to the Catch below.
                actual = New StreamReader(System.Net.WebRequest.Create("http://www.vendor.example/tradenet/update/ver.dat").GetResponse.GetResponseStream)

                While actual.Peek <> -1
                    Dim s1 As String
                    Dim strArr1() As String
                    s1 = actual.ReadLine
                    ' Remote lines are parsed the same way as the local file, including which word
                    ' wins and which later line overrides.
                    strArr1 = s1.Split(" ")
                    If s1.Contains("TradeNet") = True Then
                        NewestAppVersion = Microsoft.VisualBasic.Trim(s1.Substring(strArr1(0).Length))
                    ElseIf s1.Contains("Customs") = True Then
                        NewestCustomVersion = Microsoft.VisualBasic.Trim(s1.Substring(strArr1(0).Length))


                    End If
                End While
                actual.Close()
                actual = Nothing

                ' The newest versions are stored for the rest of the application before the
                ' comparison, so they are set even when no update is found.
                AppPublicVariables.pstrNewCustomUpdateVersion = NewestCustomVersion
                AppPublicVariables.pstrNewAppUpdateVersion = NewestAppVersion

                ' The versions are compared part by part as numbers. The combined branch must stay
                ' first, or the two single-update branches below would hide it.
                If IsNewerVersion(CurrentAppVersion, NewestAppVersion) And IsNewerVersion(CurrentCustomVersion, NewestCustomVersion) Then
                    ' The customs part of the notice names the current year from Date.Now, not a
                    ' year read from ver.dat.
                    strUpdateInformation = "# New Updates is available now." _
                         & ControlChars.NewLine & " - " & "with New improvements..." & ControlChars.NewLine & ControlChars.NewLine _
                         & " # Updates from Customs Circular " & Date.Now.Year & "." _
                         & ControlChars.NewLine & " - " & "Recommended Updates"

                ElseIf IsNewerVersion(CurrentAppVersion, NewestAppVersion) Then
                    strUpdateInformation = "# New Updates is available now." _
                     & ControlChars.NewLine & " - " & "with New improvements..." & ControlChars.NewLine & ControlChars.NewLine _
                     & "To know more visit http://www.vendor.example"

                ElseIf IsNewerVersion(CurrentCustomVersion, NewestCustomVersion) Then
                    strUpdateInformation = "# New Updates from Customs Circular " & Date.Now.Year & "." _
                   & ControlChars.NewLine & " - " & "Recommended Updates" & ControlChars.NewLine & ControlChars.NewLine _
                  & "To know more visit http://www.vendor.example"
                Else
                    'it s updated already 
                    Me.NotifyCalnorixUpdateMessage("")

                    Return False
                End If

                ' Each of the three update branches sets a non-empty notice, so reaching here
                ' shows the trimmed notice and returns True.
                If Not String.IsNullOrEmpty(strUpdateInformation) Then
                    Me.NotifyCalnorixUpdateMessage(strUpdateInformation.Trim)
                    Return True

                End If

            Catch ex As Exception

                ' On any failure the notice is cleared rather than left showing an earlier
                ' message.
                Me.NotifyCalnorixUpdateMessage("")
                Return False
            End Try


        Finally
            ' The outer Finally restores the cursor on every return path, including the early
            ' False returns.
            Me.Cursor = Cursors.Default
        End Try

    End Function


#End Region 'End of Tool Strip Menu Items Events

End Class
