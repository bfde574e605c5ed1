Namespace Global.TradEPermit.UC

    ''' <summary>The header of a declaration (ttec_ted_header).</summary>
    Public Class Header
        Inherits PermitRecord

        Public Property AdditionalRecipientID1 As String
        Public Property AdditionalRecipientID2 As String
        Public Property AdditionalRecipientID3 As String
        Public Property ApplicationType As String
        Public Property BankerGuaranteeCode As String
        Public Property CertificateAdditionalInformation1 As String
        Public Property CertificateAdditionalInformation2 As String
        Public Property CertificateAdditionalInformation3 As String
        Public Property CertificateAdditionalInformation4 As String
        Public Property CertificateAdditionalInformation5 As String
        Public Property DeclarantID As String
        Public Property DeclarationIndicator As Boolean
        Public Property DeclarationType As String
        Public Property IssuingAuthorityID As String
        Public Property MessageReference As String
        Public Property MessageType As String
        Public Property PreviousPermitNumber As String
        Public Property SubmissionDatetime As Date
        Public Property UCRDate As String
        Public Property UCRID As String
        Public Property UCRSequence As String
    End Class
End Namespace
