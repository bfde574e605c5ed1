Namespace Global.TradEPermit.UC

    Public Class Party
        Inherits PermitRecord

        Public Property CRNumber As String
        Public Property CityName As String
        Public Property CountryCode As String
        Public Property CountrySubentity As String
        Public Property CountrySubentityCode As String
        Public Property ICNumber As String
        Public Property JobNumber As String
        Public Property Name1 As String
        Public Property PartyAddress1 As String
        Public Property PartyAddress2 As String
        Public Property PartyAddress3 As String
        Public Property PartyCRNumber As String
        Public Property PartyName1 As String
        Public Property PartyName2 As String
        Public Property PartyName3 As String
        Public Property PostalZone As String
        Public Property TelephoneNumber As String
        Public Property Type As String
        Public Property UserID As String

        Public Sub New()
        End Sub

        ''' <summary>strKey (job number, CR number, user ID and party type run together) names the party; the callers set each field.</summary>
        Public Sub New(ByVal strKey As String)
        End Sub
    End Class
End Namespace
