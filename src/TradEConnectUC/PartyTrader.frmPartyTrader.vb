' Placeholder (owned by issue 6): frmPartyTrader, with only the members its callers use
Namespace Global.TradEConnectUC

    Partial Public Class PartyTrader
        Public Class frmPartyTrader
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
