' Placeholder (owned by issue 6): the code-table record, only the members the update forms call.
Namespace Global.TradEConnectUC
    Public Class SingaporePlace
        Public Property ReleaseNumber As Object
        Public Property ReleaseDate As Object
        Public Property ReferenceID As Object
        Public Property PreviousReleaseNumber As Object
        Public Property PreviousReleaseDate As Object
        Public Property PlaceNameAddress3 As Object
        Public Property PlaceNameAddress2 As Object
        Public Property PlaceNameAddress1 As Object
        Public Property PlaceDescription As Object
        Public Property PlaceCode As Object
        Public Property PlaceCategory As Object
        Public Property InhouseShortCode As Object
        Public Property ExpiryDate As Object
        Public Property EffectiveDate As Object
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
