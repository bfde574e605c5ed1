' Placeholder (owned by issue 3): ConfigurationMgr, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class ConfigurationMgr
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Count As Object
        Public Shared Property GetInstance As Object
    End Class
End Namespace
