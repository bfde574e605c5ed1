' Placeholder (owned by issue 7): CertificateDetails, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class CertificateDetails
    End Class
End Namespace
