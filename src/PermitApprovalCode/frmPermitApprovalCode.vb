Namespace Global.PermitApprovalCode

    ''' <summary>The edit form of a Permit Condition Code: adds or updates the record it is given.</summary>
    Public Class frmPermitApprovalCode
        Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

        Public Sub New(ByVal objRecord As TradEConnectUC.PermitApprovalCode)
            MyBase.New("Permit Condition Code", objRecord, New String() {"CASCPermitCode"})
        End Sub
    End Class
End Namespace
