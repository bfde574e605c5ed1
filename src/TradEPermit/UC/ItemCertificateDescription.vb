Namespace Global.TradEPermit.UC

    Public Class ItemCertificateDescription
        Inherits PermitRecord

        Public Property CRNumber As String
        Public Property Description1 As String
        Public Property Description2 As String
        Public Property Description3 As String
        Public Property Description4 As String
        Public Property Description5 As String
        Public Property DescriptionType As String
        Public Property ItemNumber As Integer
        Public Property JobNumber As String
        Public Property SequenceNumber As Integer
        Public Property UserID As String
    End Class
End Namespace
