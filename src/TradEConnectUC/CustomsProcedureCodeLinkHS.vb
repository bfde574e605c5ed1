' Placeholder (owned by issue 6): CustomsProcedureCodeLinkHS, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class CustomsProcedureCodeLinkHS
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Public Property AdditionalProcedureCode As Object
        Public Property CustomsProcedureCode As Object
        Public Function CustomsProcessingCodeLinkHSs(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Delete(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property Description As Object
        Public Property EffectiveDate As Object
        Public Property ExpiryDate As Object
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
        Public Function Update(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
