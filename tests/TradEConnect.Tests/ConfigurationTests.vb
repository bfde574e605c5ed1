Imports TradEConnectDC

''' <summary>The system configuration as frmMain.FormLoad FillSystemConfiguration reads it at the start.</summary>
Public Class ConfigurationTests
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so this constructor makes sure the
    ''' database exists before either test reads or writes configuration rows.
    ''' </summary>
    Public Sub New()
        DBHelper.EnsureDatabase()
    End Sub

    <Fact>
    Public Sub TheStartReadsTheGSTRateOfTheFirstRunConfiguration()
        Using frm As New frmMain
            ' FillSystemConfiguration is not public, so it is called through reflection with an
            ' empty string as its one argument.
            GetType(frmMain).GetMethod("FillSystemConfiguration", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, New Object() {""})
        End Using
        ' This expects the first-run row with GST rate 9, which the other test puts back in its
        ' Finally block.
        Assert.Equal("GST Rate: 9%", AppPublicVariables.pstrGSTRate)
    End Sub

    <Fact>
    Public Sub FirstRunConfigurationLeavesOneCompanyRowReadFirst()
        ' A random 20-character CR number keeps the saved row apart from every other row, so the
        ' Finally block can delete just that row.
        Dim strCRNumber As String = Guid.NewGuid().ToString("N").Substring(0, 20)
        Dim objFirst As TradEConnectUC.Configurations
        Try
            Using frmConfig As New Global.Configuration.frmSystemConfiguration(New TradEConnectUC.Configuration)
                ' The text boxes are picked by their order in Controls: the first takes the CR
                ' number and the second the company name.
                Dim txtFields() As System.Windows.Forms.TextBox = frmConfig.Controls.OfType(Of System.Windows.Forms.TextBox)().ToArray()
                txtFields(0).Text = strCRNumber
                txtFields(1).Text = "One Company"
                frmConfig.Show()
                ' PerformClick raises Click only on a button that can be selected, which needs a
                ' visible form, so the form is shown first.
                CType(frmConfig.AcceptButton, System.Windows.Forms.Button).PerformClick()
            End Using
            ' After the save, no row with a blank CR number is left, because the first-run row has
            ' been replaced.
            Assert.Equal(0L, DBHelper.ExecuteScalar("SELECT COUNT(*) FROM ttec_configuration_code WHERE Company_CR_Number = @p0", ""))
            ' frmMain.LinksAndSupport's support mail names the first configuration's company.
            objFirst = New TradEConnectUC.Configurations(True)
            Assert.NotEqual("", objFirst(0).CompanyName1)
        Finally
            ' The other tests read the first run's blank row: it is put back.
            DBHelper.ExecuteNonQuery("INSERT OR IGNORE INTO ttec_configuration_code (Company_CR_Number, Company_Name_1, Company_Name_2, GST_Rate) VALUES (@p0, @p0, @p0, @p1)", "", "9")
            ' The delete matches only this test's random CR number, so it never removes the blank
            ' row put back just above it.
            DBHelper.ExecuteNonQuery("DELETE FROM ttec_configuration_code WHERE Company_CR_Number = @p0", strCRNumber)
        End Try
    End Sub
End Class
