Namespace Global.TradEPermit.UC

    Public Class CertificateDetailsOthers
        Inherits PermitRecord

        Public Property CRNumber As String
        Public Property DetailsItem As String
        Public Property DetailsType As String
        Public Property JobNumber As String
        Public Property SequenceNumber As Integer
        Public Property UserID As String
    End Class
End Namespace
