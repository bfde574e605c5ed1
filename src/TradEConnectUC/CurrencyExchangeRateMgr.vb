Namespace Global.TradEConnectUC

    ''' <summary>The cached current exchange rates, keyed by CurrencyCode.</summary>
    Public Class CurrencyExchangeRateMgr
        Inherits BusinessMgr(Of CurrencyExchangeRateMgr, CurrencyExchangeRate)
    End Class
End Namespace
