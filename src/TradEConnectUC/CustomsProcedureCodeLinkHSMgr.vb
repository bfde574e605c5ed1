Namespace Global.TradEConnectUC

    ''' <summary>The cached customs procedure codes under the name the TradeNet update uses (same key as CustomsProcedureCodeMgr).</summary>
    Public Class CustomsProcedureCodeLinkHSMgr
        Inherits BusinessMgr(Of CustomsProcedureCodeLinkHSMgr, CustomsProcedureCodeLinkHS)
    End Class
End Namespace
