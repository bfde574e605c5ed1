Imports TradEConnectDC
Imports TradEConnectUC

''' <summary>The system configuration as frmMain.5 FillSystemConfiguration and the first-run check read it.</summary>
Public Class ConfigurationTests
    Public Sub New()
        DBHelper.EnsureDatabase()
    End Sub

    <Fact>
    Public Sub FirstRunConfigurationHasNoCompanyAndAGSTRate()
        Dim objConfig As TradEConnectShared.Interfaces.IConfiguration = New ConfigurationDC()
        Dim strConfig As TradEConnectShared.Structures.structConfiguration = objConfig.LoadRecord("")
        Assert.Equal("GST Rate: 9%", "GST Rate: " & strConfig.GSTRate & "%")
        Assert.True(ConfigurationMgr.GetInstance.Count > 0)
    End Sub

    <Fact>
    Public Sub SavedConfigurationLoadsByCRNumber()
        Dim strCRNumber As String = Guid.NewGuid().ToString("N")
        Dim objNew As New TradEConnectUC.Configuration(strCRNumber)
        objNew.CompanyName1 = "Company"
        objNew.GSTRate = "8"
        objNew.Save()
        objNew.CommunicationDirectory = "/opt/mhaccess/"
        objNew.Update()

        Dim objConfig As New TradEConnectUC.Configuration(strCRNumber)
        objConfig.LoadRecord()
        Assert.Equal("Company", objConfig.CompanyName1)
        Assert.Equal("/opt/mhaccess/", objConfig.CommunicationDirectory)
        Assert.Equal("8", New ConfigurationDC().LoadRecord(strCRNumber).GSTRate)
        Assert.Contains(New Configurations(True).Cast(Of TradEConnectUC.Configuration)(), Function(c) c.CompanyCRNumber = strCRNumber)
    End Sub
End Class
