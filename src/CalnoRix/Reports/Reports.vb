Imports TradEConnectDC

Namespace Global.CalnoRix.Reports

    ''' <summary>The audit trail: one row in ttec_audit_trail for each action a user takes.</summary>
    Public Class Reports
        Public Sub Write_Audit_Trail(ByVal strCRNumber As String, ByVal strUserID As String, ByVal strModuleName As String, ByVal strDescription As String)
            DBHelper.ExecuteNonQuery("INSERT INTO ttec_audit_trail (CRNumber, UserID, Module_Name, Description, Audit_DateTime, HostName) " & _
                "VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", strCRNumber, strUserID, strModuleName, strDescription, Now, _
                Environment.MachineName)
        End Sub
    End Class
End Namespace
