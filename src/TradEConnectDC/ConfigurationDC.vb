' Placeholder (owned by issue 3): ConfigurationDC, with only the members its callers use
Namespace Global.TradEConnectDC

    Public Class ConfigurationDC
    End Class
End Namespace
