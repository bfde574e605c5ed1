' Placeholder (owned by issue 6): frmPermitApprovalCode, with only the members its callers use
Namespace Global.TradEConnectUC

    Partial Public Class PermitApprovalCode
        Public Class frmPermitApprovalCode
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
