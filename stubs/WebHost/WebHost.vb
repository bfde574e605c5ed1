' Stands in for the web hosts the program names (www.vendor.example, the useful-link and exchange-rate pages):
' a loopback HTTP file server, usable as the program's proxy (http_proxy=http://127.0.0.1:PORT).
' Usage: mono WebHost.exe <folder> [port, default 8080]
' stubs/WebHost/site holds the files the program asks for (ver.dat, ann.xml.php, the MAS exchange-rate page, the code
' update's sheets).
' A request for http://<host>/<path> (proxy form, or plain form with a Host header) is answered with the file
' <folder>/<host>/<path>; a path ending in "/" or naming a folder gets its index.html; the query string is ignored.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module WebHost

    Private mstrRoot As String

    Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("Usage: mono WebHost.exe <folder> [port]")
            Return 1
        End If
        mstrRoot = Path.GetFullPath(args(0))
        Dim intPort As Integer = 8080
        If args.Length > 1 Then
            intPort = CInt(args(1))
        End If
        Dim objListener As New TcpListener(IPAddress.Loopback, intPort)
        objListener.Start()
        Console.WriteLine("Serving " & mstrRoot & " on http://127.0.0.1:" & intPort & "/")
        Do
            Dim objClient As TcpClient = objListener.AcceptTcpClient()
            Dim objThread As New Thread(AddressOf Answer)
            objThread.IsBackground = True
            objThread.Start(objClient)
        Loop
    End Function

    Private Sub Answer(ByVal objState As Object)
        Dim objClient As TcpClient = CType(objState, TcpClient)
        Try
            Using objClient
                Dim objStream As NetworkStream = objClient.GetStream()
                Dim objReader As New StreamReader(objStream, Encoding.ASCII)
                Dim strRequest() As String = (objReader.ReadLine() & "").Split(" "c)
                Dim strHost As String = ""
                Dim strLine As String = objReader.ReadLine()
                Do While Not String.IsNullOrEmpty(strLine)
                    If strLine.ToLower.StartsWith("host:") Then strHost = strLine.Substring(5).Trim.Split(":"c)(0)
                    strLine = objReader.ReadLine()
                Loop
                If strRequest.Length < 2 Then Exit Sub
                Dim strTarget As String = strRequest(1)
                Dim strPath As String = strTarget
                If strTarget.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then
                    Dim objUri As New Uri(strTarget)
                    strHost = objUri.Host
                    strPath = objUri.AbsolutePath
                End If
                strPath = Uri.UnescapeDataString(strPath.Split("?"c)(0)).TrimStart("/"c)
                Dim strFile As String = Path.GetFullPath(Path.Combine(mstrRoot, strHost.ToLower, strPath))
                If Directory.Exists(strFile) Then strFile = Path.Combine(strFile, "index.html")
                Dim intStatus As Integer = 200
                Dim bytBody() As Byte
                If strRequest(0) <> "GET" AndAlso strRequest(0) <> "HEAD" Then
                    intStatus = 501
                    bytBody = Encoding.ASCII.GetBytes("Not supported: " & strRequest(0))
                ElseIf strFile.StartsWith(mstrRoot) AndAlso File.Exists(strFile) Then
                    bytBody = File.ReadAllBytes(strFile)
                Else
                    intStatus = 404
                    bytBody = Encoding.ASCII.GetBytes("Not found: " & strTarget)
                End If
                Console.WriteLine(strRequest(0) & " " & strTarget & " -> " & intStatus & " " & strFile)
                Dim strReason As String = " Not Implemented"
                If intStatus = 200 Then
                    strReason = " OK"
                ElseIf intStatus = 404 Then
                    strReason = " Not Found"
                End If
                ' Each answer is HTTP/1.0 with Connection: close, so only one request is served
                ' per connection, unlike an HTTP/1.1 host that keeps the connection alive;
                ' Content-Type comes from the file's extension alone.
                Dim strHead As String = "HTTP/1.0 " & intStatus & strReason & vbCrLf _
                    & "Content-Type: " & ContentType(strFile) & vbCrLf _
                    & "Content-Length: " & bytBody.Length & vbCrLf _
                    & "Connection: close" & vbCrLf & vbCrLf
                Dim bytHead() As Byte = Encoding.ASCII.GetBytes(strHead)
                objStream.Write(bytHead, 0, bytHead.Length)
                If strRequest(0) <> "HEAD" Then objStream.Write(bytBody, 0, bytBody.Length)
                objStream.Flush()
            End Using
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
        End Try
    End Sub

    Private Function ContentType(ByVal strFile As String) As String
        Select Case Path.GetExtension(strFile).ToLower
            Case ".html", ".htm"
                Return "text/html"
            Case ".xml", ".php"
                Return "text/xml"
            Case ".txt", ".dat"
                Return "text/plain"
            Case Else
                Return "application/octet-stream"
        End Select
    End Function

End Module
