' Placeholder (owned by issue 7): HeaderCustomsProcessingCode, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class HeaderCustomsProcessingCode
    End Class
End Namespace
