' Placeholder (owned by issue 7): Party, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class Party
        Public Property CRNumber As Object
        Public Property CityName As Object
        Public Property CountryCode As Object
        Public Property CountrySubentity As Object
        Public Property CountrySubentityCode As Object
        Public Property ICNumber As Object
        Public Property JobNumber As Object
        Public Property Name1 As Object
        Public Property PartyAddress1 As Object
        Public Property PartyAddress2 As Object
        Public Property PartyAddress3 As Object
        Public Property PartyCRNumber As Object
        Public Property PartyName1 As Object
        Public Property PartyName2 As Object
        Public Property PartyName3 As Object
        Public Property PostalZone As Object
        Public Property TelephoneNumber As Object
        Public Property Type As Object
        Public Property UserID As Object
        Public Sub New()
        End Sub
        Public Sub New(ParamArray args() As Object)
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
