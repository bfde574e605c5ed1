' Placeholder (owned by issue 6): UENPartyTrader, with only the members its callers use
Namespace Global.TradEConnectUC

    Public Partial Class UENPartyTrader
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)
        Public Property AirCarrierIndicator As Object
        Public Property BGIndicator As Object
        Public Property ClaimantIndicator As Object
        Public Property CompanyAddress1 As Object
        Public Property CompanyAddress2 As Object
        Public Property CompanyAddress3 As Object
        Public Property CompanyCRNumber As Object
        Public Property CompanyName1 As Object
        Public Property CompanyName2 As Object
        Public Property CompanyName3 As Object
        Public Property ConsigneeIndicator As Object
        Public Property ContactPersonEmail As Object
        Public Property ContactPersonFaxNumber As Object
        Public Property ContactPersonHandphoneNumber As Object
        Public Property ContactPersonICNumber As Object
        Public Property ContactPersonMailbox As Object
        Public Property ContactPersonName1 As Object
        Public Property ContactPersonName2 As Object
        Public Property ContactPersonName3 As Object
        Public Property ContactPersonNationality As Object
        Public Property ContactPersonTelephoneNumber As Object
        Public Property ContactPersonTitle As Object
        Public Function Delete(ParamArray args() As Object) As Object
            Throw New NotImplementedException("Pending")
        End Function
        Public Property EndUserIndicator As Object
        Public Property ExporterIndicator As Object
        Public Property FreightForwarderIndicator As Object
        Public Property ImporterIndicator As Object
        Public Property InhouseShortCode As Object
        Public Property InterBankGiroIndicator As Object
        Public Property MeIndicator As Object
        Public Property Remarks As Object
        Public Property SeaCarrierIndicator As Object
        Public Property SupplierImporterRelationship As Object
        Public Property SupplierManufacturerCode As Object
        Public Property SupplierManufacturerIndicator As Object
    End Class
End Namespace
