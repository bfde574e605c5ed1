' Placeholder (owned by issue 6): frmInternationalPort, with only the members its callers use
Namespace Global.TradEConnectUC

    Partial Public Class InternationalPort
        Public Class frmInternationalPort
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
