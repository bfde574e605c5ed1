#Region "Importing Namespace"


Imports CalnoRix.Utilities
Imports CalnoRix.Utilities.CalnoRixRegReader
Imports CalnoRix.Windows.Control.Base

Imports System.Xml
Imports System.IO
Imports System.Net

Imports Microsoft.Win32
Imports System.ComponentModel

#End Region


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "Declare Variables"

    ''<<Variable for Calnorix Announcement>>
    '' Control the Notifier to show only Once.

    '' To Prevent Timer Tick Event run twice even though flag is
    '' already set to False.

#End Region


    ''' <summary>
    ''' Compares the versions recorded in the local ver.dat with those in the remote ver.dat. When
    ''' either remote version is newer according to IsNewerVersion, it runs LiveUpdate.exe straight
    ''' away, with no prompt, and then refreshes ver.dat. It returns False when nothing is newer.
    ''' Every exception is swallowed by the outer Catch, and the cursor is reset in Finally.
    ''' </summary>
    Private Function PerformCheckAndForceUpdates() As Boolean
        Try
            ' The Integer 0 converts to the string "0", so a version that is never found in a file
            ' still reaches IsNewerVersion as "0" rather than as Nothing.
            Dim strVerTradeNet As String = 0
            Dim strVerWebTradeNet As String = 0
            '' 4.1.3.1
            Dim strVerCustoms As String = 0
            Dim strVerWebCustoms As String = 0
            '' End 4.1.3.1
            If File.Exists(CalnoRixRegReader.getSystemDirectory & "ver.dat") Then
                Using sr As StreamReader = File.OpenText(CalnoRixRegReader.getSystemDirectory & "ver.dat")
                    Do While Not sr.EndOfStream
                        Dim mystring As String = sr.ReadLine
                        'Tokenize
                        Dim tokens As String() = mystring.Split(" ")
                        If mystring.Contains("TradeNet") Then
                            strVerTradeNet = Trim(mystring.Substring(tokens(0).Length))
                        ElseIf mystring.Contains("Customs") Then
                            strVerCustoms = Trim(mystring.Substring(tokens(0).Length))
                        End If
                    Loop
                End Using
            Else
                ' With no local ver.dat, both local versions stay "0", so any remote version that
                ' IsNewerVersion ranks above "0" counts as an update.
                strVerTradeNet = 0
                strVerCustoms = 0
            End If

            Dim sr2 As StreamReader
            ' The remote file is read directly from the response stream, in the same line format
            ' as the local one. If the request fails, the exception jumps to the outer Catch, so
            ' the method ends silently without comparing anything.
            sr2 = New StreamReader(WebRequest.Create("http://www.vendor.example/tradenet/update/ver.dat").GetResponse.GetResponseStream)

            ' Peek returns -1 at the end of the stream, so this loop reads every line, including a
            ' last line that has no line break.
            Do While sr2.Peek <> -1
                Dim mystring As String = sr2.ReadLine
                Dim tokens As String() = mystring.Split(" ")
                If mystring.Contains("TradeNet") Then
                    strVerWebTradeNet = Trim(mystring.Substring(tokens(0).Length))
                ElseIf mystring.Contains("Customs") Then
                    strVerWebCustoms = Trim(mystring.Substring(tokens(0).Length))
                End If

            Loop
            sr2.Close()
            sr2 = Nothing

            Dim strNewUpdate As String = String.Empty
            '' 4.1.3.1
            pstrNewCustomUpdateVersion = strVerWebCustoms
            ' These form-level fields are set before any comparison, so they hold the latest
            ' remote versions even when no update follows. The TradeNet value is the argument
            ' later passed to LiveUpdate.exe.
            pstrNewAppUpdateVersion = strVerWebTradeNet
            ' And does not short-circuit, so both comparisons always run. The branch where both
            ' versions are newer must come first, or the single-version branches below would catch
            ' that case and pick the shorter message.
            If IsNewerVersion(strVerTradeNet, strVerWebTradeNet) And IsNewerVersion(strVerCustoms, strVerWebCustoms) Then
                strNewUpdate = "# New Updates is available now." & vbCrLf & " - with New improvements..." & vbCrLf & vbCrLf & " # Updates from Customs Circular " & System.DateTime.Now.Year & "." & vbCrLf & " - Recommended Updates"
            ElseIf IsNewerVersion(strVerTradeNet, strVerWebTradeNet) Then
                strNewUpdate = "# New Updates is available now." & vbCrLf & " - with New improvements..." & vbCrLf & vbCrLf & "To know more visit http://www.vendor.example"
            ElseIf IsNewerVersion(strVerCustoms, strVerWebCustoms) Then
                strNewUpdate = "# New Updates from Customs Circular " & System.DateTime.Now.Year & "." & vbCrLf & " - Recommended Updates" & vbCrLf & vbCrLf & "To know more visit http://www.vendor.example"
            Else
                ' Only this path returns False explicitly; the message text is built solely to
                ' mark that some update exists.
                Return False
            End If
            '' End 4.1.3.1
            If Not String.IsNullOrEmpty(strNewUpdate) Then
                '' 4.1.3.1
                System.Diagnostics.Process.Start(CalnoRixRegReader.getSystemDirectory & "LiveUpdate.exe", QuotedArgument(pstrNewAppUpdateVersion)).WaitForExit()
                '' End 4.1.3.1
                '' To Update ver.dat
                '' *Delete ver_old.dat
                '' *Rename ver.dat to ver_old.dat
                '' *Download ver.dat
                If IO.File.Exists(CalnoRixRegReader.getSystemDirectory & "ver.dat") Then
                    ' The current ver.dat becomes ver_old.dat before the fresh copy is downloaded.
                    ' File.Delete does not throw when ver_old.dat is absent, and deleting it first
                    ' stops File.Move from failing on an existing target.
                    IO.File.Delete(CalnoRixRegReader.getSystemDirectory & "ver_old.dat")
                    IO.File.Move(CalnoRixRegReader.getSystemDirectory & "ver.dat", CalnoRixRegReader.getSystemDirectory & "ver_old.dat")
                End If
                ' A failed download is ignored, which can leave no ver.dat at all. The next check
                ' then treats both local versions as "0".
                Try
                    Dim objWebClient As New WebClient
                    objWebClient.DownloadFile("http://www.vendor.example/tradenet/update/ver.dat", CalnoRixRegReader.getSystemDirectory & "ver.dat")
                    objWebClient = Nothing
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        Finally
            ' Runs on every exit, including the early Return False and swallowed exceptions.
            Me.Cursor = Cursors.Default
        End Try
    End Function

    Private Sub tmr_TradEConnectMaintenance_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmr_TradEConnectMaintenance.Tick
        ' The timer is checked often, but the update check runs at most once per 60 minutes,
        ' measured from TradEConnectAnnouncementStartTime. The timer is stopped while the check
        ' runs synchronously on the UI thread and restarted afterwards.
        If (Now - TradEConnectAnnouncementStartTime).TotalMinutes >= 60 Then
            tmr_TradEConnectMaintenance.Stop()
            ' This start time is shared with TradEConnectTimer_Tick, so resetting it here also
            ' restarts that handler's 2-minute window.
            TradEConnectAnnouncementStartTime = Now
            PerformLiveUpdates()
            tmr_TradEConnectMaintenance.Start()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same version comparison as PerformCheckAndForceUpdates. The difference is that it
    ''' downloads the remote list to ver_new.dat and leaves ver.dat untouched. Instead of installing
    ''' anything, it shows the update notifier and returns True. ver.dat is replaced only after the
    ''' user accepts in Notifier_TextClick. Exceptions are swallowed and give the default False.
    ''' </summary>
    Private Function PerformLiveUpdates() As Boolean
        Try
            Dim strVerTradeNet As String = 0
            Dim strVerWebTradeNet As String = 0
            '' 4.1.3.1
            Dim strVerCustoms As String = 0
            Dim strVerWebCustoms As String = 0
            '' End 4.1.3.1
            If File.Exists(CalnoRixRegReader.getSystemDirectory & "ver.dat") Then
                Using sr As StreamReader = File.OpenText(CalnoRixRegReader.getSystemDirectory & "ver.dat")
                    Do While Not sr.EndOfStream
                        Dim mystring As String = sr.ReadLine
                        'Tokenize
                        Dim tokens As String() = mystring.Split(" ")
                        If mystring.Contains("TradeNet") Then
                            strVerTradeNet = Trim(mystring.Substring(tokens(0).Length))
                        ElseIf mystring.Contains("Customs") Then
                            strVerCustoms = Trim(mystring.Substring(tokens(0).Length))
                        End If

                    Loop
                End Using
            Else
                strVerTradeNet = 0
                strVerCustoms = 0
            End If
            '' 4.1.3.1
            Try
                Dim objWebClient As New WebClient
                ' A download failure is ignored here. The read below then uses whatever
                ' ver_new.dat is on disk, and if there is none, OpenText throws to the outer
                ' Catch.
                objWebClient.DownloadFile("http://www.vendor.example/tradenet/update/ver.dat", CalnoRixRegReader.getSystemDirectory & "ver_new.dat")
                objWebClient = Nothing
            Catch ex As Exception
            End Try

            ' Parses ver_new.dat with the same "first token, then the rest trimmed" rule as the
            ' local file.
            Using sr As StreamReader = File.OpenText(CalnoRixRegReader.getSystemDirectory & "ver_new.dat")
                Do While Not sr.EndOfStream
                    Dim mystring As String = sr.ReadLine
                    Dim tokens As String() = mystring.Split(" ")
                    If mystring.Contains("TradeNet") Then
                        strVerWebTradeNet = Trim(mystring.Substring(tokens(0).Length))
                    ElseIf mystring.Contains("Customs") Then
                        strVerWebCustoms = Trim(mystring.Substring(tokens(0).Length))
                    End If
                Loop
            End Using
            '' End 4.1.3.1

            Dim strNewUpdate As String = String.Empty
            '' 4.1.3.1
            pstrNewCustomUpdateVersion = strVerWebCustoms
            pstrNewAppUpdateVersion = strVerWebTradeNet
            ' Picks the message in the same order as PerformCheckAndForceUpdates: both versions
            ' newer first, then TradeNet only, then Customs only.
            If IsNewerVersion(strVerTradeNet, strVerWebTradeNet) And IsNewerVersion(strVerCustoms, strVerWebCustoms) Then
                strNewUpdate = "# New Updates is available now." & vbCrLf & " - with New improvements..." & vbCrLf & vbCrLf & " # Updates from Customs Circular " & System.DateTime.Now.Year & "." & vbCrLf & " - Recommended Updates"
            ElseIf IsNewerVersion(strVerTradeNet, strVerWebTradeNet) Then
                strNewUpdate = "# New Updates is available now." & vbCrLf & " - with New improvements..." & vbCrLf & vbCrLf & "To know more visit http://www.vendor.example"
            ElseIf IsNewerVersion(strVerCustoms, strVerWebCustoms) Then
                strNewUpdate = "# New Updates from Customs Circular " & System.DateTime.Now.Year & "." & vbCrLf & " - Recommended Updates" & vbCrLf & vbCrLf & "To know more visit http://www.vendor.example"
            Else
                Return False
            End If
            '' End 4.1.3.1
            If Not String.IsNullOrEmpty(strNewUpdate) Then
                ' The message is never empty at this point, so NotifyCalnorixUpdateMessage always
                ' shows the clickable "Update Now" form.
                NotifyCalnorixUpdateMessage(strNewUpdate.Trim)
                Return True
            End If

        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Acts as a one-shot: once 2 minutes have passed since TradEConnectAnnouncementStartTime, it
    ''' disables itself, and nothing in this handler turns it back on.
    ''' </summary>
    Private Sub TradEConnectTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TradEConnectTimer.Tick
        ''Cancel CalnorixAnnouncement After 2 Minutes
        If (Now - TradEConnectAnnouncementStartTime).TotalMinutes >= 2 Then
            TradEConnectTimer.Enabled = False
            ' The three flags are set by NotifierShowWindow the first time each notice kind is
            ' shown. Once all three are set, there is nothing left to announce, so the worker is
            ' cancelled and released.
            If mbolShowSystemDown And mbolShowSystemUp And mbolShowSystemAnouncement Then
                bwNotiferWorker.CancelAsync()
                bwNotiferWorker.Dispose()
                bwNotiferWorker = Nothing
            Else
                ' RunWorkerAsync throws if the worker is already running, so a fetch is only
                ' started when it is idle.
                If bwNotiferWorker.IsBusy <> True Then
                    bwNotiferWorker.RunWorkerAsync()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs on a background thread and only fills mstrCalnorixAnnouncementMessage with the raw
    ''' announcement XML. The completed handler reads that shared field on the form's thread.
    ''' </summary>
    Private Sub bwNotiferWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwNotiferWorker.DoWork
        mstrCalnorixAnnouncementMessage = String.Empty
        Try
            Dim strlink As String = "http://www.vendor.example/tradenet/ann.xml.php"
            Dim myRequest As HttpWebRequest = HttpWebRequest.Create(strlink)
            ' The timeout is 3000 ms, so a slow server ends the fetch through the Catch with an
            ' empty message rather than holding the worker.
            myRequest.Timeout = 3000
            Dim myResponse As HttpWebResponse = myRequest.GetResponse()
            Dim myReader As StreamReader = New StreamReader(myResponse.GetResponseStream())

            ' HaveResponse is True once GetResponse has returned, so the whole body is read here.
            If myRequest.HaveResponse Then 'Get Page from WebSite
                mstrCalnorixAnnouncementMessage = myReader.ReadToEnd()
            End If

            myReader.Close()
            myResponse.Close()
            myRequest = Nothing

        Catch ex As Exception
            ' Any failure (timeout, HTTP error, read error) leaves the message empty, so the
            ' completed handler shows nothing.
            mstrCalnorixAnnouncementMessage = String.Empty
        End Try

    End Sub


    ''' <summary>
    ''' An empty message means the fetch failed, so no parsing is attempted. The field is cleared
    ''' afterwards so a stale announcement is never shown twice from the same fetch.
    ''' </summary>
    Private Sub bwNotiferWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwNotiferWorker.RunWorkerCompleted
        If Len(mstrCalnorixAnnouncementMessage) > 0 Then
            NotifierShowWindow(mstrCalnorixAnnouncementMessage)
        End If
        mstrCalnorixAnnouncementMessage = String.Empty
    End Sub

    ''' <summary>
    ''' An empty message switches the notifier to a non-clickable "no new updates" text with no
    ''' link. Otherwise the text is clickable and shows "Update Now", which leads into
    ''' Notifier_TextClick.
    ''' </summary>
    Private Sub NotifyCalnorixUpdateMessage(ByVal strMessage As String)
        Dim bolCanUpdate As Boolean = True
        Dim strLinkMessage As String = "Update Now"
        If Len(strMessage) = 0 Then
            strMessage = "# No new updates availale now."
            strLinkMessage = ""
            bolCanUpdate = False
        End If
        With UpdateNotifier
            .CloseButtonClickEnabled = True
            .TitleClickEnabled = False
            .TopMost = True
            If bolCanUpdate Then
                .TextClickEnabled = True
                .DrawTextFocusRect = True
            Else
                .TextClickEnabled = False
                .DrawTextFocusRect = False
            End If
            .KeepVisibleOnMouseOver = True
            .ReShowOnMouseOver = True

            ' Integer.Parse of these literals just yields 500, 60000 and 500; they are passed
            ' straight to ShowUpdate.
            .ShowUpdate("Update", strMessage, strLinkMessage, Integer.Parse("500"), Integer.Parse("60000"), Integer.Parse("500"))
        End With
    End Sub

    ''' <summary>
    ''' One handler serves all three notifiers, but only UpdateNotifier's text click does anything.
    ''' Text clicks are disabled on the announcement and system-down setups anyway.
    ''' </summary>
    Private Sub Notifier_TextClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateNotifier.TextClick, CommunicationMHXNotifier.TextClick, AnnouncementNotifier.TextClick
        Dim objNotifier As TaskBarNotifier = sender
        If objNotifier.Equals(UpdateNotifier) Then
            Dim rslt As DialogResult = MessageBox.Show("The system will exit to take effect for Updates." & vbCrLf & "Please save your work before you continue update or click cancel to skip update.", "TradEConnect - Live Update", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
            ' On OK it runs LiveUpdate.exe with the quoted new TradeNet version. WaitForExit
            ' blocks the UI thread until the updater finishes, and only then is ver.dat rotated.
            If rslt = Windows.Forms.DialogResult.OK Then
                '' 4.1.3.1
                System.Diagnostics.Process.Start(CalnoRixRegReader.getSystemDirectory & "LiveUpdate.exe", QuotedArgument(pstrNewAppUpdateVersion)).WaitForExit()
                '' End 4.1.3.1
                '' To Update ver.dat
                '' *Delete ver_old.dat
                '' *Rename ver.dat to ver_old.dat
                '' *Download ver.dat
                If IO.File.Exists(CalnoRixRegReader.getSystemDirectory & "ver.dat") Then
                    ' Same rotation as in PerformCheckAndForceUpdates: the old backup is deleted
                    ' so the move can succeed, and then a fresh ver.dat is downloaded.
                    IO.File.Delete(CalnoRixRegReader.getSystemDirectory & "ver_old.dat")
                    IO.File.Move(CalnoRixRegReader.getSystemDirectory & "ver.dat", CalnoRixRegReader.getSystemDirectory & "ver_old.dat")
                End If
                Try
                    Dim objWebClient As New WebClient
                    objWebClient.DownloadFile("http://www.vendor.example/tradenet/update/ver.dat", CalnoRixRegReader.getSystemDirectory & "ver.dat")
                    objWebClient = Nothing
                Catch ex As Exception
                End Try
                ' Once the update has been accepted, the hourly check is switched off. Cancelling
                ' re-enables it so the offer comes back later.
                tmr_TradEConnectMaintenance.Enabled = False
            Else
                tmr_TradEConnectMaintenance.Enabled = True
                Return
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closing the update notifier re-enables the hourly check. Closing the other two notifiers
    ''' changes nothing.
    ''' </summary>
    Private Sub Notifier_CloseButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateNotifier.CloseButtonClick, CommunicationMHXNotifier.CloseButtonClick, AnnouncementNotifier.CloseButtonClick
        Dim objNotifier As TaskBarNotifier = sender
        If objNotifier.Equals(UpdateNotifier) Then
            tmr_TradEConnectMaintenance.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Parses the announcement XML and suppresses a message already stored for this user. It then
    ''' shows at most one notice per status kind for the session. mbolLoaded is False during
    ''' processing and becomes True only when the method runs to the end, so an exception or the
    ''' duplicate early exit leaves it False.
    ''' </summary>
    Private Sub NotifierShowWindow(ByVal strMsg As String)

        Try
            mbolLoaded = False
            Dim strTradEConnectAnnouncement As String = ""
            Dim strAnnouncementMessage As String = ""
            Dim istrStatus As Integer = 0
            Dim bolShowAnnouncemet As Boolean = False
            Dim strAnnouncementCheck As String

            ' Prepare XML Format
            Dim oXmlDocument As New System.Xml.XmlDocument
            Dim xmlNodeListParent As XmlNodeList
            Dim xmlNodeListChilds As XmlNodeList
            Dim xmlChilds As XmlNodeList
            Dim xmlNodeParent As XmlNode
            Dim xmlNodeChild As XmlNode
            Dim istrNodeName As String

            ' With no resolver, LoadXml cannot fetch external DTDs or entities named in the
            ' downloaded XML.
            oXmlDocument.XmlResolver = Nothing
            oXmlDocument.LoadXml(strMsg)
            ' Every "A" element is scanned, and its "C" and "D" children give the status and the
            ' text. If several "A" elements exist, the last values found win. Text nodes are
            ' skipped by name.
            xmlNodeListParent = oXmlDocument.GetElementsByTagName("A") ' parent node name
            For Each xmlNodeParent In xmlNodeListParent
                xmlNodeListChilds = xmlNodeParent.ChildNodes   'Childs Nodes
                For Each xmlNodeChild In xmlNodeListChilds   'For Each ChildNodes 
                    xmlChilds = xmlNodeChild.ChildNodes     'Get Child
                    istrNodeName = xmlNodeChild.Name
                    If Not istrNodeName = "#text" Then
                        Select Case istrNodeName
                            Case "C" ' Status Value
                                ' The trimmed text is converted implicitly to Integer. A
                                ' non-numeric status throws, and the Catch below then ends the
                                ' method without showing anything.
                                istrStatus = xmlNodeChild.InnerText.Trim
                            Case "D" 'Describes
                                strAnnouncementMessage = xmlNodeChild.InnerText.Trim
                        End Select
                    End If
                Next
            Next
            oXmlDocument = Nothing

            strAnnouncementCheck = String.Empty
            If File.Exists(CalnoRixRegReader.getDatabaseDirectory & pstrUserID & "-ann.dat") Then
                Dim myreader As StreamReader
                myreader = New StreamReader(CalnoRixRegReader.getDatabaseDirectory & pstrUserID & "-ann.dat")
                ' StreamWriter.WriteLine adds a line break when saving, so it is stripped here for
                ' the comparison. For example, a saved "Maintenance tonight" plus CR/LF is read
                ' back as "Maintenance tonight" and equals the new message.
                strAnnouncementCheck = myreader.ReadToEnd.TrimEnd(ControlChars.Cr, ControlChars.Lf)
                myreader.Close()
                myreader = Nothing
            End If
            ' The previous text was captured above before this overwrite, so the comparison below
            ' still sees the old value. An empty new message leaves the stored one in place.
            If Len(Trim(strAnnouncementMessage)) <> 0 Then
                If File.Exists(CalnoRixRegReader.getDatabaseDirectory & pstrUserID & "-ann.dat") Then
                    File.Delete(CalnoRixRegReader.getDatabaseDirectory & pstrUserID & "-ann.dat")
                End If
                Dim mywriter As StreamWriter
                mywriter = New StreamWriter(CalnoRixRegReader.getDatabaseDirectory & pstrUserID & "-ann.dat")
                mywriter.WriteLine(strAnnouncementMessage)
                mywriter.Close()
                mywriter = Nothing
            End If


            If Len(Trim(strAnnouncementCheck)) <> 0 Then
                ' A repeated announcement exits here before any status handling, so the same text
                ' is not shown again, even in a later session.
                If strAnnouncementCheck.CompareTo(strAnnouncementMessage) = 0 Then
                    Exit Sub
                Else
                    '' 4.1.3.1
                    'Continue if different
                    '' End 4.1.3.1

                End If
            End If

            ' The Integer status is compared against the string cases by conversion. 1 shows the
            ' system-down notifier, 2 the resumed-connection notice and 3 the announcement text;
            ' any other value shows nothing.
            Select Case istrStatus
                Case "1"
                    ' Each flag stays True once set in the code shown, so each kind of notice
                    ' appears at most once. TradEConnectTimer_Tick also reads these flags to stop
                    ' the worker.
                    If Not mbolShowSystemDown Then
                        mbolShowSystemDown = True
                        ShowSystemDown()
                    End If
                Case "2"
                    If Not mbolShowSystemUp Then
                        mbolShowSystemUp = True
                        strTradEConnectAnnouncement = vbCrLf & vbCrLf & _
                                                 "As confirmed by NTP, MHX connection is resumed." & _
                                                 " You may continue to Send & Receive permits from Now. Thank you."
                        ShowSystemUp(strTradEConnectAnnouncement)
                    End If
                Case "3"
                    If Not mbolShowSystemAnouncement Then
                        mbolShowSystemAnouncement = True
                        strTradEConnectAnnouncement = vbCrLf & vbCrLf & strAnnouncementMessage
                        ShowAnnouncement(strTradEConnectAnnouncement)
                    End If
                Case Else
                    strTradEConnectAnnouncement = ""
            End Select
            mbolLoaded = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' ShowAnnouncement and ShowSystemUp configure AnnouncementNotifier identically, with white
    ''' titles, black content, text clicks off and a close button. Only the message passed in
    ''' differs.
    ''' </summary>
    Private Sub ShowAnnouncement(ByVal strMessage As String)
        With AnnouncementNotifier
            .NormalTitleColor = Drawing.Color.White
            .HoverTitleColor = Drawing.Color.White
            .NormalContentColor = Drawing.Color.Black
            .HoverContentColor = Drawing.Color.Black
            .CloseButtonClickEnabled = True
            .TopMost = True
            .TitleClickEnabled = False
            .TextClickEnabled = False
            .DrawTextFocusRect = True
            .KeepVisibleOnMouseOver = True
            .ReShowOnMouseOver = True
            .Show("Attention", strMessage, Integer.Parse("500"), Integer.Parse("60000"), Integer.Parse("500"))
        End With
    End Sub
    ''' <summary>
    ''' Called for status 2 with a fixed resumed-connection message that starts with two blank
    ''' lines.
    ''' </summary>
    Private Sub ShowSystemUp(ByVal strMessage As String)
        With AnnouncementNotifier
            .NormalTitleColor = Drawing.Color.White
            .HoverTitleColor = Drawing.Color.White
            .NormalContentColor = Drawing.Color.Black
            .HoverContentColor = Drawing.Color.Black
            .CloseButtonClickEnabled = True
            .TopMost = True
            .TitleClickEnabled = False
            .TextClickEnabled = False
            .DrawTextFocusRect = True
            .KeepVisibleOnMouseOver = True
            .ReShowOnMouseOver = True
            .Show("Attention", strMessage, Integer.Parse("500"), Integer.Parse("60000"), Integer.Parse("500"))
        End With
    End Sub
    ''' <summary>
    ''' Uses the separate CommunicationMHXNotifier and passes empty title and text strings. The
    ''' timing arguments are the same as the other notifiers.
    ''' </summary>
    Private Sub ShowSystemDown()
        With CommunicationMHXNotifier
            .CloseButtonClickEnabled = True
            .TitleClickEnabled = False
            .TextClickEnabled = False
            .TopMost = True
            .DrawTextFocusRect = True
            .KeepVisibleOnMouseOver = True
            .ReShowOnMouseOver = True
            .Show("", "", Integer.Parse("500"), Integer.Parse("60000"), Integer.Parse("500"))
        End With

    End Sub

