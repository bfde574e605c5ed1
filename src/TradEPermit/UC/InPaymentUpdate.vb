' Placeholder (owned by issue 7): InPaymentUpdate, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class InPaymentUpdate
        Public Property InPayment As Object
        Public Property InPaymentUpdate As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
