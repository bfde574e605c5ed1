' Placeholder (owned by issue 6): frmHarmoniseSystemCode, with only the members its callers use
Namespace Global.TradEConnectUC

    Partial Public Class HarmoniseSystemCode
        Public Class frmHarmoniseSystemCode
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
