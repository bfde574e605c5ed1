' Placeholder (owned by issue 7): Item, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class Item
    End Class
End Namespace
