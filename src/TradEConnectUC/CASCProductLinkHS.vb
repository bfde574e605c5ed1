' Placeholder (owned by issue 6): CASCProductLinkHS, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class CASCProductLinkHS
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Public Property CASCProductCode As Object
        Public Property CASCProductQuantity As Object
        Public Property CASCProductUOM As Object
        Public Function Delete(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Description1 As Object
        Public Property EXCDDescription As Object
        Public Property EXControlDepartement As Object
        Public Property EffectiveDate As Object
        Public Property ExpiryDate As Object
        Public Property ExportIndicator As Object
        Public Property IMCDDescription As Object
        Public Property IMControlDepartement As Object
        Public Property ImportIndicator As Object
        Public Property InhouseShortCode As Object
        Public Function LoadRecord(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property PreviousReleaseDate As Object
        Public Property PreviousReleaseNumber As Object
        Public Property ReferenceID As Object
        Public Property ReleaseDate As Object
        Public Property ReleaseNumber As Object
        Public Function Save(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property TPCDDescription As Object
        Public Property TPControlDepartement As Object
        Public Property TranshipmentIndicator As Object
        Public Function Update(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
