Namespace Global.TradEConnectUC

    ''' <summary>A party or trader (ttec_party_trader, the profile the panels caption "UEN"), keyed by InhouseShortCode.</summary>
    Public Class PartyTrader
        Inherits BusinessBase

        Public Sub New()
            Me.New("ttec_party_trader")
        End Sub

        Protected Sub New(ByVal strTable As String)
            MyBase.New(strTable, "Inhouse_Short_Code")
            Rename("IBG_Indicator", "InterBankGiroIndicator")
        End Sub

        Public Property InhouseShortCode As String
        Public Property CompanyCRNumber As String
        Public Property CompanyName1 As String
        Public Property CompanyName2 As String
        Public Property CompanyName3 As String
        Public Property CompanyAddress1 As String
        Public Property CompanyAddress2 As String
        Public Property CompanyAddress3 As String
        Public Property MeIndicator As Boolean
        Public Property BGIndicator As String
        Public Property InterBankGiroIndicator As Boolean
        Public Property SeaCarrierIndicator As Boolean
        Public Property AirCarrierIndicator As Boolean
        Public Property ConsigneeIndicator As Boolean
        Public Property ImporterIndicator As Boolean
        Public Property ExporterIndicator As Boolean
        Public Property SupplierManufacturerIndicator As Boolean
        Public Property ClaimantIndicator As Boolean
        Public Property EndUserIndicator As Boolean
        Public Property FreightForwarderIndicator As Boolean
        Public Property SupplierImporterRelationship As String
        Public Property SupplierManufacturerCode As String
        Public Property ContactPersonTitle As String
        Public Property ContactPersonName1 As String
        Public Property ContactPersonName2 As String
        Public Property ContactPersonName3 As String
        Public Property ContactPersonNationality As String
        Public Property ContactPersonICNumber As String
        Public Property ContactPersonTelephoneNumber As String
        Public Property ContactPersonHandphoneNumber As String
        Public Property ContactPersonFaxNumber As String
        Public Property ContactPersonMailbox As String
        Public Property ContactPersonEmail As String
        Public Property Remarks As String

        ''' <summary>The edit form of a UEN Party/Trader Profile: adds or updates the record it is given.</summary>
        Public Class frmPartyTrader
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            Public Sub New(ByVal objRecord As PartyTrader)
                MyBase.New("UEN Party/Trader Profile", objRecord, New String() {"InhouseShortCode"})
            End Sub
        End Class
    End Class
End Namespace
