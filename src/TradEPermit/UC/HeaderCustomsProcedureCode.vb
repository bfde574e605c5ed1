' Placeholder (owned by issue 7): HeaderCustomsProcedureCode, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class HeaderCustomsProcedureCode
    End Class
End Namespace
