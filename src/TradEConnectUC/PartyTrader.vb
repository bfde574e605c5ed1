Namespace Global.TradEConnectUC

    ''' <summary>A party or trader (ttec_party_trader, the profile the panels caption "UEN"), keyed by InhouseShortCode.</summary>
    Public Class PartyTrader
        Inherits BusinessBase

        ''' <summary>
        ''' The public constructor fixes the table to ttec_party_trader and leaves everything else
        ''' to the protected overload, so the column rename below is applied on this path too.
        ''' </summary>
        Public Sub New()
            Me.New("ttec_party_trader")
        End Sub

        ''' <summary>
        ''' Lets a derived class point the same field set at another table. The key column
        ''' Inhouse_Short_Code and the IBG_Indicator rename are applied whichever table name is
        ''' passed.
        ''' </summary>
        Protected Sub New(ByVal strTable As String)
            ' VB requires the base constructor to run first, so the table and key column are
            ' registered before Rename is called.
            MyBase.New(strTable, "Inhouse_Short_Code")
            ' Pairs the column IBG_Indicator with the property InterBankGiroIndicator. That
            ' property's name does not follow its column name the way the others do, as
            ' Inhouse_Short_Code does for InhouseShortCode.
            Rename("IBG_Indicator", "InterBankGiroIndicator")
        End Sub

        ''' <summary>
        ''' This is the key of the record and of the edit form below. Like every String field here,
        ''' it is Nothing until assigned.
        ''' </summary>
        Private mstrInhouseShortCode As String
        Public Property InhouseShortCode() As String
            Get
                Return mstrInhouseShortCode
            End Get
            Set(ByVal Value As String)
                mstrInhouseShortCode = Value
            End Set
        End Property
        ''' <summary>
        ''' CompanyCRNumber is a plain field here, not the key. The key is InhouseShortCode, so this
        ''' class does not stop two profiles from carrying the same CR number.
        ''' </summary>
        Private mstrCompanyCRNumber As String
        Public Property CompanyCRNumber() As String
            Get
                Return mstrCompanyCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCompanyCRNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' The company name is split over three fields, CompanyName1 to CompanyName3, each set and
        ''' read on its own. This class neither joins nor trims them.
        ''' </summary>
        Private mstrCompanyName1 As String
        Public Property CompanyName1() As String
            Get
                Return mstrCompanyName1
            End Get
            Set(ByVal Value As String)
                mstrCompanyName1 = Value
            End Set
        End Property
        Private mstrCompanyName2 As String
        Public Property CompanyName2() As String
            Get
                Return mstrCompanyName2
            End Get
            Set(ByVal Value As String)
                mstrCompanyName2 = Value
            End Set
        End Property
        Private mstrCompanyName3 As String
        Public Property CompanyName3() As String
            Get
                Return mstrCompanyName3
            End Get
            Set(ByVal Value As String)
                mstrCompanyName3 = Value
            End Set
        End Property
        ''' <summary>
        ''' The address follows the same three-part pattern as the name, with no joining or
        ''' validation in this class.
        ''' </summary>
        Private mstrCompanyAddress1 As String
        Public Property CompanyAddress1() As String
            Get
                Return mstrCompanyAddress1
            End Get
            Set(ByVal Value As String)
                mstrCompanyAddress1 = Value
            End Set
        End Property
        Private mstrCompanyAddress2 As String
        Public Property CompanyAddress2() As String
            Get
                Return mstrCompanyAddress2
            End Get
            Set(ByVal Value As String)
                mstrCompanyAddress2 = Value
            End Set
        End Property
        Private mstrCompanyAddress3 As String
        Public Property CompanyAddress3() As String
            Get
                Return mstrCompanyAddress3
            End Get
            Set(ByVal Value As String)
                mstrCompanyAddress3 = Value
            End Set
        End Property
        ''' <summary>
        ''' MeIndicator, like the other Boolean indicators, defaults to False. A freshly built
        ''' profile therefore claims no role until a flag is set.
        ''' </summary>
        Private mbolMeIndicator As Boolean
        Public Property MeIndicator() As Boolean
            Get
                Return mbolMeIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolMeIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' Unlike its neighbours, BGIndicator holds a String rather than a Boolean. Any text may be
        ''' stored, and a missing value is Nothing rather than False.
        ''' </summary>
        Private mstrBGIndicator As String
        Public Property BGIndicator() As String
            Get
                Return mstrBGIndicator
            End Get
            Set(ByVal Value As String)
                mstrBGIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' Holds the value of the IBG_Indicator column, mapped to this name by the Rename call in
        ''' the constructor.
        ''' </summary>
        Private mbolInterBankGiroIndicator As Boolean
        Public Property InterBankGiroIndicator() As Boolean
            Get
                Return mbolInterBankGiroIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolInterBankGiroIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' The carrier and role indicators from here to FreightForwarderIndicator are independent
        ''' flags. Nothing here makes them exclusive, so a party may be consignee, importer and
        ''' exporter at once.
        ''' </summary>
        Private mbolSeaCarrierIndicator As Boolean
        Public Property SeaCarrierIndicator() As Boolean
            Get
                Return mbolSeaCarrierIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolSeaCarrierIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' AirCarrierIndicator sits beside SeaCarrierIndicator as its own flag, so a party may be
        ''' marked as both carrier types or neither.
        ''' </summary>
        Private mbolAirCarrierIndicator As Boolean
        Public Property AirCarrierIndicator() As Boolean
            Get
                Return mbolAirCarrierIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolAirCarrierIndicator = Value
            End Set
        End Property
        Private mbolConsigneeIndicator As Boolean
        Public Property ConsigneeIndicator() As Boolean
            Get
                Return mbolConsigneeIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolConsigneeIndicator = Value
            End Set
        End Property
        Private mbolImporterIndicator As Boolean
        Public Property ImporterIndicator() As Boolean
            Get
                Return mbolImporterIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolImporterIndicator = Value
            End Set
        End Property
        Private mbolExporterIndicator As Boolean
        Public Property ExporterIndicator() As Boolean
            Get
                Return mbolExporterIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolExporterIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' SupplierManufacturerIndicator marks the role, while SupplierManufacturerCode further
        ''' down holds a code as text. Nothing here requires the code when the flag is set or clears
        ''' it when the flag is cleared.
        ''' </summary>
        Private mbolSupplierManufacturerIndicator As Boolean
        Public Property SupplierManufacturerIndicator() As Boolean
            Get
                Return mbolSupplierManufacturerIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolSupplierManufacturerIndicator = Value
            End Set
        End Property
        Private mbolClaimantIndicator As Boolean
        Public Property ClaimantIndicator() As Boolean
            Get
                Return mbolClaimantIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolClaimantIndicator = Value
            End Set
        End Property
        Private mbolEndUserIndicator As Boolean
        Public Property EndUserIndicator() As Boolean
            Get
                Return mbolEndUserIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolEndUserIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' This is the last of the Boolean role flags. Every one of them is False on a new object
        ''' until set.
        ''' </summary>
        Private mbolFreightForwarderIndicator As Boolean
        Public Property FreightForwarderIndicator() As Boolean
            Get
                Return mbolFreightForwarderIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolFreightForwarderIndicator = Value
            End Set
        End Property
        ''' <summary>
        ''' This relationship is free text in this class, and no allowed values are checked here.
        ''' </summary>
        Private mstrSupplierImporterRelationship As String
        Public Property SupplierImporterRelationship() As String
            Get
                Return mstrSupplierImporterRelationship
            End Get
            Set(ByVal Value As String)
                mstrSupplierImporterRelationship = Value
            End Set
        End Property
        Private mstrSupplierManufacturerCode As String
        Public Property SupplierManufacturerCode() As String
            Get
                Return mstrSupplierManufacturerCode
            End Get
            Set(ByVal Value As String)
                mstrSupplierManufacturerCode = Value
            End Set
        End Property
        ''' <summary>
        ''' The contact person fields hold text with no format checks in this class.
        ''' </summary>
        Private mstrContactPersonTitle As String
        Public Property ContactPersonTitle() As String
            Get
                Return mstrContactPersonTitle
            End Get
            Set(ByVal Value As String)
                mstrContactPersonTitle = Value
            End Set
        End Property
        ''' <summary>
        ''' ContactPersonName1 to ContactPersonName3 split one name across three fields in the same
        ''' way as CompanyName1 to CompanyName3.
        ''' </summary>
        Private mstrContactPersonName1 As String
        Public Property ContactPersonName1() As String
            Get
                Return mstrContactPersonName1
            End Get
            Set(ByVal Value As String)
                mstrContactPersonName1 = Value
            End Set
        End Property
        Private mstrContactPersonName2 As String
        Public Property ContactPersonName2() As String
            Get
                Return mstrContactPersonName2
            End Get
            Set(ByVal Value As String)
                mstrContactPersonName2 = Value
            End Set
        End Property
        Private mstrContactPersonName3 As String
        Public Property ContactPersonName3() As String
            Get
                Return mstrContactPersonName3
            End Get
            Set(ByVal Value As String)
                mstrContactPersonName3 = Value
            End Set
        End Property
        Private mstrContactPersonNationality As String
        Public Property ContactPersonNationality() As String
            Get
                Return mstrContactPersonNationality
            End Get
            Set(ByVal Value As String)
                mstrContactPersonNationality = Value
            End Set
        End Property
        ''' <summary>
        ''' The identity number is held as a String, so leading zeros and letters are kept as
        ''' entered.
        ''' </summary>
        Private mstrContactPersonICNumber As String
        Public Property ContactPersonICNumber() As String
            Get
                Return mstrContactPersonICNumber
            End Get
            Set(ByVal Value As String)
                mstrContactPersonICNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' Telephone, handphone, fax, mailbox and email are kept as separate strings. None is
        ''' required and none is validated here.
        ''' </summary>
        Private mstrContactPersonTelephoneNumber As String
        Public Property ContactPersonTelephoneNumber() As String
            Get
                Return mstrContactPersonTelephoneNumber
            End Get
            Set(ByVal Value As String)
                mstrContactPersonTelephoneNumber = Value
            End Set
        End Property
        Private mstrContactPersonHandphoneNumber As String
        Public Property ContactPersonHandphoneNumber() As String
            Get
                Return mstrContactPersonHandphoneNumber
            End Get
            Set(ByVal Value As String)
                mstrContactPersonHandphoneNumber = Value
            End Set
        End Property
        Private mstrContactPersonFaxNumber As String
        Public Property ContactPersonFaxNumber() As String
            Get
                Return mstrContactPersonFaxNumber
            End Get
            Set(ByVal Value As String)
                mstrContactPersonFaxNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' ContactPersonMailbox is a separate field from ContactPersonEmail, and the two are stored
        ''' independently.
        ''' </summary>
        Private mstrContactPersonMailbox As String
        Public Property ContactPersonMailbox() As String
            Get
                Return mstrContactPersonMailbox
            End Get
            Set(ByVal Value As String)
                mstrContactPersonMailbox = Value
            End Set
        End Property
        Private mstrContactPersonEmail As String
        Public Property ContactPersonEmail() As String
            Get
                Return mstrContactPersonEmail
            End Get
            Set(ByVal Value As String)
                mstrContactPersonEmail = Value
            End Set
        End Property
        ''' <summary>
        ''' Free-form remarks, stored as given.
        ''' </summary>
        Private mstrRemarks As String
        Public Property Remarks() As String
            Get
                Return mstrRemarks
            End Get
            Set(ByVal Value As String)
                mstrRemarks = Value
            End Set
        End Property

        ''' <summary>The edit form of a UEN Party/Trader Profile: adds or updates the record it is given.</summary>
        Public Class frmPartyTrader
            Inherits CalnoRix.Windows.Control.Base.frmCodeMaintenance

            ''' <summary>
            ''' Passes the caption UEN Party/Trader Profile, the record and a one-entry key list to
            ''' the base form. The list names InhouseShortCode, the property that matches the
            ''' Inhouse_Short_Code key column given in the constructor.
            ''' </summary>
            Public Sub New(ByVal objRecord As PartyTrader)
                MyBase.New("UEN Party/Trader Profile", objRecord, New String() {"InhouseShortCode"})
            End Sub
        End Class
    End Class
End Namespace
