' Placeholder (owned by issue 6): CustomsProcedureCodeLinkHSMgr, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class CustomsProcedureCodeLinkHSMgr
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException("Pending")
        End Function
        Public Shared Property GetInstance As Object
        Public Function Item(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
