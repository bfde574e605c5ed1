Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports CalnoRix.Utilities
Imports TradEConnectDC

''' <summary>Live code updates: the files come from stubs/WebHost, reached as the program's proxy (what http_proxy does).</summary>
<Collection("Forms")>
Public Class CodeUpdatesLiveTests
    ''' <summary>Starts the stand-in stubs/<name> on a free port with its folder, and waits until it answers there.</summary>
    Friend Shared Function StartStandIn(ByVal strName As String, ByVal strFolder As String, ByRef intPort As Integer) As Process
        Dim objPort As New TcpListener(IPAddress.Loopback, 0)
        objPort.Start()
        intPort = CType(objPort.LocalEndpoint, IPEndPoint).Port
        objPort.Stop()
        Dim strExe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", strName, "bin", "Debug", "net48", strName & ".exe"))
        Dim objStart As New ProcessStartInfo("mono", """" & strExe & """ """ & strFolder & """ " & intPort)
        objStart.UseShellExecute = False
        objStart.RedirectStandardOutput = True
        objStart.RedirectStandardError = True
        Dim objProcess As Process = Process.Start(objStart)
        For intTry As Integer = 1 To 50
            Try
                Using objClient As New TcpClient("127.0.0.1", intPort)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return objProcess
    End Function

    ''' <summary>Starts stubs/WebHost serving its site folder and makes it the web proxy.</summary>
    Friend Shared Function StartWebHost() As Process
        Dim intPort As Integer
        Dim objHost As Process = StartStandIn("WebHost", CodeUpdatesTests.SiteFolder(), intPort)
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & intPort)
        Return objHost
    End Function

    Private Shared mstrSheetHead As String

    ''' <summary>Answers each request on the listener, as a proxy would, with the code sheet it names under the head lines mstrSheetHead, then closes.</summary>
    Private Shared Sub ServeSheets(ByVal objState As Object)
        Dim objListener As TcpListener = CType(objState, TcpListener)
        Try
            Do
                Using objClient As TcpClient = objListener.AcceptTcpClient()
                    Dim objStream As NetworkStream = objClient.GetStream()
                    Dim objReader As New StreamReader(objStream)
                    Dim strUrl As String = objReader.ReadLine().Split(" "c)(1)
                    Do Until objReader.ReadLine() = ""
                    Loop
                    Dim bytSheet() As Byte = File.ReadAllBytes(CodeUpdatesTests.CodesFile(Path.GetFileName(strUrl)))
                    Dim bytHead() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & mstrSheetHead & "Connection: close" & vbCrLf & vbCrLf)
                    objStream.Write(bytHead, 0, bytHead.Length)
                    objStream.Write(bytSheet, 0, bytSheet.Length)
                End Using
            Loop
        Catch ex As SocketException
        End Try
    End Sub

    ''' <summary>Shows the form and clicks Update Now; returns the status once it holds the given text, or when the seconds run out.</summary>
    Private Shared Function ClickUpdateNow(ByVal frm As frmCodeUpdates, ByVal strStatus As String, ByVal intSeconds As Integer) As String
        frm.Show()
        GetType(frmCodeUpdates).GetMethod("btnUpdate_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {Nothing, EventArgs.Empty})
        Dim lblStatus As Label = CType(CodeUpdatesTests.Member(frm, "_lblStatusinfo"), Label)
        Dim dtEnd As Date = Now.AddSeconds(intSeconds)
        Do Until lblStatus.Text.Contains(strStatus) OrElse Now > dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return lblStatus.Text
    End Function

    ''' <summary>A download without a length goes through; one that fails partway (here on a length shorter than the sheet sent, which Mono reads past) ends with the failure shown. Either way Update Now is enabled again.</summary>
    <Theory>
    <InlineData("", "completed successfully")>
    <InlineData("Content-Length: 500" & vbCrLf, "code updates have failed")>
    Public Sub LiveUpdateEndsWithItsStatus(ByVal strHead As String, ByVal strStatus As String)
        Dim objListener As New TcpListener(IPAddress.Loopback, 0)
        objListener.Start()
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & CType(objListener.LocalEndpoint, IPEndPoint).Port)
        mstrSheetHead = strHead
        Dim objServer As New Threading.Thread(AddressOf ServeSheets)
        objServer.IsBackground = True
        objServer.Start(objListener)
        Try
            Using frm As New frmCodeUpdates
                Assert.Contains(strStatus, ClickUpdateNow(frm, strStatus, 30))
                Assert.True(CType(CodeUpdatesTests.Member(frm, "_btnUpdate"), Button).Enabled)
            End Using
        Finally
            objListener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub LiveUpdateFetchesEveryFileUnderTheNamesTheImportReads()
        Dim strDir As String = CalnoRixRegReader.getDatabaseDirectory()
        For Each strName As String In {"AllProductCode.xls", "CountryPortCode.xls", "CustomsProcedureCode.xls", "AllHSCode.xls", "SGPlaceCode.xls"}
            If File.Exists(strDir & strName) Then File.Delete(strDir & strName)
        Next
        DBHelper.EnsureDatabase()
        DBHelper.ExecuteNonQuery("DELETE FROM ttec_singapore_place_code WHERE Inhouse_Short_Code = @p0 AND Place_Code = @p1", "T9000001", "QP001")
        Dim objHost As Process = StartWebHost()
        Try
            Using frm As New frmCodeUpdates
                Assert.Contains("completed successfully", ClickUpdateNow(frm, "completed successfully", 60))
            End Using
            Assert.Equal(File.ReadAllBytes(CodeUpdatesTests.CodesFile("HSCode.xls")), File.ReadAllBytes(strDir & "AllHSCode.xls"))
            Assert.Equal(File.ReadAllBytes(CodeUpdatesTests.CodesFile("AllProductCode.xls")), File.ReadAllBytes(strDir & "AllProductCode.xls"))
            Assert.True(File.Exists(strDir & "SGPlaceCode.xls"))
            Assert.True(File.Exists(strDir & "CustomsProcedureCode.xls"))
            Assert.Equal("Place ADD 1", Convert.ToString(DBHelper.ExecuteScalar("SELECT Place_Description FROM ttec_singapore_place_code WHERE Inhouse_Short_Code = @p0 AND Place_Code = @p1", "T9000001", "QP001")).Trim)
        Finally
            objHost.Kill()
        End Try
    End Sub
End Class
