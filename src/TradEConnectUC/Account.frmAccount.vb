' Placeholder (owned by issue 6): frmAccount, with only the members its callers use
Namespace Global.TradEConnectUC

    Partial Public Class Account
        Public Class frmAccount
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
