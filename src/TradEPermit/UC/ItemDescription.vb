' Placeholder (owned by issue 7): ItemDescription, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class ItemDescription
    End Class
End Namespace
