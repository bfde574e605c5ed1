Imports System.IO

Namespace Global.CalnoRix.Utilities

    ''' <summary>
    ''' The program's event log: each exception is appended as one line to TradEConnect.log in the system directory.
    ''' Log also shows the message to the user; LogNoPrompt only writes it.
    ''' </summary>
    Public Class CalnoRixExceptionEvent
        Public Const EVENTLOGFILENAME As String = "TradEConnect.log"

        Public Shared Sub LogNoPrompt(ByVal ex As Exception)
            Dim strFile As String = CalnoRixRegReader.getSystemDirectory() & EVENTLOGFILENAME
            Directory.CreateDirectory(Path.GetDirectoryName(strFile))
            File.AppendAllText(strFile, Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & ex.GetType().Name & ": " & _
                ex.Message.Replace(vbCrLf, " ").Replace(vbLf, " ") & Environment.NewLine)
        End Sub

        Public Shared Sub Log(ByVal ex As Exception)
            LogNoPrompt(ex)
            MessageBox.Show(ex.Message, "TradEConnect", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Class
End Namespace
