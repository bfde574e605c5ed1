' Placeholder (owned by issue 6): CASCProduct, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class CASCProduct
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
    End Class
End Namespace
