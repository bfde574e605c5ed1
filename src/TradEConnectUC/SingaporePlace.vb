' Placeholder (owned by issue 6): SingaporePlace, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Partial Class SingaporePlace
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Public Function Delete(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property EffectiveDate As Object
        Public Property ExpiryDate As Object
        Public Property InhouseShortCode As Object
        Public Function LoadRecord(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property PlaceCategory As Object
        Public Property PlaceCode As Object
        Public Property PlaceDescription As Object
        Public Property PlaceNameAddress1 As Object
        Public Property PlaceNameAddress2 As Object
        Public Property PlaceNameAddress3 As Object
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
