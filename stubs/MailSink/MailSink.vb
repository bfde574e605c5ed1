' Stands in for the mail server the program sends through (mail.vendor.example:25, Instant Live Support and Technical
' Support's error report): a loopback SMTP sink that accepts every message and saves it, envelope first, as
' <folder>/<yyyyMMdd-HHmmss-fff>.eml.
' Usage: mono MailSink.exe <folder> [port, default 2525]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module MailSink

    Private mstrFolder As String

    Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("Usage: mono MailSink.exe <folder> [port]")
            Return 1
        End If
        mstrFolder = Path.GetFullPath(args(0))
        Directory.CreateDirectory(mstrFolder)
        Dim intPort As Integer = 2525
        If args.Length > 1 Then
            intPort = CInt(args(1))
        End If
        Dim objListener As New TcpListener(IPAddress.Loopback, intPort)
        objListener.Start()
        Console.WriteLine("Saving mail to " & mstrFolder & " from smtp://127.0.0.1:" & intPort)
        Do
            Dim objClient As TcpClient = objListener.AcceptTcpClient()
            Dim objThread As New Thread(AddressOf Converse)
            objThread.IsBackground = True
            objThread.Start(objClient)
        Loop
    End Function

    Private Sub Converse(ByVal objState As Object)
        Dim objClient As TcpClient = CType(objState, TcpClient)
        Try
            Using objClient
                Dim objStream As NetworkStream = objClient.GetStream()
                Dim objReader As New StreamReader(objStream, Encoding.ASCII)
                Dim objWriter As New StreamWriter(objStream, Encoding.ASCII)
                objWriter.AutoFlush = True
                objWriter.NewLine = vbCrLf
                Dim objEnvelope As New StringBuilder
                objWriter.WriteLine("220 localhost SMTP sink ready")
                Do
                    Dim strLine As String = objReader.ReadLine()
                    If strLine Is Nothing Then Exit Do
                    Dim strVerb As String = strLine.Split(" "c)(0).ToUpper
                    Select Case strVerb
                        Case "EHLO", "HELO", "NOOP"
                            objWriter.WriteLine("250 localhost")
                        Case "RSET"
                            objEnvelope.Clear()
                            objWriter.WriteLine("250 OK")
                        ' MAIL, RCPT and DATA are accepted in any order and with any address,
                        ' whereas an SMTP server answers 503 to RCPT before MAIL or to DATA before
                        ' RCPT; no message is refused.
                        Case "MAIL", "RCPT"
                            objEnvelope.AppendLine("X-Envelope-" & strVerb & ": " & strLine.Substring(strVerb.Length).Trim)
                            objWriter.WriteLine("250 OK")
                        Case "DATA"
                            objWriter.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                            Dim objMessage As New StringBuilder(objEnvelope.ToString)
                            strLine = objReader.ReadLine()
                            Do While strLine IsNot Nothing AndAlso strLine <> "."
                                If strLine.StartsWith("..") Then
                                    strLine = strLine.Substring(1)
                                End If
                                objMessage.AppendLine(strLine)
                                strLine = objReader.ReadLine()
                            Loop
                            Dim strFile As String = Path.Combine(mstrFolder, Now.ToString("yyyyMMdd-HHmmss-fff") & ".eml")
                            File.WriteAllText(strFile, objMessage.ToString)
                            Console.WriteLine("Saved " & strFile)
                            objEnvelope.Clear()
                            objWriter.WriteLine("250 OK saved")
                        Case "QUIT"
                            objWriter.WriteLine("221 Bye")
                            Exit Do
                        Case Else
                            objWriter.WriteLine("502 Command not implemented")
                    End Select
                Loop
            End Using
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
        End Try
    End Sub

End Module
