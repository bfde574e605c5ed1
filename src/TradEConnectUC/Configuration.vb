' Placeholder (owned by issue 3): Configuration, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Class Configuration
        Public Property CommunicationDirectory As Object
        Public Property CompanyCRNumber As Object
        Public Function LoadRecord(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Update(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
