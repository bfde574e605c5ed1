Namespace Global.TradEConnectUC

    ''' <summary>The cached customs procedure codes, keyed by InhouseShortCode &amp; AdditionalProcedureCode &amp; CustomsProcedureCode.</summary>
    Public Class CustomsProcedureCodeMgr
        Inherits BusinessMgr(Of CustomsProcedureCodeMgr, CustomsProcedureCodeLinkHS)
    End Class
End Namespace
