Namespace Global.TradEPermit.UC

    Public Class CertificateDetails
        Inherits PermitRecord

        Public Property CRNumber As String
        Public Property CertificateType As String
        Public Property CopiesNumeric As Integer
        Public Property JobNumber As String
        Public Property SequenceNumber As Integer
        Public Property UserID As String
    End Class
End Namespace
