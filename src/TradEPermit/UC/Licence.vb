' Placeholder (owned by issue 7): Licence, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class Licence
    End Class
End Namespace
