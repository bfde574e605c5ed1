Imports System.IO
Imports System.Reflection

Namespace Global.CalnoRix.Utilities

    ''' <summary>
    ''' The program's settings, read from its own TradEConnect.exe.config: appSettings keys TradEConnect_* and
    ''' dbSettings/Configuration/withProperties/@dbDirectory, as ConfigForUSBTradeNet and CConfigSettings write them.
    ''' A relative directory is taken from the program's folder; every directory is returned with a trailing separator.
    ''' </summary>
    Public Class CalnoRixRegReader
        Public Shared isUsingDBExtPath As Boolean = False
        Public Shared DBExtPath As String = ""

        ''' <summary>The config file read: the program's own TradEConnect.exe.config.</summary>
        Private Shared ReadOnly ConfigFile As String = Path.Combine(ProgramDirectory(), "TradEConnect.exe.config")

        Public Shared Function ProgramDirectory() As String
            Return Path.GetDirectoryName(GetType(CalnoRixRegReader).Assembly.Location)
        End Function

        Private Shared Function ReadAppSetting(ByVal strKey As String) As String
            Return New Global.TradEConnect.CConfigSettings(ConfigFile).ReadSetting(strKey, "appSettings")
        End Function

        Private Shared Function ToDirectory(ByVal strValue As String) As String
            Dim strDir As String = strValue.Replace("\"c, Path.DirectorySeparatorChar)
            strDir = Path.GetFullPath(Path.Combine(ProgramDirectory(), strDir))
            If Not strDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then strDir &= Path.DirectorySeparatorChar
            Return strDir
        End Function

        Public Shared Function getDatabaseType() As String
            Return ReadAppSetting("TradEConnect_Database_Type")
        End Function

        Public Shared Function getDatabaseIsLocal() As Boolean
            Return CBool(ReadAppSetting("TradEConnect_Database_IsLocal"))
        End Function

        Public Shared Function getDatabaseName() As String
            Return ReadAppSetting("TradEConnect_Database_Name")
        End Function

        Public Shared Function getSystemDirectory() As String
            Return ToDirectory(ReadAppSetting("TradEConnect_System_Directory"))
        End Function

        Public Shared Function getXMLDirectory() As String
            Return ToDirectory(ReadAppSetting("TradEConnect_XML_Directory"))
        End Function

        Public Shared Function getHTMLDirectory() As String
            Return ToDirectory(ReadAppSetting("TradEConnect_HTML_Directory"))
        End Function

        ''' <summary>The database folder; an account's DBExtPath replaces it once login has set it.</summary>
        Public Shared Function getDatabaseDirectory() As String
            If isUsingDBExtPath AndAlso DBExtPath <> "" Then Return ToDirectory(DBExtPath)
            Dim objDoc As New Xml.XmlDocument()
            objDoc.Load(ConfigFile)
            Return ToDirectory(objDoc.SelectSingleNode("//dbSettings/Configuration/withProperties[1]/@dbDirectory").Value)
        End Function

        Public Shared Function getUsefulLink(ByVal strKey As String) As String
            Return ReadAppSetting(strKey)
        End Function

        ''' <summary>The connection string of the configured database: the SQLite file, or the SQL Server catalogue.</summary>
        Public Shared Function getConnString(ByVal strDatabaseType As String, ByVal strDatabaseName As String) As String
            If strDatabaseName = "" Then strDatabaseName = getDatabaseName()
            If strDatabaseType = CalnoRixConstant.DatabaseType.SQLite Then
                Return "Data Source=" & getDatabaseDirectory() & strDatabaseName & ".db3;Version=3;"
            End If
            Return String.Format(ReadAppSetting("TradEConnect_SQLServer_ConnString"), strDatabaseName)
        End Function
    End Class
End Namespace
