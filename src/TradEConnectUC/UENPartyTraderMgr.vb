Namespace Global.TradEConnectUC

    ''' <summary>The cached parties/traders of the CR-number profile (ttec_uen_party_trader), keyed by InhouseShortCode.</summary>
    Public Class UENPartyTraderMgr
        Inherits BusinessMgr(Of UENPartyTraderMgr, UENPartyTrader)
    End Class
End Namespace
