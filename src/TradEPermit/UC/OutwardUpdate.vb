' Placeholder (owned by issue 7): OutwardUpdate, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class OutwardUpdate
        Public Property Outward As Object
        Public Property OutwardUpdate As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
