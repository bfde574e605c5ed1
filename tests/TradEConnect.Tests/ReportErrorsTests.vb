Imports System.Reflection
Imports System.Windows.Forms
Imports CalnoRix.Utilities
Imports TradEConnectDC

''' <summary>Help > Technical Support: the saved error report goes to support by the program's mail (stubs/MailSink answers).</summary>
<Collection("Forms")>
Public Class ReportErrorsTests
    ''' <summary>The user at the dialogs Technical Support opens: types the description into the report form and saves it
    ''' once, then closes the message boxes that follow (the report form closes itself).</summary>
    Private Class ReportAnswer
        Inherits DialogAnswer

        ''' <summary>
        ''' Unique per run, so the mail and the logged error can be matched to this run alone.
        ''' </summary>
        Public Description As String = "Report test " & Guid.NewGuid().ToString("N")
        ''' <summary>
        ''' Ensures the report form is filled and saved only once; later ticks leave it alone, since
        ''' the form closes itself.
        ''' </summary>
        Private mbolSaved As Boolean

        Protected Overrides Sub Answer(ByVal frmOpen As Form)
            If Not TypeOf frmOpen Is frmReportErrors Then
                MyBase.Answer(frmOpen)
            ElseIf Not mbolSaved Then
                mbolSaved = True
                CType(CodeUpdatesTests.Member(frmOpen, "txtDescription"), TextBox).Text = Description
                Dim btnSave As Button = CType(CodeUpdatesTests.Member(frmOpen, "_btnSave"), Button)
                ' BeginInvoke queues the click, so Save runs after this Answer returns rather than
                ' inside it. Message boxes that Save raises are then closed by later ticks.
                frmOpen.BeginInvoke(New MethodInvoker(AddressOf btnSave.PerformClick))
            End If
        End Sub
    End Class

    <Fact>
    Public Sub TechnicalSupportMailsTheDescriptionAndTheListedErrors()
        DBHelper.EnsureDatabase()
        Dim intPort As Integer
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "mail-" & Guid.NewGuid().ToString("N"))
        ' The sink listens on intPort, read after this call; its mail lands as .eml files in
        ' strFolder.
        Dim objSink As Process = CodeUpdatesLiveTests.StartStandIn("MailSink", strFolder, intPort)
        Dim objConfig As New CConfigSettings(Path.Combine(CalnoRixRegReader.ProgramDirectory(), "TradEConnect.exe.config"))
        ' The current SMTP settings are read first so Finally can write them back.
        Dim strServer As String = objConfig.ReadSetting("TradEConnect_SMTP_Server", "appSettings")
        Dim strPort As String = objConfig.ReadSetting("TradEConnect_SMTP_Port", "appSettings")
        ' Points the program's config file at the local sink. The file is shared with every later
        ' run, hence the restore.
        objConfig.WriteSetting("TradEConnect_SMTP_Server", "localhost", "appSettings")
        objConfig.WriteSetting("TradEConnect_SMTP_Port", CStr(intPort), "appSettings")
        Try
            Using frm As New frmMain, objAnswer As New ReportAnswer
                Dim strError As String = "Logged " & objAnswer.Description
                ' Logs an error whose text must appear in the mail with the description.
                ErrorDatabase.LogException(New InvalidOperationException(strError))
                ' Sets an ADMIN account on the form before Technical Support is loaded.
                GetType(frmMain).GetField("mobjAccount", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, New TradEConnectUC.Account("ADMIN"))
                GetType(frmMain).GetMethod("LoadTechnicalSupport", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
                ' Single expects exactly one mail in the folder.
                Dim strMail As String = File.ReadAllText(Directory.GetFiles(strFolder, "*.eml").Single())
                Assert.Contains("Subject: TradEConnect Error Report", strMail)
                Assert.Contains("Description: " & objAnswer.Description, strMail)
                Assert.Contains(strError, strMail)
            End Using
        Finally
            ' Runs even when an assert fails: stops the sink, removes its folder and restores both
            ' settings.
            objSink.Kill()
            Directory.Delete(strFolder, True)
            objConfig.WriteSetting("TradEConnect_SMTP_Server", strServer, "appSettings")
            objConfig.WriteSetting("TradEConnect_SMTP_Port", strPort, "appSettings")
        End Try
    End Sub

    <Fact>
    Public Sub LiveSupportReadsTheClientIdFromTheRemoteSupportLog()
        Dim strAppData As String = Path.Combine(Path.GetTempPath(), "appdata-" & Guid.NewGuid().ToString("N"))
        Dim strOldAppData As String = Environment.GetEnvironmentVariable("APPDATA")
        ' APPDATA points at a new, empty folder, so the first lookup finds no log.
        Environment.SetEnvironmentVariable("APPDATA", strAppData)
        Try
            Using frm As New frmMain
                Dim objGetLocClientId As MethodInfo = GetType(frmMain).GetMethod("GetLocClientId", BindingFlags.NonPublic Or BindingFlags.Instance)
                ' The remote-support tool has written no log yet.
                Assert.Equal("", objGetLocClientId.Invoke(frm, Nothing))
                ' Each lookup reads the log as it is now.
                Dim strLog As String = Path.Combine(strAppData, "TeamViewer", "TeamViewer3_Logfile.log")
                Directory.CreateDirectory(Path.GetDirectoryName(strLog))
                For Each strID As String In {"123456789", "987654321"}
                    ' Each pass overwrites the log. The lookup must return the ID after "To=", for
                    ' example 123456789 and then 987654321.
                    File.WriteAllText(strLog, "2024/05/02 09:00:01.000 1234 5678 S0 CT.Receive.CMD_IDENTIFY From=0 To=" & strID & vbCrLf)
                    Assert.Equal(strID, objGetLocClientId.Invoke(frm, Nothing))
                Next
            End Using
        Finally
            ' Restores APPDATA, which belongs to the whole test process.
            Environment.SetEnvironmentVariable("APPDATA", strOldAppData)
            If Directory.Exists(strAppData) Then Directory.Delete(strAppData, True)
            ' Also removes tmp.txt from the system directory.
            File.Delete(CalnoRixRegReader.getSystemDirectory() & "tmp.txt")
        End Try
    End Sub
End Class
