Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' Element type of ItemCertificate.ItemDescriptions. It holds up to five description strings
    ''' and a DescriptionType, plus the JobNumber, CRNumber, UserID, ItemNumber and SequenceNumber
    ''' properties.
    ''' </summary>
    Public Class ItemCertificateDescription
        Inherits PermitRecord

        ''' <summary>
        ''' Carries its own CRNumber although its ItemCertificate parent has none. Adding the record
        ''' to the parent's list sets nothing, so the caller fills these keys.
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
        ''' These are five separate fields rather than an array, so there is no way to loop over
        ''' them. Code that reads all five must name each property, and any of them can be Nothing
        ''' or empty on its own.
        ''' </summary>
        Private mstrDescription1 As String
        Public Property Description1() As String
            Get
                Return mstrDescription1
            End Get
            Set(ByVal Value As String)
                mstrDescription1 = Value
            End Set
        End Property
        Private mstrDescription2 As String
        Public Property Description2() As String
            Get
                Return mstrDescription2
            End Get
            Set(ByVal Value As String)
                mstrDescription2 = Value
            End Set
        End Property
        Private mstrDescription3 As String
        Public Property Description3() As String
            Get
                Return mstrDescription3
            End Get
            Set(ByVal Value As String)
                mstrDescription3 = Value
            End Set
        End Property
        Private mstrDescription4 As String
        Public Property Description4() As String
            Get
                Return mstrDescription4
            End Get
            Set(ByVal Value As String)
                mstrDescription4 = Value
            End Set
        End Property
        Private mstrDescription5 As String
        Public Property Description5() As String
            Get
                Return mstrDescription5
            End Get
            Set(ByVal Value As String)
                mstrDescription5 = Value
            End Set
        End Property
        ''' <summary>
        ''' A free String: the class neither restricts it to a fixed set of values nor relates it to
        ''' how many Description fields are filled.
        ''' </summary>
        Private mstrDescriptionType As String
        Public Property DescriptionType() As String
            Get
                Return mstrDescriptionType
            End Get
            Set(ByVal Value As String)
                mstrDescriptionType = Value
            End Set
        End Property
        ''' <summary>
        ''' ItemNumber and SequenceNumber default to 0. Nothing here ties ItemNumber to the parent
        ''' certificate or checks SequenceNumber for duplicates.
        ''' </summary>
        Private mintItemNumber As Integer
        Public Property ItemNumber() As Integer
            Get
                Return mintItemNumber
            End Get
            Set(ByVal Value As Integer)
                mintItemNumber = Value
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
        Private mintSequenceNumber As Integer
        Public Property SequenceNumber() As Integer
            Get
                Return mintSequenceNumber
            End Get
            Set(ByVal Value As Integer)
                mintSequenceNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' Last of the shared keys. Together with JobNumber and CRNumber it forms the same trio of
        ''' strings that Outward's constructor passes to Declaration, but here each one is set by
        ''' hand.
        ''' </summary>
        Private mstrUserID As String
        Public Property UserID() As String
            Get
                Return mstrUserID
            End Get
            Set(ByVal Value As String)
                mstrUserID = Value
            End Set
        End Property
    End Class
End Namespace
