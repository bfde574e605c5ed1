' Placeholder (owned by issue 6): frmSingaporePlace, with only the members its callers use
Namespace Global.TradEConnectUC

    Partial Public Class SingaporePlace
        Public Class frmSingaporePlace
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
