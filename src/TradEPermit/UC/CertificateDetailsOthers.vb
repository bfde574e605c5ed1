Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' One row in Certificate.CertificateDetailsOthers. Unlike CertificateDetails, it has no copy
    ''' count. DetailsType and DetailsItem are two free strings, with no check that an item fits its
    ''' type.
    ''' </summary>
    Public Class CertificateDetailsOthers
        Inherits PermitRecord

        Private mstrCRNumber As String
        Public Property CRNumber() As String
            Get
                Return mstrCRNumber
            End Get
            Set(ByVal Value As String)
                mstrCRNumber = Value
            End Set
        End Property
        Private mstrDetailsItem As String
        Public Property DetailsItem() As String
            Get
                Return mstrDetailsItem
            End Get
            Set(ByVal Value As String)
                mstrDetailsItem = Value
            End Set
        End Property
        Private mstrDetailsType As String
        Public Property DetailsType() As String
            Get
                Return mstrDetailsType
            End Get
            Set(ByVal Value As String)
                mstrDetailsType = Value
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
        ''' Defaults to 0 and is not kept unique here. Rows in this list are numbered apart from
        ''' those in CertificateDetails.
        ''' </summary>
        Private mintSequenceNumber As Integer
        Public Property SequenceNumber() As Integer
            Get
                Return mintSequenceNumber
            End Get
            Set(ByVal Value As Integer)
                mintSequenceNumber = Value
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
    End Class
End Namespace
