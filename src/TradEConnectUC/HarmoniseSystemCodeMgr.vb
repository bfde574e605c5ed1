Namespace Global.TradEConnectUC

    ''' <summary>The cached HS codes of the live table, keyed by InhouseShortCode.</summary>
    Public Class HarmoniseSystemCodeMgr
        Inherits BusinessMgr(Of HarmoniseSystemCodeMgr, HarmoniseSystemCode)
    End Class
End Namespace
