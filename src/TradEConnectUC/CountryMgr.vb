Namespace Global.TradEConnectUC

    ''' <summary>The cached country codes, keyed by CountryCode.</summary>
    Public Class CountryMgr
        Inherits BusinessMgr(Of CountryMgr, Country)
    End Class
End Namespace
