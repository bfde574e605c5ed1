Namespace Global.TradEConnectUC

    ''' <summary>The cached port codes, keyed by PortCode.</summary>
    Public Class InternationalPortMgr
        Inherits BusinessMgr(Of InternationalPortMgr, InternationalPort)
    End Class
End Namespace
