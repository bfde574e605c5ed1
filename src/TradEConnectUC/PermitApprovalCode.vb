' Placeholder (owned by issue 6): PermitApprovalCode, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Partial Class PermitApprovalCode
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Public Property CASCPermitCode As Object
        Public Property CASCPermitCondition As Object
        Public Function Delete(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
