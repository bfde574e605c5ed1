Namespace Global.TradEConnectUC

    ''' <summary>The cached Singapore place codes, keyed by InhouseShortCode &amp; PlaceCode.</summary>
    Public Class SingaporePlaceMgr
        Inherits BusinessMgr(Of SingaporePlaceMgr, SingaporePlace)
    End Class
End Namespace
