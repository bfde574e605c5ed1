Imports TradEConnectDC

''' <summary>The system configuration as frmMain.5 FillSystemConfiguration reads it at the start.</summary>
Public Class ConfigurationTests
    Public Sub New()
        DBHelper.EnsureDatabase()
    End Sub

    <Fact>
    Public Sub TheStartReadsTheGSTRateOfTheFirstRunConfiguration()
        Using frm As New frmMain
            GetType(frmMain).GetMethod("FillSystemConfiguration", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, New Object() {""})
        End Using
        Assert.Equal("GST Rate: 9%", AppPublicVariables.pstrGSTRate)
    End Sub
End Class
