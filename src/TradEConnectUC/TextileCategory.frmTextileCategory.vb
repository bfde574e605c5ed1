' Placeholder (owned by issue 6): frmTextileCategory, with only the members its callers use
Namespace Global.TradEConnectUC

    Partial Public Class TextileCategory
        Public Class frmTextileCategory
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
