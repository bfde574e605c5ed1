' Placeholder (owned by issue 6): the code-table record, only the members the update forms call.
Namespace Global.TradEConnectUC
    Public Class CASCProductLinkHS
        Public Property TranshipmentIndicator As Object
        Public Property TPControlDepartement As Object
        Public Property TPCDDescription As Object
        Public Property ReleaseNumber As Object
        Public Property ReleaseDate As Object
        Public Property ReferenceID As Object
        Public Property PreviousReleaseNumber As Object
        Public Property PreviousReleaseDate As Object
        Public Property InhouseShortCode As Object
        Public Property ImportIndicator As Object
        Public Property IMControlDepartement As Object
        Public Property IMCDDescription As Object
        Public Property ExportIndicator As Object
        Public Property ExpiryDate As Object
        Public Property EffectiveDate As Object
        Public Property EXControlDepartement As Object
        Public Property EXCDDescription As Object
        Public Property Description1 As Object
        Public Property CASCProductUOM As Object
        Public Property CASCProductQuantity As Object
        Public Property CASCProductCode As Object
        Public Sub LoadRecord()
            Throw New NotImplementedException("Pending")
        End Sub
        Public Function Save() As Boolean
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Update() As Boolean
            Throw New NotImplementedException("Pending")
        End Function
        Public Function Delete() As Boolean
            Throw New NotImplementedException("Pending")
        End Function
    End Class
End Namespace
