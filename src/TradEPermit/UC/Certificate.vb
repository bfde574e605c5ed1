Namespace Global.TradEPermit.UC

    ''' <summary>The certificate part of an Outward or Certificate of Origin declaration.</summary>
    Public Class Certificate
        Inherits PermitRecord

        ''' <summary>
        ''' Created with the instance and exposed read-only. Callers cannot replace the list or make
        ''' it Nothing, but they can add and remove entries in place.
        ''' </summary>
        Private mobjCertificateDetails As New List(Of CertificateDetails)
        Public ReadOnly Property CertificateDetails() As List(Of CertificateDetails)
            Get
                Return mobjCertificateDetails
            End Get
        End Property
        ''' <summary>
        ''' A second child list kept apart from CertificateDetails, so a certificate's details are
        ''' split across two lists that are filled separately.
        ''' </summary>
        Private mobjCertificateDetailsOthers As New List(Of CertificateDetailsOthers)
        Public ReadOnly Property CertificateDetailsOthers() As List(Of CertificateDetailsOthers)
            Get
                Return mobjCertificateDetailsOthers
            End Get
        End Property
        Private mstrApplicationProductType As String
        Public Property ApplicationProductType() As String
            Get
                Return mstrApplicationProductType
            End Get
            Set(ByVal Value As String)
                mstrApplicationProductType = Value
            End Set
        End Property
        ''' <summary>
        ''' CRNumber, JobNumber and UserID are the certificate's own copies of the identity. They
        ''' are not taken from the Declaration that holds this certificate.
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
        Private mstrCurrencyCode As String
        Public Property CurrencyCode() As String
            Get
                Return mstrCurrencyCode
            End Get
            Set(ByVal Value As String)
                mstrCurrencyCode = Value
            End Set
        End Property
        ''' <summary>
        ''' A plain Integer year. It reads as 0 when unset and is not range-checked.
        ''' </summary>
        Private mintEntryYear As Integer
        Public Property EntryYear() As Integer
            Get
                Return mintEntryYear
            End Get
            Set(ByVal Value As Integer)
                mintEntryYear = Value
            End Set
        End Property
        Private mstrGSPDonorCountry As String
        Public Property GSPDonorCountry() As String
            Get
                Return mstrGSPDonorCountry
            End Get
            Set(ByVal Value As String)
                mstrGSPDonorCountry = Value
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
        ''' A plain Integer with no range check. Values outside 0–100 are stored as given, and an
        ''' unset value reads as 0.
        ''' </summary>
        Private mintPreferenceContentPercent As Integer
        Public Property PreferenceContentPercent() As Integer
            Get
                Return mintPreferenceContentPercent
            End Get
            Set(ByVal Value As Integer)
                mintPreferenceContentPercent = Value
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
