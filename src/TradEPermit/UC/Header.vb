Namespace Global.TradEPermit.UC

    ''' <summary>The header of a declaration (ttec_ted_header).</summary>
    Public Class Header
        Inherits PermitRecord

        ''' <summary>
        ''' Recipients are held in three fixed slots, not a list, so there can be at most three.
        ''' Unused slots stay Nothing.
        ''' </summary>
        Private mstrAdditionalRecipientID1 As String
        Public Property AdditionalRecipientID1() As String
            Get
                Return mstrAdditionalRecipientID1
            End Get
            Set(ByVal Value As String)
                mstrAdditionalRecipientID1 = Value
            End Set
        End Property
        Private mstrAdditionalRecipientID2 As String
        Public Property AdditionalRecipientID2() As String
            Get
                Return mstrAdditionalRecipientID2
            End Get
            Set(ByVal Value As String)
                mstrAdditionalRecipientID2 = Value
            End Set
        End Property
        Private mstrAdditionalRecipientID3 As String
        Public Property AdditionalRecipientID3() As String
            Get
                Return mstrAdditionalRecipientID3
            End Get
            Set(ByVal Value As String)
                mstrAdditionalRecipientID3 = Value
            End Set
        End Property
        ''' <summary>
        ''' ApplicationType and DeclarationType are separate strings. Nothing here checks that they
        ''' fit together or match the declaration's kind.
        ''' </summary>
        Private mstrApplicationType As String
        Public Property ApplicationType() As String
            Get
                Return mstrApplicationType
            End Get
            Set(ByVal Value As String)
                mstrApplicationType = Value
            End Set
        End Property
        ''' <summary>
        ''' A code stored as given, with no validation against a list of allowed values.
        ''' </summary>
        Private mstrBankerGuaranteeCode As String
        Public Property BankerGuaranteeCode() As String
            Get
                Return mstrBankerGuaranteeCode
            End Get
            Set(ByVal Value As String)
                mstrBankerGuaranteeCode = Value
            End Set
        End Property
        ''' <summary>
        ''' Additional certificate text is spread over five fixed string slots, read and written one
        ''' at a time. No property joins them, and text beyond the fifth slot has nowhere to go.
        ''' </summary>
        Private mstrCertificateAdditionalInformation1 As String
        Public Property CertificateAdditionalInformation1() As String
            Get
                Return mstrCertificateAdditionalInformation1
            End Get
            Set(ByVal Value As String)
                mstrCertificateAdditionalInformation1 = Value
            End Set
        End Property
        Private mstrCertificateAdditionalInformation2 As String
        Public Property CertificateAdditionalInformation2() As String
            Get
                Return mstrCertificateAdditionalInformation2
            End Get
            Set(ByVal Value As String)
                mstrCertificateAdditionalInformation2 = Value
            End Set
        End Property
        Private mstrCertificateAdditionalInformation3 As String
        Public Property CertificateAdditionalInformation3() As String
            Get
                Return mstrCertificateAdditionalInformation3
            End Get
            Set(ByVal Value As String)
                mstrCertificateAdditionalInformation3 = Value
            End Set
        End Property
        Private mstrCertificateAdditionalInformation4 As String
        Public Property CertificateAdditionalInformation4() As String
            Get
                Return mstrCertificateAdditionalInformation4
            End Get
            Set(ByVal Value As String)
                mstrCertificateAdditionalInformation4 = Value
            End Set
        End Property
        Private mstrCertificateAdditionalInformation5 As String
        Public Property CertificateAdditionalInformation5() As String
            Get
                Return mstrCertificateAdditionalInformation5
            End Get
            Set(ByVal Value As String)
                mstrCertificateAdditionalInformation5 = Value
            End Set
        End Property
        ''' <summary>
        ''' DeclarantID and IssuingAuthorityID are plain strings, not checked against any party in
        ''' Declaration.Parties.
        ''' </summary>
        Private mstrDeclarantID As String
        Public Property DeclarantID() As String
            Get
                Return mstrDeclarantID
            End Get
            Set(ByVal Value As String)
                mstrDeclarantID = Value
            End Set
        End Property
        ''' <summary>
        ''' Boolean, so an unset indicator reads as False and cannot be told apart from an explicit
        ''' False.
        ''' </summary>
        Private mbolDeclarationIndicator As Boolean
        Public Property DeclarationIndicator() As Boolean
            Get
                Return mbolDeclarationIndicator
            End Get
            Set(ByVal Value As Boolean)
                mbolDeclarationIndicator = Value
            End Set
        End Property
        Private mstrDeclarationType As String
        Public Property DeclarationType() As String
            Get
                Return mstrDeclarationType
            End Get
            Set(ByVal Value As String)
                mstrDeclarationType = Value
            End Set
        End Property
        Private mstrIssuingAuthorityID As String
        Public Property IssuingAuthorityID() As String
            Get
                Return mstrIssuingAuthorityID
            End Get
            Set(ByVal Value As String)
                mstrIssuingAuthorityID = Value
            End Set
        End Property
        ''' <summary>
        ''' MessageReference and MessageType are plain strings on the header. No constructor fills
        ''' them, unlike TradeNetMessage, which gets the identity when the declaration is built.
        ''' </summary>
        Private mstrMessageReference As String
        Public Property MessageReference() As String
            Get
                Return mstrMessageReference
            End Get
            Set(ByVal Value As String)
                mstrMessageReference = Value
            End Set
        End Property
        Private mstrMessageType As String
        Public Property MessageType() As String
            Get
                Return mstrMessageType
            End Get
            Set(ByVal Value As String)
                mstrMessageType = Value
            End Set
        End Property
        ''' <summary>
        ''' A free string with no link to any loaded permit. An empty value and Nothing are
        ''' different values here.
        ''' </summary>
        Private mstrPreviousPermitNumber As String
        Public Property PreviousPermitNumber() As String
            Get
                Return mstrPreviousPermitNumber
            End Get
            Set(ByVal Value As String)
                mstrPreviousPermitNumber = Value
            End Set
        End Property
        ''' <summary>
        ''' Date is a value type, so this reads as Date.MinValue until set. No constructor stamps
        ''' it, unlike TradeNetMessage.DateCreated.
        ''' </summary>
        Private mdteSubmissionDatetime As Date
        Public Property SubmissionDatetime() As Date
            Get
                Return mdteSubmissionDatetime
            End Get
            Set(ByVal Value As Date)
                mdteSubmissionDatetime = Value
            End Set
        End Property
        ''' <summary>
        ''' Kept as a String, not a Date, so it is never parsed or checked here and holds whatever
        ''' format the caller stores. Compare SubmissionDatetime, which is a real Date.
        ''' </summary>
        Private mstrUCRDate As String
        Public Property UCRDate() As String
            Get
                Return mstrUCRDate
            End Get
            Set(ByVal Value As String)
                mstrUCRDate = Value
            End Set
        End Property
        ''' <summary>
        ''' UCRID and UCRSequence are strings too. If they are ever compared as text, "10" sorts
        ''' before "9".
        ''' </summary>
        Private mstrUCRID As String
        Public Property UCRID() As String
            Get
                Return mstrUCRID
            End Get
            Set(ByVal Value As String)
                mstrUCRID = Value
            End Set
        End Property
        ''' <summary>
        ''' Stored as given, with no numeric check, even though it is named a sequence.
        ''' </summary>
        Private mstrUCRSequence As String
        Public Property UCRSequence() As String
            Get
                Return mstrUCRSequence
            End Get
            Set(ByVal Value As String)
                mstrUCRSequence = Value
            End Set
        End Property
    End Class
End Namespace
