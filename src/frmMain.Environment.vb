' Prepares the environment the main form runs in: it registers an event log source, deletes user
' configuration files that fail to load, and builds three taskbar notifiers with their skins. It
' also turns local shared-folder paths into UNC paths, using WMI to find the share name and DNS to
' find the machine's first IPv4 address. For SQLite installs outside a terminal session, it
' rewrites stored directory settings and patches path entries in the MHAccess properties, ini,
' .pro and .lax files to the current install folder. The shared pbolIsTS flag is set as a side
' effect of that last step.
Imports CalnoRix.Utilities
Imports System.IO
Imports System.Drawing.Printing
Imports CalnoRix.Reports
Imports System.ComponentModel
Imports System.Configuration
Imports System.Security
Imports System.Management
Imports System.Net
Imports System.Net.Sockets

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Shared Event SessionEnding As Microsoft.Win32.SessionEndingEventHandler
    Private WithEvents UpdateExchangeRateWebBrowser As System.Windows.Forms.WebBrowser

    Protected Sub CalnorixEventLog()
        Dim objEventLog As New EventLog
        Try
            ' The same name is used as both source and log. Creating a source often needs
            ' administrative rights, so any failure is swallowed and startup continues without
            ' one.
            If Not EventLog.Exists(EVENTLOGNAME) Then
                EventLog.CreateEventSource(EVENTLOGNAME, EVENTLOGNAME)
            End If
        Catch ex As Exception
            'Blank Catch for when EventLog not exist but cannot create
        End Try
    End Sub

    Protected Sub VerifyUserConfig()
        Dim Roaming As System.Configuration.Configuration
        Dim sc As New Collections.Specialized.StringCollection()
        Try
            ' ConfigurationErrorsException derives from ConfigurationException, so its catch must
            ' stay first. Its Filename names the broken file, which is queued for deletion; any
            ' other configuration error propagates.
            Roaming = System.Configuration.ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal)
        Catch e As ConfigurationErrorsException
            sc.Add(e.Filename)
        Catch ex As ConfigurationException
            Throw
        End Try
        Dim Local As System.Configuration.Configuration
        Try
            Local = System.Configuration.ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoaming)
        Catch e As ConfigurationErrorsException
            sc.Add(e.Filename)
        Catch ex As ConfigurationException
            Throw
        End Try

        ' Delete does not throw for a file that is already gone, so a name queued twice is
        ' harmless. Other failures, such as a locked file, are ignored.
        For Each filename As String In sc
            Try
                System.IO.File.Delete(filename)
            Catch ex As Exception
                'Do nothing
            End Try
        Next
    End Sub

    Protected Sub InitializeNotifier()
        UpdateNotifier = New TaskBarNotifier()
        ' Every notifier gets the same magenta color with its skin and the same close-button
        ' point. Only this first one uses different text and update rectangles.
        UpdateNotifier.SetBackgroundBitmap(New Bitmap(My.Resources.skin), Color.FromArgb(255, 0, 255))
        UpdateNotifier.SetCloseBitmap(New Bitmap(My.Resources.close2), New Point(218, 7))
        UpdateNotifier.TitleRectangle = New Rectangle(40, 9, 242, 128)
        UpdateNotifier.TextRectangle = New Rectangle(8, 41, 242, 128)
        UpdateNotifier.TextUpdateRectangle = New Rectangle(170, 98, 242, 55)


        'initialze the notifier for MHX
        CommunicationMHXNotifier = New TaskBarNotifier()
        CommunicationMHXNotifier.SetBackgroundBitmap(New Bitmap(My.Resources.skin2), Color.FromArgb(255, 0, 255))
        CommunicationMHXNotifier.SetCloseBitmap(New Bitmap(My.Resources.close2), New Point(218, 7))
        CommunicationMHXNotifier.TitleRectangle = New Rectangle(40, 9, 242, 128)
        CommunicationMHXNotifier.TextRectangle = New Rectangle(5, 35, 242, 128)
        CommunicationMHXNotifier.TextUpdateRectangle = New Rectangle(150, 35, 242, 55)

        'initialze the notifier for Announcement
        AnnouncementNotifier = New TaskBarNotifier()
        AnnouncementNotifier.SetBackgroundBitmap(New Bitmap(My.Resources.skin3), Color.FromArgb(255, 0, 255))
        AnnouncementNotifier.SetCloseBitmap(New Bitmap(My.Resources.close2), New Point(218, 7))
        AnnouncementNotifier.TitleRectangle = New Rectangle(40, 9, 242, 128)
        AnnouncementNotifier.TextRectangle = New Rectangle(5, 35, 242, 128)
        AnnouncementNotifier.TextUpdateRectangle = New Rectangle(150, 35, 242, 55)
    End Sub

    Public Function ConvertLocalFilePathsToUNCPath(ByVal fileName As String, ByVal sharedFolderpath As String) As String
        Dim filePath As String
        Dim ipBasedFolderPath As String

        Dim appenedath As String = fileName.Substring(sharedFolderpath.Length)
        ' IP Based FolderPath 
        ipBasedFolderPath = ConvertLocalFolderPathToIPBasedUNCPath(sharedFolderpath)
        filePath = ipBasedFolderPath + appenedath
        Return filePath
    End Function

    Public Function ConvertLocalFolderPathToIPBasedUNCPath(ByVal localFolderName As String) As String
        Dim unCpath As String = String.Empty
        Dim FolderPath As ManagementObjectSearcher

        ' WQL string literals treat backslash as an escape, so backslashes are doubled and quotes
        ' escaped. The share's path must then equal localFolderName exactly.
        FolderPath = New ManagementObjectSearcher("SELECT Name FROM Win32_share WHERE path ='" + localFolderName.Replace("\", "\\").Replace("'", "\'") + "'")

        Dim sharedFolder As ManagementObjectCollection = FolderPath.Get()

        ' Only the first share WMI returns is used, so when several shares expose the same folder
        ' the result follows WMI's ordering. With no share, an empty string is returned.
        If sharedFolder.Count <> 0 Then
            For Each share As ManagementObject In sharedFolder

                ' Resolved only once a share is found; it throws when the host has no IPv4
                ' address.
                Dim machineIp As String = ReturnMachineIP().ToString()

                unCpath = share("Name")

                ' VB literals have no escapes, so the prefix holds two backslashes and the
                ' separator one.
                unCpath = "\\" + machineIp + "\" + unCpath
                Return unCpath
            Next
        End If
        Return unCpath
    End Function

    ''' <summary>
    ''' Returns the first IPv4 entry in DNS resolution order and skips IPv6. It throws rather than
    ''' return Nothing, so callers need no null check.
    ''' </summary>
    Private Function ReturnMachineIP() As IPAddress
        Dim HostName As String = Dns.GetHostName
        Dim newIpAddress As IPHostEntry = Dns.GetHostEntry(HostName)
        Dim ipAddresses = newIpAddress.AddressList
        Dim ip As IPAddress = Nothing

        For Each newIp In ipAddresses

            If newIp.AddressFamily = AddressFamily.InterNetwork Then
                ip = newIp
                Exit For
            End If
        Next
        If IsNothing(ip) Then
            Throw New ApplicationException("You have no IP of Version 4.Server can not run witout it")
        Else
            Return ip
        End If

    End Function


    Protected Shared Sub ConfigForUSBTradeNet()
        pbolIsTS = SystemInformation.TerminalServerSession
        ' Path rewriting runs only for SQLite installs that are not in a terminal session.
        If CalnoRixRegReader.getDatabaseType = "SQLite" And Not pbolIsTS Then
            Dim strCurrentDir As String = Path.GetFullPath(My.Application.Info.DirectoryPath)
            ' The directory is normalized to one trailing separator before backslashes are
            ' doubled, so "C:\App" becomes "C:\\App\\". The settings below are rewritten whenever
            ' the registry's system directory differs from this doubled form.
            strCurrentDir = strCurrentDir.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar
            strCurrentDir = strCurrentDir.Replace("\", "\\")
            Dim objCCSetting As New CConfigSettings

            Dim strConfigLocation As String = objCCSetting.ConfigLocation

            Dim strMhxHome As String = Path.GetFullPath(My.Application.Info.DirectoryPath)
            ' Gives "C:\\App\\MHAccess\\" for the same folder. This doubled form is the value
            ' compared with and written into every file below.
            strMhxHome = strMhxHome.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + "\MHAccess\"
            strMhxHome = strMhxHome.Replace("\", "\\")

            If strCurrentDir <> CalnoRixRegReader.getSystemDirectory Then
                ' The suffixes are appended after doubling, so they keep single backslashes.
                objCCSetting.WriteSetting("//dbSettings//Configuration//withProperties[1]//@dbDirectory", strCurrentDir + "Database\", "dbSettings")
                objCCSetting.WriteSetting("TradEConnect_System_Directory", strCurrentDir, "appSettings")
                objCCSetting.WriteSetting("TradEConnect_XML_Directory", strCurrentDir + "XML\", "appSettings")
                objCCSetting.WriteSetting("TradEConnect_HTML_Directory", strCurrentDir + "HTML\", "appSettings")
                objCCSetting.WriteSetting("TradEConnect_Communication_Directory", strMhxHome, "appSettings")
                objCCSetting.WriteSetting("TradEConnect_ThirdPartySoftwareOne_Directory", strCurrentDir, "appSettings")
            End If

            Dim objReader As System.IO.StreamReader
            Dim objWriter As System.IO.StreamWriter
            objReader = New System.IO.StreamReader(My.Application.Info.DirectoryPath + "\MHAccess\snsjar\com\sns\mhx\props\mhx.properties")
            Dim strFileContent As String = objReader.ReadToEnd
            objReader.Close()
            ' "Mhx_home=" is 9 characters, so the old value starts right after it. With the key at
            ' 0 and "MHAccess" at 20, the span is 9..29, reaching two characters past "MHAccess"
            ' to cover a doubled separator. Replace then swaps every case-insensitive occurrence.
            Dim strOldPath As String = strFileContent.Substring(strFileContent.IndexOf("Mhx_home=") + 9, strFileContent.IndexOf("MHAccess") - strFileContent.IndexOf("Mhx_home=") + 1)
            If strOldPath <> strMhxHome Then
                objWriter = New System.IO.StreamWriter(My.Application.Info.DirectoryPath + "\MHAccess\snsjar\com\sns\mhx\props\mhx.properties", False)
                objWriter.Write(Replace(strFileContent, strOldPath, strMhxHome, , , CompareMethod.Text))
                objWriter.Close()
            End If

            objReader = New System.IO.StreamReader(My.Application.Info.DirectoryPath + "\MHAccess\mhx.ini")
            strFileContent = objReader.ReadToEnd
            objReader.Close()
            ' Same span rule keyed on the file's first "=": with "=" at 10 and "MHAccess" at 25,
            ' the substring covers 11..34.
            strOldPath = strFileContent.Substring(strFileContent.IndexOf("=") + 1, strFileContent.IndexOf("MHAccess") - strFileContent.IndexOf("=") + 9)
            If strOldPath <> strMhxHome Then
                objWriter = New System.IO.StreamWriter(My.Application.Info.DirectoryPath + "\MHAccess\mhx.ini", False)
                objWriter.Write(Replace(strFileContent, strOldPath, strMhxHome, , , CompareMethod.Text))
                objWriter.Close()
            End If

            Dim objDir As New System.IO.DirectoryInfo(My.Application.Info.DirectoryPath + "\MHAccess")
            For Each objFile As System.IO.FileInfo In objDir.GetFiles("*.pro")
                ' mhxgui.pro is left untouched. Other .pro files are patched only if they mention
                ' WorkingDir or ProfilePath, again taking the path after the file's first "=",
                ' with surrounding spaces trimmed before replacing.
                If Not objFile.FullName.Contains("mhxgui.pro") Then
                    objReader = New System.IO.StreamReader(objFile.FullName)
                    strFileContent = objReader.ReadToEnd
                    objReader.Close()
                    If strFileContent.Contains("WorkingDir") Or strFileContent.Contains("ProfilePath") Then
                        strOldPath = strFileContent.Substring(strFileContent.IndexOf("=") + 1, strFileContent.IndexOf("MHAccess") - strFileContent.IndexOf("=") + 9)
                        If strOldPath <> strMhxHome Then
                            objWriter = New System.IO.StreamWriter(objFile.FullName, False)
                            objWriter.Write(Replace(strFileContent, Trim(strOldPath), strMhxHome, , , CompareMethod.Text))
                            objWriter.Close()
                        End If
                    End If
                End If
            Next
            Dim blnModified As Boolean = False
            ' .lax files are edited line by line. Both the lax.dir and lax.root.install.dir values
            ' are set to the doubled MHAccess path, and each file is written only if a line
            ' changed. The flag is reset per file so one change does not force rewriting the next
            ' file.
            For Each objFile As System.IO.FileInfo In objDir.GetFiles("*.lax")
                Dim strContent() As String = System.IO.File.ReadAllLines(objFile.FullName)
                For I As Integer = 0 To strContent.Length - 1
                    If strContent(I).Contains("lax.dir=") Then
                        strOldPath = strContent(I).Substring(strContent(I).IndexOf("=") + 1)
                        If strOldPath <> strMhxHome Then
                            strContent(I) = "lax.dir=" + strMhxHome
                            blnModified = True
                        End If
                    End If
                    If strContent(I).Contains("lax.root.install.dir=") Then
                        strOldPath = strContent(I).Substring(strContent(I).IndexOf("=") + 1)
                        If strOldPath <> strMhxHome Then
                            strContent(I) = "lax.root.install.dir=" + strMhxHome
                            blnModified = True
                        End If
                    End If
                Next
                If blnModified Then
                    System.IO.File.WriteAllLines(objFile.FullName, strContent)
                End If
                blnModified = False
            Next

            ' Both streams are already closed, so this only drops the references.
            objReader = Nothing
            objWriter = Nothing
        End If
    End Sub
End Class
