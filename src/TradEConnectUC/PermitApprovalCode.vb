Namespace Global.TradEConnectUC

    ''' <summary>A permit condition code (ttec_permit_approval_code), keyed by CASCPermitCode.</summary>
    Public Class PermitApprovalCode
        Inherits BusinessBase

        Public Sub New()
            MyBase.New("ttec_permit_approval_code", "CASC_Permit_Code")
        End Sub

        Public Property CASCPermitCode As String
        Public Property CASCPermitCondition As String
    End Class
End Namespace
