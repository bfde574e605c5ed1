' Placeholder (owned by issue 7): ItemCertificateDescription, with only the members its callers use
Namespace Global.TradEPermit.UC

    Public Class ItemCertificateDescription
    End Class
End Namespace
