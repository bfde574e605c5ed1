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

    <Fact>
    Public Sub FirstRunConfigurationLeavesOneCompanyRowReadFirst()
        Dim strCRNumber As String = Guid.NewGuid().ToString("N").Substring(0, 20)
        Dim objFirst As Configurations
        Try
            Using frmConfig As New Global.Configuration.frmSystemConfiguration(New TradEConnectUC.Configuration)
                Dim txtFields() As System.Windows.Forms.TextBox = frmConfig.Controls.OfType(Of System.Windows.Forms.TextBox)().ToArray()
                txtFields(0).Text = strCRNumber
                txtFields(1).Text = "One Company"
                frmConfig.Show()
                CType(frmConfig.AcceptButton, System.Windows.Forms.Button).PerformClick()
            End Using
            Assert.Equal(0L, DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_configuration_code WHERE Company_CR_Number = @p0", ""))
            ' frmMain.12's support mail names the first configuration's company.
            objFirst = New Configurations(True)
            Assert.NotEqual("", objFirst(0).CompanyName1)
        Finally
            ' The other tests read the first run's blank row: it is put back.
            DBHelper.ExecuteNonQuery("INSERT OR IGNORE INTO ttec_configuration_code (Company_CR_Number, Company_Name_1, Company_Name_2, GST_Rate) VALUES (@p0, @p0, @p0, @p1)", "", "9")
            DBHelper.ExecuteNonQuery("DELETE FROM ttec_configuration_code WHERE Company_CR_Number = @p0", strCRNumber)
        End Try
    End Sub
End Class
