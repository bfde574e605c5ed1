' Placeholder (owned by issue 6): Account's maintenance members, with only the members their callers use
Namespace Global.TradEConnectUC

    Partial Public Class Account
        Public Event ObjectChanged(ByVal sender As Object, ByVal e As TradEConnectUC.ChangedEventArgs)

        Public Class frmAccount
            Inherits System.Windows.Forms.Form
        End Class
    End Class
End Namespace
