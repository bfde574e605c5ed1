Namespace Global.TradEConnectUC

    ''' <summary>The cached permit condition codes, keyed by CASCPermitCode.</summary>
    Public Class PermitApprovalCodeMgr
        Inherits BusinessMgr(Of PermitApprovalCodeMgr, PermitApprovalCode)
    End Class
End Namespace
