' Placeholder (owned by issue 7): TradeNetMessage, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class TradeNetMessage
        Public Property JobNumber As Object
        Public Function LoadRecord(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
