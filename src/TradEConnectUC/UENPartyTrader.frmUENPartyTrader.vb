' Placeholder (owned by issue 6): frmUENPartyTrader, with only the members its callers use
Namespace Global.TradEConnectUC

    Partial Public Class UENPartyTrader
        Public Class frmUENPartyTrader
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
