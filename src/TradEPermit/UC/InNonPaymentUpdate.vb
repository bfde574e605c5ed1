' Placeholder (owned by issue 7): InNonPaymentUpdate, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class InNonPaymentUpdate
        Public Property InNonPayment As Object
        Public Property InNonPaymentUpdate As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
