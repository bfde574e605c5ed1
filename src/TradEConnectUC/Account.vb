' Placeholder (owned by issue 3): the session members of Account that pnlAccount and Account.frmAccount use.
Namespace Global.TradEConnectUC

    Partial Public Class Account
        Public Property UserID As String
        Public Property Password As String
        Public Property CRNumber As String
        Public Property MailboxID As String
        Public Property UserLoginStatus As Integer
        Public Property UserLastLoginDateTime As Date
        Public Property UserLastLoginHostName As String
        Public Property UserLastLoginHostIP As String

        Public Sub LoadRecord()
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
