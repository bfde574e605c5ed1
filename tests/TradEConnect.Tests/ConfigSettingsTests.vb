Imports System.Xml

''' <summary>CConfigSettings over a config file each test writes for itself.</summary>
Public Class ConfigSettingsTests
    Private Function NewConfig() As String
        Dim strPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".config")
        File.WriteAllText(strPath, "<?xml version=""1.0""?><configuration><appSettings>" &
                          "<add key=""TradEConnect_System_Directory"" value=""System\"" />" &
                          "<add key=""TradEConnect_XML_Directory"" value=""XML\"" /></appSettings></configuration>")
        Return strPath
    End Function

    <Fact>
    Public Sub ReadsWritesAndRemovesKeys()
        Dim strPath As String = NewConfig()
        Dim objConfig As New CConfigSettings(strPath)
        Assert.Equal("System\", objConfig.ReadSetting("TradEConnect_System_Directory", "appSettings"))

        objConfig.WriteSetting("TradEConnect_System_Directory", "Other\", "appSettings")
        objConfig.WriteSetting("TradEConnect_New_Key", "New", "appSettings")
        objConfig.RemoveSetting("TradEConnect_XML_Directory", "appSettings")

        Dim objReread As New CConfigSettings(strPath)
        Assert.Equal("Other\", objReread.ReadSetting("TradEConnect_System_Directory", "appSettings"))
        Assert.Equal("New", objReread.ReadSetting("TradEConnect_New_Key", "appSettings"))
        Assert.Null(objReread.ReadSetting("TradEConnect_XML_Directory", "appSettings", False))
        Assert.Throws(Of Exception)(Function() objReread.ReadSetting("TradEConnect_XML_Directory", "appSettings"))
    End Sub

    <Fact>
    Public Sub RefusesMissingSectionAndKey()
        Dim objConfig As New CConfigSettings(NewConfig())
        Assert.Throws(Of InvalidOperationException)(Function() objConfig.ReadSetting("x", "dbSettings"))
        Assert.Throws(Of InvalidOperationException)(Function() objConfig.WriteSetting("x", "y", "dbSettings"))
        Assert.Throws(Of Exception)(Function() objConfig.RemoveSetting("Missing_Key", "appSettings"))
    End Sub
End Class