#Region "Refresh Component"
    ''' <summary>
    ''' Hands the status-bar CR number, user ID and today's date to frmCodeUpdates, records an audit
    ''' entry, then shows the form modally. Any failure resets the cursor and is reported in a
    ''' message box, and FlushMemory runs on every path.
    ''' </summary>
    Private Sub tsmOnlineCodeMaintenanceUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmOnlineCodeMaintenanceUpdates.Click
        Dim ofrmCodeUpdate As New frmCodeUpdates
        Try
            ofrmCodeUpdate.DisplayCRNumber = sbarPanCRNumber.Text
            ofrmCodeUpdate.DisplayUserID = sbarPanUserID.Text
            ofrmCodeUpdate.DisplayDateTime = Now.Date.ToString
            '' 4.1.3.1
            Dim ordReport As New CalnoRix.Reports.Reports
            ' The audit entry is written before the dialog opens, so it is recorded even if the
            ' user makes no change.
            ordReport.Write_Audit_Trail(sbarPanCRNumber.Text, sbarPanUserID.Text, "Online Code Maintenance Update", "Selected Online Code Maintenance Update by :" & sbarPanUserID.Text)
            ordReport = Nothing
            ofrmCodeUpdate.ShowDialog()
            ofrmCodeUpdate = Nothing
            ' Runs only after the modal dialog closes, so open code-maintenance panes reload the
            ' data it may have changed.
            RefreshCodeMaintenance()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("TradeConnect Error: " & ex.Message, "Online Code Maintenance Update", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FlushMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Reloads each open code-table pane in Panel1 after an online code update. Only controls whose
    ''' type matches and whose Name is listed are touched. Each pane reloads its title, list and
    ''' combo columns in that order, and only when its state flag is set. An exception stops the
    ''' loop, so panes after a failing one are not refreshed.
    ''' </summary>
    Private Sub RefreshCodeMaintenance()
        Try
            For Each ctrl As Control In Me.Panel1.Controls
                Select Case True
                    ' Select Case True makes each Case a Boolean test, so this matches PaneRight
                    ' or any UserControl.
                    Case TypeOf ctrl Is PaneRight, TypeOf ctrl Is UserControl
                        Select Case ctrl.Name
                            Case "PnlCountry1"
                                ' The work goes through the named form fields, not through ctrl,
                                ' so the Name case and the field must refer to the same pane.
                                If PnlCountry1.CountryState Then
                                    LoadTitleCountry()
                                    LoadListCountry()
                                    FillComboColumnCountry()
                                End If
                            Case "PnlInternationalPort1"
                                If PnlInternationalPort1.InternationalPortState Then
                                    LoadTitleInternationalPort()
                                    LoadListInternationalPort()
                                    FillComboColumnInternationalPort()
                                End If
                            Case "PnlHarmoniseSystemCode1"
                                If PnlHarmoniseSystemCode1.HarmoniseSystemState Then
                                    LoadTitleHarmoniseSystemCode()
                                    LoadListHarmoniseSystemCode()
                                    FillComboColumnHarmoniseSystemCode()
                                End If
                            Case "PnlOldHarmoniseSystemCode1"
                                If PnlOldHarmoniseSystemCode1.HarmoniseSystemState Then
                                    LoadTitleOldHarmoniseSystemCode()
                                    LoadListOldHarmoniseSystemCode()
                                    FillComboColumnOldHarmoniseSystemCode()
                                End If
                            Case "PnlNewHarmoniseSystemCode1"
                                If PnlNewHarmoniseSystemCode1.HarmoniseSystemState Then
                                    LoadTitleNewHarmoniseSystemCode()
                                    LoadListNewHarmoniseSystemCode()
                                    FillComboColumnNewHarmoniseSystemCode()
                                End If
                            Case "PnlCASCProduct1"
                                If PnlCASCProduct1.CASCProductState Then
                                    LoadTitleCASCProduct()
                                    LoadListCASCProduct()
                                    FillComboColumnCASCProduct()
                                End If
                            Case "PnlCurrencyExchangeRate1"
                                If PnlCurrencyExchangeRate1.CurrencyExchangeRateState Then
                                    LoadTitleCurrentCurrencyExchangeRate()
                                    LoadListCurrentCurrencyExchangeRate()
                                    FillComboColumnCurrentCurrencyExchangeRate()
                                End If
                            Case "PnlOldCurrencyExchangeRate1"
                                If PnlOldCurrencyExchangeRate1.CurrencyOldExchangeRateState Then
                                    LoadTitleOldCurrencyExchangeRate()
                                    LoadListOldCurrencyExchangeRate()
                                    FillComboColumnOldCurrencyExchangeRate()
                                End If
                        End Select
                End Select
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Navigating the message pane's browser to a mailto link hands the address to the system's
    ''' default mail handler.
    ''' </summary>
    Private Sub tsmItemEmailUs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItemEmailUs.Click
        PnlMessage1.WebBrowser1.Navigate("mailto:helpdesk@vendor.example")
    End Sub

    '' 4.1.3.2
    Private Sub PerformGSTRateUpdate()
        ' Sets GST_Rate in every row of ttec_configuration_code to the rate for the current date
        ' range. A marker file in the system directory, named after the target rate, makes each
        ' rate apply only once. The marker is created only after the UPDATE succeeds, so a failed
        ' update is tried again on the next call.
        Dim istrNewGSTRate As Long
        Dim strGSTRateUpdateFile As String
        ' The dates are compared as fixed-width yyyy-MM-dd strings, so ordinal string order
        ' matches calendar order. The two ranges pick 8 or 9, and any date before both exits.
        If System.DateTime.Now.Date.ToString("yyyy-MM-dd") >= "2023-01-01" And System.DateTime.Now.Date.ToString("yyyy-MM-dd") < "2024-01-01" And System.DateTime.Now.ToString("hh:mm") > "00:00" Then
            strGSTRateUpdateFile = "GSTRateUpdateTo8Percent.txt"
            istrNewGSTRate = 8
        ElseIf System.DateTime.Now.Date.ToString("yyyy-MM-dd") >= "2024-01-01" And System.DateTime.Now.ToString("hh:mm") > "00:00" Then
            strGSTRateUpdateFile = "GSTRateUpdateTo9Percent.txt"
            istrNewGSTRate = 9
        Else
            Exit Sub
        End If
        ' An existing marker means this rate was already written, so the database is not touched
        ' again.
        If System.IO.File.Exists(CalnoRixRegReader.getSystemDirectory() & strGSTRateUpdateFile) Then
            Exit Sub
        End If
        ' Only "SQLEXPRESS" and "SQLite" are handled. Any other type does nothing and creates no
        ' marker.
        Dim pstrDatabaseServer As String = CalnoRixRegReader.getDatabaseType
        Dim pstrSQLString As String

        Dim ocnnSQLServer As SqlClient.SqlConnection
        Dim ocmdSQLServer As SqlClient.SqlCommand

        Dim ocnnSQLLite As SQLite.SQLiteConnection
        Dim ocmdSQLLIte As SQLite.SQLiteCommand

        Select Case pstrDatabaseServer
            Case "SQLEXPRESS"
                pstrSQLString = CalnoRixRegReader.getConnString(pstrDatabaseServer, "")
                ocnnSQLServer = New SqlClient.SqlConnection(pstrSQLString)
                ocmdSQLServer = New SqlClient.SqlCommand
                Try
                    ocnnSQLServer.Open()
                    With ocmdSQLServer
                        .Connection = ocnnSQLServer
                        .CommandTimeout = 120 '' 1.3.4
                        '' 4.1.3.5
                        .CommandText = "UPDATE ttec_configuration_code SET GST_Rate=@GSTRate"
                        ' The rate is bound as a parameter holding the string "8" or "9", not
                        ' concatenated into the SQL text.
                        .Parameters.AddWithValue("@GSTRate", CStr(istrNewGSTRate))
                        '' End 4.1.3.5
                        .ExecuteNonQuery()
                    End With
                    ' File.Create returns an open stream, which is closed at once so only the
                    ' empty marker remains. It is reached only if ExecuteNonQuery did not throw.
                    System.IO.File.Create(CalnoRixRegReader.getSystemDirectory() & strGSTRateUpdateFile).Close()
                Catch ex As Exception
                Finally
                    ' SQL Server errors are swallowed by the Catch above, while the connection and
                    ' command are always released here.
                    ocnnSQLServer.Close()
                    ocnnSQLServer.Dispose()
                    ocmdSQLServer.Dispose()
                End Try
            Case "SQLite"
                pstrSQLString = CalnoRixRegReader.getConnString(pstrDatabaseServer, "")
                ocnnSQLLite = New SQLite.SQLiteConnection(pstrSQLString)
                ocmdSQLLIte = New SQLite.SQLiteCommand
                Try
                    ocnnSQLLite.Open()
                    With ocmdSQLLIte
                        .Connection = ocnnSQLLite
                        .CommandTimeout = 120 '' 1.3.4
                        '' 4.1.3.5
                        .CommandText = "UPDATE ttec_configuration_code SET GST_Rate=@GSTRate"
                        .Parameters.AddWithValue("@GSTRate", CStr(istrNewGSTRate))
                        '' End 4.1.3.5
                        .ExecuteNonQuery()
                    End With
                    ' This branch has no Catch, so a SQLite error propagates to the caller after
                    ' Finally runs, and no marker is created.
                    System.IO.File.Create(CalnoRixRegReader.getSystemDirectory() & strGSTRateUpdateFile).Close()
                Finally
                    ' Runs whether or not the update succeeded, releasing the SQLite connection
                    ' and command.
                    ocnnSQLLite.Close()
                    ocnnSQLLite.Dispose()
                    ocmdSQLLIte.Dispose()
                End Try
        End Select

    End Sub
    '' End 4.1.3.2
End Class
