' Placeholder (owned by issue 7): ItemCASCProductAdditional, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class ItemCASCProductAdditional
    End Class
End Namespace
