Namespace Global.TradEPermit.UC

    ''' <summary>
    ''' One row in Certificate.CertificateDetails. It keeps its own job number, CR number and user
    ''' ID beside a sequence number, all stored as given.
    ''' </summary>
    Public Class CertificateDetails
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
        Private mstrCertificateType As String
        Public Property CertificateType() As String
            Get
                Return mstrCertificateType
            End Get
            Set(ByVal Value As String)
                mstrCertificateType = Value
            End Set
        End Property
        ''' <summary>
        ''' An Integer copy count with no lower bound. It is 0 when unset, and a negative number is
        ''' accepted unchanged.
        ''' </summary>
        Private mintCopiesNumeric As Integer
        Public Property CopiesNumeric() As Integer
            Get
                Return mintCopiesNumeric
            End Get
            Set(ByVal Value As Integer)
                mintCopiesNumeric = Value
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
        ''' Defaults to 0. This class does not enforce uniqueness within the list; numbering is left
        ''' to whoever adds the rows.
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
