Imports TradEConnectDC

''' <summary>The audit trail and the error log every job writes to.</summary>
Public Class LogTests
    Public Sub New()
        DBHelper.EnsureDatabase()
    End Sub

    <Fact>
    Public Sub WritesAnAuditRowAndAnErrorRow()
        Dim strText As String = Guid.NewGuid().ToString()
        Dim objReports As New CalnoRix.Reports.Reports()
        objReports.Write_Audit_Trail("CR1", "USER1", "TradeConnect Login", strText)
        Assert.Equal("TradeConnect Login", DBHelper.ExecuteScalar("SELECT Module_Name FROM ttec_audit_trail WHERE Description = @p0 AND UserID = @p1", strText, "USER1"))

        ErrorDatabase.LogException(New CalnoRix.Utilities.CalnoRixException(strText))
        Assert.Equal("CalnoRix.Utilities.CalnoRixException", DBHelper.ExecuteScalar("SELECT Error_Type FROM ttec_error_log WHERE Error_Message = @p0", strText))
    End Sub
End Class
