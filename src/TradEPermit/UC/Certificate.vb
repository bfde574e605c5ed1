Namespace Global.TradEPermit.UC

    ''' <summary>The certificate part of an Outward or Certificate of Origin declaration.</summary>
    Public Class Certificate
        Inherits PermitRecord

        Public ReadOnly Property CertificateDetails As New List(Of CertificateDetails)
        Public ReadOnly Property CertificateDetailsOthers As New List(Of CertificateDetailsOthers)
        Public Property ApplicationProductType As String
        Public Property CRNumber As String
        Public Property CurrencyCode As String
        Public Property EntryYear As Integer
        Public Property GSPDonorCountry As String
        Public Property JobNumber As String
        Public Property PreferenceContentPercent As Integer
        Public Property UserID As String
    End Class
End Namespace
