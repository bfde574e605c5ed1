' Placeholder (owned by issue 6): SingaporePlaceDC, with only the members its callers use
Namespace Global.TradEConnectDC

    Public Class SingaporePlaceDC
        Public Property LoadProxy As Object
    End Class
End Namespace
