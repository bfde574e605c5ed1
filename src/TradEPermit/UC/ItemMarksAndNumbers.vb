' Placeholder (owned by issue 7): ItemMarksAndNumbers, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class ItemMarksAndNumbers
    End Class
End Namespace
