' Placeholder (owned by issue 6): ProhibitionOrderType, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Partial Class ProhibitionOrderType
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Public Function Delete(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property POTypeCode As Object
        Public Property POTypeDescription As Object
    End Class
End Namespace
