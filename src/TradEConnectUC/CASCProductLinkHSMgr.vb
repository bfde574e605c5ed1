Namespace Global.TradEConnectUC

    ''' <summary>The cached CASC product codes, keyed by InhouseShortCode &amp; CASCProductCode.</summary>
    Public Class CASCProductLinkHSMgr
        Inherits BusinessMgr(Of CASCProductLinkHSMgr, CASCProductLinkHS)
    End Class
End Namespace
