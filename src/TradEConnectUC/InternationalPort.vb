' Placeholder (owned by issue 6): InternationalPort, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Partial Class InternationalPort
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Public Function Delete(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property EffectiveDate As Object
        Public Property ExpiryDate As Object
        Public Function LoadRecord(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property POBothIndicator As Object
        Public Property PODescription As Object
        Public Property POExportIndicator As Object
        Public Property POImportIndicator As Object
        Public Property PortCode As Object
        Public Property PortName As Object
        Public Property PreviousReleaseDate As Object
        Public Property PreviousReleaseNumber As Object
        Public Property ReferenceID As Object
        Public Property ReleaseDate As Object
        Public Property ReleaseNumber As Object
        Public Function Save(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Update(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
