Namespace Global.TradEConnectUC

    ''' <summary>The cached prohibition order types, keyed by POTypeCode.</summary>
    Public Class ProhibitionOrderTypeMgr
        Inherits BusinessMgr(Of ProhibitionOrderTypeMgr, ProhibitionOrderType)
    End Class
End Namespace
