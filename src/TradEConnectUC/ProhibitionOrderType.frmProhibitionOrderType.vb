' Placeholder (owned by issue 6): frmProhibitionOrderType, with only the members its callers use
Namespace Global.TradEConnectUC

    Partial Public Class ProhibitionOrderType
        Public Class frmProhibitionOrderType
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
