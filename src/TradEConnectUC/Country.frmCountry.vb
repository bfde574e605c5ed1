' Placeholder (owned by issue 6): frmCountry, with only the members its callers use
Namespace Global.TradEConnectUC

    Partial Public Class Country
        Public Class frmCountry
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
