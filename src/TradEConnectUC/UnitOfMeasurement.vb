' Placeholder (owned by issue 6): UnitOfMeasurement, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Partial Class UnitOfMeasurement
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Public Function Delete(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property UOMCode As Object
        Public Property UOMDescription As Object
    End Class
End Namespace
