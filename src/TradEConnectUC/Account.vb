' Placeholder (owned by issue 3): TradEConnectUC.Account with the members the data adapter calls.
Namespace Global.TradEConnectUC
    Partial Public Class Account
        Public Property CRNumber As String
        Public Property UserID As String
        Public Property MailboxTypeForSequence As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal strUserID As String)
            Throw New NotImplementedException("Pending")
        End Sub

        Public Sub LoadRecord()
            Throw New NotImplementedException("Pending")
        End Sub
    End Class
End Namespace
