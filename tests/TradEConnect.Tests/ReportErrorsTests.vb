Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports CalnoRix.Utilities
Imports TradEConnectDC

''' <summary>Help > Technical Support: the saved error report goes to support by the program's mail (stubs/MailSink answers).</summary>
<Collection("Forms")>
Public Class ReportErrorsTests
    Private mstrDescription As String = "Report test " & Guid.NewGuid().ToString("N")
    Private mbolSaved As Boolean = False

    ''' <summary>Types the description into the report form and saves it once (after the tick, so that later ticks
    ''' close the message boxes that follow).</summary>
    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf frmOpen Is frmReportErrors Then
                If Not mbolSaved Then
                    mbolSaved = True
                    CType(CodeUpdatesTests.Member(frmOpen, "txtDescription"), TextBox).Text = mstrDescription
                    Dim btnSave As Button = CType(CodeUpdatesTests.Member(frmOpen, "_btnSave"), Button)
                    frmOpen.BeginInvoke(New MethodInvoker(AddressOf btnSave.PerformClick))
                End If
            ElseIf frmOpen.Modal Then
                frmOpen.Close()
            End If
        Next
    End Sub

    <Fact>
    Public Sub TechnicalSupportMailsTheDescriptionAndTheListedErrors()
        DBHelper.EnsureDatabase()
        Dim strError As String = "Logged " & mstrDescription
        ErrorDatabase.LogException(New InvalidOperationException(strError))
        Dim objPort As New TcpListener(IPAddress.Loopback, 0)
        objPort.Start()
        Dim intPort As Integer = CType(objPort.LocalEndpoint, IPEndPoint).Port
        objPort.Stop()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "mail-" & Guid.NewGuid().ToString("N"))
        Dim strExe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "MailSink", "bin", "Debug", "net48", "MailSink.exe"))
        Dim objSink As Process = Process.Start("mono", """" & strExe & """ """ & strFolder & """ " & intPort)
        Dim objConfig As New CConfigSettings(Path.Combine(CalnoRixRegReader.ProgramDirectory(), "TradEConnect.exe.config"))
        Dim strServer As String = objConfig.ReadSetting("TradEConnect_SMTP_Server", "appSettings")
        Dim strPort As String = objConfig.ReadSetting("TradEConnect_SMTP_Port", "appSettings")
        objConfig.WriteSetting("TradEConnect_SMTP_Server", "localhost", "appSettings")
        objConfig.WriteSetting("TradEConnect_SMTP_Port", CStr(intPort), "appSettings")
        Try
            For intTry As Integer = 1 To 50
                Try
                    Using objClient As New TcpClient("127.0.0.1", intPort)
                    End Using
                    Exit For
                Catch ex As SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
            Using frm As New frmMain
                GetType(frmMain).GetField("mobjAccount", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, New TradEConnectUC.Account("ADMIN"))
                Using tmrAnswer As New Timer
                    tmrAnswer.Interval = 100
                    AddHandler tmrAnswer.Tick, AddressOf AnswerDialogs
                    tmrAnswer.Start()
                    GetType(frmMain).GetMethod("LoadTechnicalSupport", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
                End Using
            End Using
            Dim strMail As String = File.ReadAllText(Directory.GetFiles(strFolder, "*.eml").Single())
            Assert.Contains("Subject: TradEConnect Error Report", strMail)
            Assert.Contains("Description: " & mstrDescription, strMail)
            Assert.Contains(strError, strMail)
        Finally
            objSink.Kill()
            Directory.Delete(strFolder, True)
            objConfig.WriteSetting("TradEConnect_SMTP_Server", strServer, "appSettings")
            objConfig.WriteSetting("TradEConnect_SMTP_Port", strPort, "appSettings")
        End Try
    End Sub
End Class
