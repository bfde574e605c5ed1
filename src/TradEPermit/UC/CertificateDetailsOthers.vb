' Placeholder (owned by issue 7): CertificateDetailsOthers, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class CertificateDetailsOthers
    End Class
End Namespace
