Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' Holds one party's names, three address lines, city, country subentity, postal zone, country
    ''' code, telephone number and identifying numbers. Every property is a String stored without
    ''' trimming or checks.
    ''' </summary>
    Public Class Party
        Inherits PermitRecord

        ''' <summary>
        ''' CRNumber is the shared key that the other records here also carry. PartyCRNumber further
        ''' down is a separate field, and setting one never changes the other.
        ''' </summary>
        Private mstrCRNumber As String
        Public Property CRNumber() As String
            Get
                Return mstrCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCRNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' The address is split into fixed fields rather than one block, so callers must divide
        ''' free text across PartyAddress1 to PartyAddress3, CityName, PostalZone and the country
        ''' fields themselves.
        ''' </summary>
        Private mstrCityName As String
        Public Property CityName() As String
            Get
                Return mstrCityName
            End Get
            Set(ByVal Value As String)
                mstrCityName = Value
            End Set
        End Property
        ''' <summary>
        ''' CountryCode is kept apart from CountrySubentity and CountrySubentityCode; nothing checks
        ''' that a subentity belongs to the given country.
        ''' </summary>
        Private mstrCountryCode As String
        Public Property CountryCode() As String
            Get
                Return mstrCountryCode
            End Get
            Set(ByVal Value As String)
                mstrCountryCode = Value
            End Set
        End Property
        Private mstrCountrySubentity As String
        Public Property CountrySubentity() As String
            Get
                Return mstrCountrySubentity
            End Get
            Set(ByVal Value As String)
                mstrCountrySubentity = Value
            End Set
        End Property
        ''' <summary>
        ''' Both the subentity text and its code are stored. Either may be set without the other,
        ''' and the class never derives one from the other.
        ''' </summary>
        Private mstrCountrySubentityCode As String
        Public Property CountrySubentityCode() As String
            Get
                Return mstrCountrySubentityCode
            End Get
            Set(ByVal Value As String)
                mstrCountrySubentityCode = Value
            End Set
        End Property
        ''' <summary>
        ''' ICNumber is a String, so any leading zeros or letters are kept exactly as given.
        ''' </summary>
        Private mstrICNumber As String
        Public Property ICNumber() As String
            Get
                Return mstrICNumber
            End Get
            Set(ByVal Value As String)
                mstrICNumber = Value
            End Set
        End Property
        Private mstrJobNumber As String
        Public Property JobNumber() As String
            Get
                Return mstrJobNumber
            End Get
            Set(ByVal Value As String)
                mstrJobNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' Name1 exists alongside PartyName1 to PartyName3 as a fourth distinct field. Filling
        ''' PartyName1 leaves Name1 as Nothing unless it is set too.
        ''' </summary>
        Private mstrName1 As String
        Public Property Name1() As String
            Get
                Return mstrName1
            End Get
            Set(ByVal Value As String)
                mstrName1 = Value
            End Set
        End Property
        Private mstrPartyAddress1 As String
        Public Property PartyAddress1() As String
            Get
                Return mstrPartyAddress1
            End Get
            Set(ByVal Value As String)
                mstrPartyAddress1 = Value
            End Set
        End Property
        Private mstrPartyAddress2 As String
        Public Property PartyAddress2() As String
            Get
                Return mstrPartyAddress2
            End Get
            Set(ByVal Value As String)
                mstrPartyAddress2 = Value
            End Set
        End Property
        Private mstrPartyAddress3 As String
        Public Property PartyAddress3() As String
            Get
                Return mstrPartyAddress3
            End Get
            Set(ByVal Value As String)
                mstrPartyAddress3 = Value
            End Set
        End Property
        Private mstrPartyCRNumber As String
        Public Property PartyCRNumber() As String
            Get
                Return mstrPartyCRNumber
            End Get
            Set(ByVal Value As String)
                mstrPartyCRNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' Three independent name lines. The class keeps no combined name, so code that needs the
        ''' full name must join PartyName1, PartyName2 and PartyName3 itself.
        ''' </summary>
        Private mstrPartyName1 As String
        Public Property PartyName1() As String
            Get
                Return mstrPartyName1
            End Get
            Set(ByVal Value As String)
                mstrPartyName1 = Value
            End Set
        End Property
        Private mstrPartyName2 As String
        Public Property PartyName2() As String
            Get
                Return mstrPartyName2
            End Get
            Set(ByVal Value As String)
                mstrPartyName2 = Value
            End Set
        End Property
        Private mstrPartyName3 As String
        Public Property PartyName3() As String
            Get
                Return mstrPartyName3
            End Get
            Set(ByVal Value As String)
                mstrPartyName3 = Value
            End Set
        End Property
        ''' <summary>
        ''' PostalZone is a String, so postal codes keep leading zeros and any letters.
        ''' </summary>
        Private mstrPostalZone As String
        Public Property PostalZone() As String
            Get
                Return mstrPostalZone
            End Get
            Set(ByVal Value As String)
                mstrPostalZone = Value
            End Set
        End Property
        ''' <summary>
        ''' Stored as text, so formatting such as spaces, plus signs or hyphens is kept as entered.
        ''' </summary>
        Private mstrTelephoneNumber As String
        Public Property TelephoneNumber() As String
            Get
                Return mstrTelephoneNumber
            End Get
            Set(ByVal Value As String)
                mstrTelephoneNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' The party type as a free String; the class accepts any value and does not check it
        ''' against a fixed list.
        ''' </summary>
        Private mstrType As String
        Public Property Type() As String
            Get
                Return mstrType
            End Get
            Set(ByVal Value As String)
                mstrType = Value
            End Set
        End Property
        Private mstrUserID As String
        Public Property UserID() As String
            Get
                Return mstrUserID
            End Get
            Set(ByVal Value As String)
                mstrUserID = Value
            End Set
        End Property

        ''' <summary>
        ''' Declared explicitly because once New(strKey) exists, Visual Basic no longer supplies a
        ''' parameterless constructor, so without this line New Party() would not compile.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>strKey (job number, CR number, user ID and party type run together) names the party; the callers set each field.</summary>
        Public Sub New(ByVal strKey As String)
        End Sub
    End Class
End Namespace
