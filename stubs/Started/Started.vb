' Stands in for the outside programs the program starts: chrome.exe and iexplore.exe (links), qs.exe (remote-support
' client), LiveUpdate.exe (updater), setpro.exe and MHXWin.exe (TradeNet mailbox client), Account.exe (user
' maintenance), xdg-open.exe (the desktop's opener, run by the script xdg-open beside it). Copied under each of those
' names, it records how it was started (name, arguments, folder) as one line in started.log beside itself and on the
' console, then exits. As qs.exe it first makes its support client ID known where the remote-support client keeps it
' (registry HKLM\SOFTWARE\TeamViewer3, value ClientID), drawing one at the first start.
Imports System.IO

Module Started

    Function Main(ByVal args() As String) As Integer
        Dim strExe As String = Reflection.Assembly.GetExecutingAssembly.Location
        Dim strLine As String = Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Path.GetFileName(strExe) _
            & " args=[" & String.Join("] [", args) & "] cwd=" & Environment.CurrentDirectory
        If Path.GetFileName(strExe).ToLower = "qs.exe" Then
            Dim objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\TeamViewer3")
            If objKey.GetValue("ClientID") Is Nothing Then objKey.SetValue("ClientID", New Random().Next(100000000, 999999999).ToString)
            strLine &= " ClientID=" & objKey.GetValue("ClientID").ToString
            objKey.Close()
        End If
        Console.WriteLine(strLine)
        File.AppendAllText(Path.Combine(Path.GetDirectoryName(strExe), "started.log"), strLine & Environment.NewLine)
        Return 0
    End Function

End Module
