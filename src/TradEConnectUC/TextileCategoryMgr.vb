Namespace Global.TradEConnectUC

    ''' <summary>The cached textile categories, keyed by CategoryCode &amp; Country.</summary>
    Public Class TextileCategoryMgr
        Inherits BusinessMgr(Of TextileCategoryMgr, TextileCategory)
    End Class
End Namespace
