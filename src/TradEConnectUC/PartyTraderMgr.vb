Namespace Global.TradEConnectUC

    ''' <summary>The cached parties/traders of the UEN profile (ttec_party_trader), keyed by InhouseShortCode.</summary>
    Public Class PartyTraderMgr
        Inherits BusinessMgr(Of PartyTraderMgr, PartyTrader)
    End Class
End Namespace
